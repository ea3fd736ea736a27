namespace PortalService.ServiceModel
{
	/// <summary>
	/// A client as the portal knows it; local contacts are duck typed onto it by the proxy engine.
	/// </summary>
	public interface IContact
	{
		int ContactID { get; }
		string FullName { get; }
		string EmailAddress { get; }
	}
}

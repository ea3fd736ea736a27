namespace PortalService.ServiceModel
{
	/// <summary>
	/// A client's project; on the portal it is a folder tree for the client's files.
	/// </summary>
	public interface IProject
	{
		int ProjectID { get; }
		int ContactID { get; }
		string Description { get; }
	}
}

namespace PortalService.ServiceModel
{
	/// <summary>
	/// A staff member as the portal knows it; local employees are duck typed onto it by the proxy engine.
	/// </summary>
	public interface IEmployee
	{
		int EmployeeID { get; }
		string FirstName { get; }
		string LastName { get; }
		string EmailAddress { get; }
	}
}

using cytelor.Data;
using cytelor.Http;
using Newtonsoft.Json.Linq;
using PortalService.ServiceModel;

namespace cytelor.Business
{
	public interface IEmployeeHandler
	{
		void SignIn(IEmployee employee, string email, string password);
		void SignOut(IEmployee employee);
		string GetApiKey();
		void UpdateOrAdd(IEmployee employee);
		void Delete(IEmployee employee);
	}

	/// <summary>
	/// The firm's staff on the portal. A staff member's portal account signs the firm in: the firm's API
	/// key is stored for the authenticator, and the account is linked to the employee.
	/// </summary>
	public class EmployeeHandler : IEmployeeHandler
	{
		private readonly IHttpClient http;
		// Signs in without a token: the one of a key stored before (revoked, or another firm's) would be refused.
		private readonly IHttpClient anonymous = new HttpClient(null);
		private readonly IUserAuthenticator auth;
		private readonly PortalDatabase database;

		public EmployeeHandler(IHttpClient http, IUserAuthenticator auth, PortalDatabase database)
		{
			this.http = http;
			this.auth = auth;
			this.database = database;
		}

		public void SignIn(IEmployee employee, string email, string password)
		{
			var reply = anonymous.Send<JObject>("POST", "signin", new { email, password });
			database.ApiKey = (string)reply["api_key"];
			database.SetPortalID(PortalLink.Employee, employee.EmployeeID, (int)reply["user_id"]);
			auth.Forget();
		}

		public void SignOut(IEmployee employee)
		{
			http.Send<object>("POST", "signout", new { user_id = database.GetPortalID(PortalLink.Employee, employee.EmployeeID) });
			database.ApiKey = "";
			auth.Forget();
		}

		public string GetApiKey()
		{
			return database.ApiKey;
		}

		public void UpdateOrAdd(IEmployee employee)
		{
			var body = new { employee_id = employee.EmployeeID, first_name = employee.FirstName, last_name = employee.LastName, email = employee.EmailAddress };
			int portalID = database.GetPortalID(PortalLink.Employee, employee.EmployeeID);
			if(portalID > 0) http.Send<object>("PUT", "employees/" + portalID, body);
			else database.SetPortalID(PortalLink.Employee, employee.EmployeeID, (int)http.Send<JObject>("POST", "employees", body)["id"]);
		}

		public void Delete(IEmployee employee)
		{
			int portalID = database.GetPortalID(PortalLink.Employee, employee.EmployeeID);
			if(portalID == 0) return;
			http.Send<object>("DELETE", "employees/" + portalID);
			database.SetPortalID(PortalLink.Employee, employee.EmployeeID, 0);
		}
	}
}

using cytelor.Data;
using cytelor.Http;
using Newtonsoft.Json.Linq;
using PortalService.ServiceModel;

namespace cytelor.Business
{
	public interface IContactHandler
	{
		void UpdateOrAdd(IContact contact, bool setMainContact);
		void AddAgain(IContact contact);
		void Delete(IContact contact);
		/// <summary>The portal user id that has this e-mail address, 0 for none.</summary>
		int CheckEmailExists(string email);
		void ChangeEmail(IContact contact, string newEmail);
		void ChangePassword(IContact contact, string newPassword);
		/// <summary>The client as the portal has it, null when it is not there.</summary>
		JObject Get(IContact contact);
	}

	/// <summary>
	/// The firm's clients on the portal, each with a portal user (its e-mail address) when it has one.
	/// The portal's ids are kept in the contact's ContactInformation row (PortalID, PortalUserID).
	/// </summary>
	public class ContactHandler : IContactHandler
	{
		private readonly IHttpClient http;
		private readonly PortalDatabase database;

		public ContactHandler(IHttpClient http, PortalDatabase database)
		{
			this.http = http;
			this.database = database;
		}

		public void UpdateOrAdd(IContact contact, bool setMainContact)
		{
			int portalID = database.GetPortalID(PortalLink.Contact, contact.ContactID);
			if(portalID == 0) Add(contact, setMainContact);
			else
			{
				http.Send<object>("PUT", "contacts/" + portalID, Body(contact, setMainContact));
				if(database.GetPortalID(PortalLink.ContactUser, contact.ContactID) == 0) AddUser(contact, portalID);
			}
		}

		public void AddAgain(IContact contact)
		{
			Add(contact, false);
		}

		public void Delete(IContact contact)
		{
			int portalID = database.GetPortalID(PortalLink.Contact, contact.ContactID);
			if(portalID == 0) return;
			http.Send<object>("DELETE", "contacts/" + portalID);
			database.SetPortalID(PortalLink.Contact, contact.ContactID, 0);
			database.SetPortalID(PortalLink.ContactUser, contact.ContactID, 0);
		}

		public int CheckEmailExists(string email)
		{
			JArray users = http.Send<JArray>("GET", "users?email=" + System.Uri.EscapeDataString(email));
			return users.Count == 0 ? 0 : (int)users[0]["id"];
		}

		public void ChangeEmail(IContact contact, string newEmail)
		{
			http.Send<object>("PUT", "users/" + UserID(contact), new { email = newEmail });
		}

		public void ChangePassword(IContact contact, string newPassword)
		{
			http.Send<object>("PUT", "users/" + UserID(contact), new { password = newPassword });
		}

		public JObject Get(IContact contact)
		{
			int portalID = database.GetPortalID(PortalLink.Contact, contact.ContactID);
			if(portalID == 0) return null;
			try
			{
				return http.Send<JObject>("GET", "contacts/" + portalID);
			}
			catch(HttpException e) when(e.StatusCode == System.Net.HttpStatusCode.NotFound)
			{
				return null;
			}
		}

		private void Add(IContact contact, bool setMainContact)
		{
			int portalID = (int)http.Send<JObject>("POST", "contacts", Body(contact, setMainContact))["id"];
			database.SetPortalID(PortalLink.Contact, contact.ContactID, portalID);
			database.SetPortalID(PortalLink.ContactUser, contact.ContactID, 0);
			AddUser(contact, portalID);
		}

		private void AddUser(IContact contact, int portalID)
		{
			if(string.IsNullOrEmpty(contact.EmailAddress)) return;
			int userID = (int)http.Send<JObject>("POST", "users", new { contact_id = portalID, email = contact.EmailAddress })["id"];
			database.SetPortalID(PortalLink.ContactUser, contact.ContactID, userID);
		}

		private int UserID(IContact contact)
		{
			int userID = database.GetPortalID(PortalLink.ContactUser, contact.ContactID);
			if(userID == 0) throw new System.InvalidOperationException("Contact " + contact.ContactID + " has no portal user.");
			return userID;
		}

		private static object Body(IContact contact, bool setMainContact)
		{
			return new { contact_id = contact.ContactID, name = contact.FullName, email = contact.EmailAddress, main_contact = setMainContact };
		}
	}
}

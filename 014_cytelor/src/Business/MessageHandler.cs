using System.Collections.Generic;
using cytelor.Data;
using cytelor.Http;
using LinqLayer;
using Newtonsoft.Json.Linq;

namespace cytelor.Business
{
	public interface IMessageHandler
	{
		int Post(PortalFile file, string message);
		IEnumerable<UnreadPortalMessage> Get(PortalFile file);
	}

	/// <summary>
	/// Messages about a file, between the employee at this computer and the user who uploaded the file.
	/// </summary>
	public class MessageHandler : IMessageHandler
	{
		private readonly IHttpClient http;
		private readonly PortalDatabase database;

		public MessageHandler(IHttpClient http, PortalDatabase database)
		{
			this.http = http;
			this.database = database;
		}

		public int Post(PortalFile file, string message)
		{
			int sender = database.GetPortalID(PortalLink.Employee, Utility.GetEmployeeID());
			var body = new { message, sent_to_id = file.UserId, sent_from_id = sender, reference_object = "file", reference_id = file.Id };
			return (int)http.Send<JObject>("POST", "messages", body)["id"];
		}

		public IEnumerable<UnreadPortalMessage> Get(PortalFile file)
		{
			return http.Send<List<UnreadPortalMessage>>("GET", "messages?reference_object=file&reference_id=" + file.Id);
		}
	}
}

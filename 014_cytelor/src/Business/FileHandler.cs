using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using cytelor.Data;
using cytelor.Http;
using Newtonsoft.Json.Linq;
using PortalService.ServiceModel;

namespace cytelor.Business
{
	public interface IFileHandler
	{
		/// <summary>Uploads the file to the client's files (in the project's root folder when a project is given); returns its portal id.</summary>
		int Upload(FileInfo file, int contactID, int projectID, Action<long> progress);
		void Delete(int id);
		IEnumerable<RemoteFile> Get(IContact contact);
		/// <summary>The files the client uploaded that the firm has not downloaded yet.</summary>
		IEnumerable<RemoteFile> GetNew(IContact contact);
		/// <summary>The files any client uploaded that the firm has not downloaded yet.</summary>
		IEnumerable<RemoteFile> GetNewFromCompany();
		Stream Download(int id);
	}

	public class FileHandler : IFileHandler
	{
		private readonly IHttpClient http;
		private readonly PortalDatabase database;
		private readonly IProjectHandler projects;

		public FileHandler(IHttpClient http, PortalDatabase database, IProjectHandler projects)
		{
			this.http = http;
			this.database = database;
			this.projects = projects;
		}

		public int Upload(FileInfo file, int contactID, int projectID, Action<long> progress)
		{
			int contactPortalID = database.GetPortalID(PortalLink.Contact, contactID);
			if(contactPortalID == 0) throw new InvalidOperationException("Contact " + contactID + " is not on the portal.");
			int folderID = projectID == 0 ? 0 : projects.GetHeirarchy(projectID, true).First().Id;
			int id = (int)http.Send<JObject>("POST", "files", new { name = file.Name, contact_id = contactPortalID, folder_id = folderID })["id"];
			using(FileStream stream = file.OpenRead()) http.Upload("files/" + id + "/content", stream, progress);
			return id;
		}

		public void Delete(int id)
		{
			http.Send<object>("DELETE", "files/" + id);
		}

		public IEnumerable<RemoteFile> Get(IContact contact)
		{
			return http.Send<List<RemoteFile>>("GET", "files?contact_id=" + database.GetPortalID(PortalLink.Contact, contact.ContactID));
		}

		public IEnumerable<RemoteFile> GetNew(IContact contact)
		{
			return http.Send<List<RemoteFile>>("GET", "files?is_new=true&contact_id=" + database.GetPortalID(PortalLink.Contact, contact.ContactID));
		}

		public IEnumerable<RemoteFile> GetNewFromCompany()
		{
			return http.Send<List<RemoteFile>>("GET", "files?is_new=true");
		}

		public Stream Download(int id)
		{
			return http.Download("files/" + id + "/content");
		}
	}
}

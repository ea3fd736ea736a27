using System.Collections.Generic;
using System.Linq;
using cytelor.Data;
using cytelor.Http;
using Newtonsoft.Json.Linq;
using PortalService.ServiceModel;

namespace cytelor.Business
{
	public interface IProjectHandler
	{
		/// <summary>The project's folders on the portal, each after its parent.</summary>
		List<ProjectObject> GetHeirarchy(int projectID, bool includeRoot);
		void UpdateOrAdd(IProject project);
		/// <summary>The folder of that name under its parent, made when there is none.</summary>
		ProjectObject GetOrAdd(PortalFolder folder);
		void Delete(IProject project);
	}

	/// <summary>
	/// The firm's projects on the portal, each a folder tree of its client's files (the portal makes
	/// the root folder with the project). The portal's id is kept in tblProject.PortalID.
	/// </summary>
	public class ProjectHandler : IProjectHandler
	{
		private readonly IHttpClient http;
		private readonly PortalDatabase database;

		public ProjectHandler(IHttpClient http, PortalDatabase database)
		{
			this.http = http;
			this.database = database;
		}

		public List<ProjectObject> GetHeirarchy(int projectID, bool includeRoot)
		{
			List<ProjectObject> folders = Folders(projectID);
			ProjectObject root = folders.FirstOrDefault(x => x.ParentId == 0);
			if(root == null) throw new RootFolderNotFoundException(projectID);
			var ordered = new List<ProjectObject>();
			AddTree(root, folders, ordered);
			if(!includeRoot) ordered.Remove(root);
			return ordered;
		}

		public void UpdateOrAdd(IProject project)
		{
			var body = new { project_id = project.ProjectID, contact_id = database.GetPortalID(PortalLink.Contact, project.ContactID), name = project.Description };
			int portalID = database.GetPortalID(PortalLink.Project, project.ProjectID);
			if(portalID > 0) http.Send<object>("PUT", "projects/" + portalID, body);
			else database.SetPortalID(PortalLink.Project, project.ProjectID, (int)http.Send<JObject>("POST", "projects", body)["id"]);
		}

		public ProjectObject GetOrAdd(PortalFolder folder)
		{
			List<ProjectObject> folders = Folders(folder.ProjectID);
			ProjectObject root = folders.FirstOrDefault(x => x.ParentId == 0);
			if(root == null) throw new RootFolderNotFoundException(folder.ProjectID);
			int parentID = folder.ParentID == 0 ? root.Id : folder.ParentID;
			return folders.FirstOrDefault(x => x.ParentId == parentID && x.Name == folder.Name)
				?? ToFolder(http.Send<JObject>("POST", "folders", new { project_id = root.ProjectId, parent_id = parentID, name = folder.Name }));
		}

		public void Delete(IProject project)
		{
			int portalID = database.GetPortalID(PortalLink.Project, project.ProjectID);
			if(portalID == 0) return;
			http.Send<object>("DELETE", "projects/" + portalID);
			database.SetPortalID(PortalLink.Project, project.ProjectID, 0);
		}

		private List<ProjectObject> Folders(int projectID)
		{
			int portalID = database.GetPortalID(PortalLink.Project, projectID);
			if(portalID == 0) return new List<ProjectObject>();
			return http.Send<JArray>("GET", "folders?project_id=" + portalID).Select(x => ToFolder((JObject)x)).ToList();
		}

		private static void AddTree(ProjectObject folder, List<ProjectObject> folders, List<ProjectObject> ordered)
		{
			ordered.Add(folder);
			foreach(ProjectObject child in folders.Where(x => x.ParentId == folder.Id)) AddTree(child, folders, ordered);
		}

		private static ProjectObject ToFolder(JObject folder)
		{
			return new ProjectObject { Id = (int)folder["id"], Name = (string)folder["name"], ParentId = (int)folder["parent_id"], ProjectId = (int)folder["project_id"] };
		}
	}
}

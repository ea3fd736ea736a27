using System;

namespace cytelor.Business
{
	/// <summary>
	/// The project has no folder tree on the portal (it was never added, or was deleted there).
	/// </summary>
	public class RootFolderNotFoundException : Exception
	{
		public RootFolderNotFoundException(int projectID) : base("Project " + projectID + " has no root folder on the portal.")
		{
			ProjectID = projectID;
		}

		public int ProjectID { get; }
	}
}

namespace cytelor.Business
{
	/// <summary>
	/// A folder wanted in a project's folder tree on the portal.
	/// </summary>
	public class PortalFolder
	{
		/// <summary>The local project.</summary>
		public int ProjectID { get; set; }
		/// <summary>The portal's id of the parent folder; 0 for the project's root folder.</summary>
		public int ParentID { get; set; }
		public string Name { get; set; }
	}
}

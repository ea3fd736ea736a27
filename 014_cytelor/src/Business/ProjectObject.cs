namespace cytelor.Business
{
	/// <summary>
	/// A folder of a project's folder tree on the portal; the root folder has ParentId 0.
	/// </summary>
	public class ProjectObject
	{
		public int Id { get; set; }
		public string Name { get; set; }
		public int ParentId { get; set; }
		/// <summary>The portal's id of the project.</summary>
		public int ProjectId { get; set; }
	}
}

using System;

namespace cytelor.Business
{
	/// <summary>
	/// A file on the portal: one the firm uploaded, or one a client uploaded (new until the firm downloads it).
	/// </summary>
	public class PortalFile
	{
		public int Id { get; set; }
		public string Name { get; set; }
		public long Size { get; set; }
		/// <summary>The portal's id of the client the file belongs to.</summary>
		public int ContactId { get; set; }
		public int FolderId { get; set; }
		/// <summary>The portal user who uploaded the file.</summary>
		public int UserId { get; set; }
		public DateTime CreatedAt { get; set; }
		public bool IsNew { get; set; }
	}
}

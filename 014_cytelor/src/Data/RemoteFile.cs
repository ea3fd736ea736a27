using System;

namespace cytelor.Data
{
	/// <summary>
	/// A file on the portal. Lower-case property names match the portal's JSON field names.
	/// </summary>
	public class RemoteFile
	{
		public int id { get; set; }
		public string name { get; set; }
		public long size { get; set; }
		public int contact_id { get; set; }
		public int folder_id { get; set; }
		public int user_id { get; set; }
		public DateTime created_at { get; set; }
		public bool is_new { get; set; }
	}
}

namespace cytelor.Business
{
	/// <summary>
	/// A message on the portal about one of its objects (a file: ReferenceObject "file", ReferenceId its id).
	/// </summary>
	public class PortalMessage
	{
		public int Id { get; set; }
		public string Message { get; set; }
		public int SentToId { get; set; }
		public int SentFromId { get; set; }
		public string ReferenceObject { get; set; }
		public int ReferenceId { get; set; }
	}
}

namespace cytelor.Business
{
	public class FileTransferProgress
	{
		public long BytesTransferred { get; set; }
		public long TotalBytes { get; set; }
	}
}

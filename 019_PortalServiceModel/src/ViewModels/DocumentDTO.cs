namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A document on the portal. Autodownload marks one the firm has not fetched yet; the file is read
    /// from DownloadURL (FileSize bytes).
    /// </summary>
    public class DocumentDTO
    {
        public int ID { get; set; }
        public int TaxEntity_ID { get; set; }
        public int? DocumentCategory_ID { get; set; }
        public string FileName { get; set; }
        public string MediaType { get; set; }
        public int? Year { get; set; }
        public int? Project_ID { get; set; }
        public bool IsUploading { get; set; }
        public bool Autodownload { get; set; }
        public long FileSize { get; set; }
        public string DownloadURL { get; set; }
    }
}

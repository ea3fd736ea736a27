namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A document to upload for a tax entity; sent with the file. Year and Project_ID are null when
    /// not set.
    /// </summary>
    public class CreateDocumentDTO
    {
        public int TaxEntity_ID { get; set; }
        public int? DocumentCategory_ID { get; set; }
        public string FileName { get; set; }
        public string MediaType { get; set; }
        public int? Year { get; set; }
        public int? Project_ID { get; set; }
        public bool IsUploading { get; set; }
        public bool SkipEmail { get; set; }
        public bool Autodownload { get; set; }
    }
}

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The details of one portal document (Document_ID is its portal id); Year and Project_ID are
    /// null when not set.
    /// </summary>
    public class UpdateDocumentDetailsDTO
    {
        public int Document_ID { get; set; }
        public int TaxEntity_ID { get; set; }
        public string Filename { get; set; }
        public int? Year { get; set; }
        public int? Project_ID { get; set; }
        public int? DocumentCategory_ID { get; set; }
        public bool Autodownload { get; set; }
    }
}

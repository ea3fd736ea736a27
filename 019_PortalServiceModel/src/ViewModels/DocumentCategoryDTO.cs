namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A document category of the firm on the portal (ID is its portal id).
    /// </summary>
    public class DocumentCategoryDTO
    {
        public int ID { get; set; }
        public string Description { get; set; }
    }
}

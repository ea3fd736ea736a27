namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A document category to create on the portal; the portal answers with a DocumentCategoryDTO.
    /// </summary>
    public class CreateDocumentCategoryDTO
    {
        public int ID { get; set; }
        public string Description { get; set; }
    }
}

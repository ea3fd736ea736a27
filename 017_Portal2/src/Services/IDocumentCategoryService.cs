using LinqLayer;

namespace Portal2.Services
{
    public interface IDocumentCategoryService
    {
        int Create(DocCategory documentCategory);
        void Update(DocCategory documentCategory);
        bool Delete(int portalID);
    }
}

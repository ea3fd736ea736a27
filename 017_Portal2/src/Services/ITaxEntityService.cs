using LinqLayer;

namespace Portal2.Services
{
    public interface ITaxEntityService
    {
        bool Create(Contact contact);
        bool Update(Contact contact);
        bool Delete(int taxEntityID);
    }
}

/*
 * Returns an IDocManager for a company id; DocManagerFactory creates each one once and reuses it.
 */
namespace AlneBex.DMS.Factory
{
    public interface IDocManagerFactory
    {
        IDocManager GetOrCreate(int companyId);
    }
}

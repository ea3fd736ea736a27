using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Saved custom reports from ReportsCustom.
	/// </summary>
	public interface ICustomReportsRepository : IRepository<CustomReports, ReportsCustom>
	{
	}
}

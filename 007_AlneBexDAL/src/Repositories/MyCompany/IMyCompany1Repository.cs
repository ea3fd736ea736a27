using LinqLayer;

namespace AlneBex.DAL.Repositories.MyCompany
{
	/// <summary>
	/// The company records of tblMyCompanyInfo.
	/// </summary>
	public interface IMyCompany1Repository : IRepository<LinqLayer.MyCompany.MyCompanyInfo1, tblMyCompanyInfo>
	{
	}
}

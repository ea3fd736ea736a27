using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// E-signature requests from ESignatureInfo.
	/// </summary>
	public interface IEsignatureRepository : IRepository<ESignInformation, ESignatureInfo>
	{
	}
}

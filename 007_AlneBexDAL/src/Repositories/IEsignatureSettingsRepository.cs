using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// A company's e-signature settings from ESignatureSettings.
	/// </summary>
	public interface IEsignatureSettingsRepository : IRepository<ESignSettings, ESignatureSettings>
	{
	}
}

using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Online payment methods from tblAPXPayment.
	/// </summary>
	public interface IAPXPaymentMethodRepository : IRepository<APXPaymentInfo, tblAPXPayment>
	{
	}
}

using cytelor.Http;
using LinqLayer;
using Newtonsoft.Json.Linq;

namespace cytelor.Business
{
	public interface IAPXHandler
	{
		void UploadAPXAccountInfo(string merchantProfileID, string merchantID);
		/// <summary>Returns the payment method's portal id.</summary>
		int CreateAPXPaymentMethod(APXPaymentInfo apxPaymentMethod);
		/// <param name="permanent">False keeps the method on the portal, inactive (for the payments made with it).</param>
		void DeleteAPXPaymentMethod(string apxPaymentMethodID, bool permanent);
		void ToggleAPXPortal(bool apxEnabled);
	}

	/// <summary>
	/// The firm's APX (online payment) settings on the portal and its clients' saved payment methods.
	/// </summary>
	public class APXHandler : IAPXHandler
	{
		private readonly IHttpClient http;

		public APXHandler(IHttpClient http)
		{
			this.http = http;
		}

		public void UploadAPXAccountInfo(string merchantProfileID, string merchantID)
		{
			http.Send<object>("PUT", "firm", new { apx_merchant_profile_id = merchantProfileID, apx_merchant_id = merchantID });
		}

		public int CreateAPXPaymentMethod(APXPaymentInfo apxPaymentMethod)
		{
			var body = new
			{
				payment_method_id = apxPaymentMethod.PaymentMethodID,
				payer_id = apxPaymentMethod.PayerID,
				payment_type = apxPaymentMethod.PaymentType,
				last_four = apxPaymentMethod.FourDigitNum,
				expiration = apxPaymentMethod.ExpirationDate,
				account_name = apxPaymentMethod.AccountName,
				is_default = apxPaymentMethod.IsDefault,
				active = true
			};
			return (int)http.Send<JObject>("POST", "apx_payment_methods", body)["id"];
		}

		public void DeleteAPXPaymentMethod(string apxPaymentMethodID, bool permanent)
		{
			foreach(JToken method in http.Send<JArray>("GET", "apx_payment_methods?payment_method_id=" + System.Uri.EscapeDataString(apxPaymentMethodID)))
			{
				if(permanent) http.Send<object>("DELETE", "apx_payment_methods/" + method["id"]);
				else http.Send<object>("PUT", "apx_payment_methods/" + method["id"], new { active = false });
			}
		}

		public void ToggleAPXPortal(bool apxEnabled)
		{
			http.Send<object>("PUT", "firm", new { apx_enabled = apxEnabled });
		}
	}
}

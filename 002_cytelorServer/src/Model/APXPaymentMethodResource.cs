/*
 * Plain data class for a payment method record: an integer id and six string properties whose
 * snake_case names are used as written.
 */
namespace cytelor.Server.Model
{
    public class APXPaymentMethodResource
    {
        public int id { get; set; }
        public string payment_method_id { get; set; }
        public string payment_type { get; set; }
        public string four_digit_num { get; set; }
        public string expiration_date { get; set; }
        public string account_name { get; set; }
        public string payer_id { get; set; }
    }
}

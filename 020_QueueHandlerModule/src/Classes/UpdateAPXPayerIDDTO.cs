/*
 * Carries a payer id to set on one tax entity.
 */
namespace QueueHandler.Module.Classes
{
    public class UpdateAPXPayerIDDTO
    {
        public string PayerID { get; set; }
        public int TaxEntityID { get; set; }
    } 
}

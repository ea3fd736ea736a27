/*
 * Simple lookup entry pairing an integer Id with a text Description.
 */
namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels
{
    public class ContactTitleModel
    {
        public int Id { get; set; }
        public string Description { get; set; }
    }
}

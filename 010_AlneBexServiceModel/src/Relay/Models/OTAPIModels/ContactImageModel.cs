/*
 * Holds raw image bytes with an integer Id, a Guid, and creation and modification timestamps.
 */
using System;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels
{
    public class ContactImageModel
    {
        public int Id { get; set; }
        public Guid ExternalIdentifier { get; set; }
        public byte[] ContactImage { get; set; }
        public DateTime CreatedDate { get; set; }
        public DateTime? ModifiedDate { get; set; }
    }
}

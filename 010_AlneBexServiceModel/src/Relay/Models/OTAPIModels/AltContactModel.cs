/*
 * Two shapes for alternate contacts: a reference holding only the two identifiers, and a full
 * record with name, title, email, three phone numbers, address and timestamps.
 */
using System;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels
{
    /// <summary>
    /// ContactModel.AltContacts holds lists of this shape, not full AltContactModel records.
    /// </summary>
    public class AltContactsIdOnlyModel
    {
        public int Id { get; set; }
        public Guid ExternalIdentifier { get; set; }
    }

    public class AltContactModel
    {
        public int Id { get; set; }
        public Guid ExternalIdentifier { get; set; }
        public Guid ContactExtId { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Title { get; set; }
        public string Email { get; set; }
        public PhoneNumberModel WorkNumber { get; set; }
        public PhoneNumberModel HomeNumber { get; set; }
        public PhoneNumberModel MobileNumber { get; set; }
        public AddressModel Address { get; set; }
        public bool IsMain { get { return false; } } //since this is an alt contact it is not main
        public DateTime CreatedDate { get; set; }
        /// <summary>
        /// Nullable, unlike CreatedDate.
        /// </summary>
        public DateTime? ModifiedDate { get; set; }
    }
}

/*
 * Full contact record: identity, name and type fields, an address, six phone-number slots, web and
 * social links, and timestamps. Alternate and dependent contacts appear here only as id pairs;
 * their full details live in AltContactModel and DependentModel.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels
{
    public class ContactModel
    {
        public int Id { get; set; }
        public Guid ExternalIdentifier { get; set; }
        public byte[] ContactImage { get; set; }
        public string FileAs { get; set; }
        public int? ContactTypeId { get; set; }
        public string EntityType { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Title { get; set; }
        public string AccountNumber { get; set; }
        public AddressModel Address { get; set; }
        public string Email { get; set; }

        /// <summary>
        /// Six separate PhoneNumberModel slots; any may be null, and each carries its own Type
        /// value alongside the number.
        /// </summary>
        public PhoneNumberModel PrimaryNumber { get; set; }
        public PhoneNumberModel WorkNumber { get; set; }
        public PhoneNumberModel HomeNumber { get; set; }
        public PhoneNumberModel MobileNumber { get; set; }
        public PhoneNumberModel AlternateNumber { get; set; }
        public PhoneNumberModel InternationalNumber { get; set; }

        public string MainWebsite { get; set; }
        public string Twitter { get; set; }
        public string Facebook { get; set; }
        public string LinkedIn { get; set; }
        public DateTime CreatedDate { get; set; }
        public DateTime? ModifiedDate { get; set; }
        /// <summary>
        /// Neither list is initialized, so both are null until assigned; check before iterating.
        /// </summary>
        public List<AltContactsIdOnlyModel> AltContacts { get; set; }
        public List<DependentContactsIdOnlyModel> Dependents { get; set; }
    }
}

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A new tax entity (a client) for the firm with the given account number; the portal answers
    /// with the entity and its ID (as an UpdateTaxEntityDTO).
    /// </summary>
    public class CreateTaxEntityDTO
    {
        public long Firm_AccountNumber { get; set; }
        public string FileAs { get; set; }
        public string PrintAs { get; set; }
        public string APXPayerID { get; set; }
        public bool? APXSurchargeClient { get; set; }
        public string ContactAccountNumber { get; set; }
        public string AddressLine1 { get; set; }
        public string AddressLine2 { get; set; }
        public string AddressLine3 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string ZipCode { get; set; }
        public string Country { get; set; }
        public string Email { get; set; }
        public string Website { get; set; }
        public string Twitter { get; set; }
        public string Facebook { get; set; }
        public string LinkedIn { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Title { get; set; }
        public string WorkPhone { get; set; }
        public string HomePhone { get; set; }
        public string Fax { get; set; }
        public string MobilePhone { get; set; }
        public string AltPhone { get; set; }
        public string InternationalPhone { get; set; }
        public string Custom1 { get; set; }
        public string Custom2 { get; set; }
        public string Custom3 { get; set; }
        public string Custom4 { get; set; }
        public string Custom5 { get; set; }
    }
}

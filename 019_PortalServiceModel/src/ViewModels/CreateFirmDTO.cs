namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A new firm for the portal: the product's account number with the firm's name, address and
    /// subdomain. The portal answers with the firm's API credentials.
    /// </summary>
    public class CreateFirmDTO
    {
        public long AccountNumber { get; set; }
        public string FirmName { get; set; }
        public string Address { get; set; }
        public string Email { get; set; }
        public string Phone { get; set; }
        public string SubDomain { get; set; }
        public string APXUrl { get; set; }
    }
}

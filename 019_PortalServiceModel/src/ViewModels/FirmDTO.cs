namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The signed-in firm as the portal holds it: its site (subdomain, logo, settings page) and its
    /// card-payment (APX) settings.
    /// </summary>
    public class FirmDTO
    {
        public long AccountNumber { get; set; }
        public string FirmName { get; set; }
        public string SubDomain { get; set; }
        public string LogoExt { get; set; }
        public string SettingsURL { get; set; }
        public string APXUrl { get; set; }
        public bool APXEnabled { get; set; }
        public bool APX2Enabled { get; set; }
        public bool APXSurchargeClient { get; set; }
        public string APXMerchantProfileID { get; set; }
        public string APXMerchantID { get; set; }
    }
}

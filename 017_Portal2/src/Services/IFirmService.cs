using LinqLayer;

namespace Portal2.Services
{
    public interface IFirmService
    {
        bool IsPortal2Enabled();
        bool IsAPITokenAuthenticated();
        string GetSubDomain();
        string GetLogoExt();
        string GetSettingsURL();
        bool ValidateSubDomain(string subDomain, ref string validateErrorString);
        string Create(MyCompany myCompany);
        bool Delete();
        bool IsAPXEnabled();
        bool UpdateAPXSurchargeClient(bool surchargeClient);
        bool UploadAPXInfo(string merchantProfileID, string merchantID, bool apx2Enabled);
        bool DeleteAPXInfo();
        bool UpdateAPXFields(string merchantID);
    }
}

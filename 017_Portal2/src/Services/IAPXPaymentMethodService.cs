using System.Collections.Generic;
using LinqLayer;
using PortalServiceModel.ViewModels;

namespace Portal2.Services
{
    public interface IAPXPaymentMethodService
    {
        int CreateAPXPaymentMethod(int taxEntityID, APXPaymentInfo cardInfo);
        bool DeleteAPXPaymentMethod(int portal2ID);
        List<APXPaymentMethodDTO> GetAllAPXPaymentMethods();
    }
}

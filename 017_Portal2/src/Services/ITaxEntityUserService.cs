using System.Collections.Generic;
using PortalServiceModel.ViewModels;

namespace Portal2.Services
{
    public interface ITaxEntityUserService
    {
        List<TaxEntityUserDTO> GetTaxEntityUsers(string userEmail);
        bool Create(int taxEntityID, string emailAddress);
        bool Delete(int taxEntityID, string emailAddress);
    }
}

using System.Collections.Generic;
using PortalServiceModel.ViewModels;

namespace Portal2.Services
{
    public interface IUserService
    {
        List<UserDTO> GetAll(int taxEntityID);
        List<UserDTO> GetAllByFirm();
        bool Create(string emailAddress, string firstName, string lastName);
    }
}

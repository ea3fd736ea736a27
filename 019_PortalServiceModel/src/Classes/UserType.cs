/*
 * Names the three kinds of user account: Admin, Firm and User.
 */
namespace PortalServiceModel.Classes
{
    public enum UserType
    {
        Admin,
        Firm,
        User,
    }
}

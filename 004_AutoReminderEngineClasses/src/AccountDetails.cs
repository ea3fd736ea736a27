using System.Collections.Generic;
using System.Linq;

namespace AutoReminderEngine.Classes
{
    /// <summary>
    /// The accounts the engine works through each cycle: the company registry folders, each naming
    /// one company database.
    /// </summary>
    public static class AccountDetails
    {
        public static List<string> GetDetails()
        {
            return RegistryHelper.CompanyRegistryFolders().ToList();
        }
    }
}

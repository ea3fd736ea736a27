using LinqLayer;
using Microsoft.Win32;
using cytelor.ManagementContract;
using System;
using System.Data.SqlClient;
using System.Linq;

namespace AutoReminderEngine.Classes
{
    public static class RegistryHelper
    {
        private static RegistryKey BaseKeys(bool forWriting = false)
        {
            // Looks for the key under the current user first and falls back to the local machine.
            // It can still return null.
            RegistryKey retVal = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr", forWriting);
            if (retVal == null && forWriting)
            {
                try
                {
                    Registry.CurrentUser.CreateSubKey(@"Software\Dormetro\SecAttr");
                    retVal = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr", forWriting);
                }
                catch { }
            }

            if (retVal == null)
            {
                try
                {
                    if (forWriting)
                    {
                        Registry.LocalMachine.CreateSubKey(@"Software\Dormetro\SecAttr");
                    }
                    retVal = Registry.LocalMachine.OpenSubKey(@"Software\Dormetro\SecAttr", forWriting);
                }
                catch { }
            }
            return retVal;
        }

        private static RegistryKey OpenKeys(string regFolderName)
        {
            var retReg = BaseKeys();
            if (!String.IsNullOrEmpty(regFolderName))
                retReg = retReg.OpenSubKey(regFolderName, false);
            return retReg;
        }

        private static RegistryKey SetKeys(string regFolderName)
        {
            var retReg = BaseKeys(true);
            if (!String.IsNullOrEmpty(regFolderName))
            {
                retReg = retReg.CreateSubKey(regFolderName, RegistryKeyPermissionCheck.ReadWriteSubTree);
            }
            return retReg;
        }
        
        /// <summary>
        /// Gets the registry subfolders in Software\Dormetro\SecAttr, or only the Default folder when there are none
        /// </summary>
        public static string[] CompanyRegistryFolders()
        {
            var retVal = OpenKeys(null);
            // Returns one empty name when nothing is found, which the connection code treats as
            // the default "LocalServer" folder.
            if (retVal == null || retVal.GetSubKeyNames().Count() == 0)
                return new string[] { "" };
            return retVal.GetSubKeyNames().ToArray();
        }

        /// <summary>
        /// Grabs the values out of the selected Registry folder, and assigns it to the WCF Data Contract that correspondes with that shape. This also will fill in default values if there is no value for an allowed registry value (i.e. user is missing)
        /// </summary>
        public static SQLConfig CreateSQLConfigFromRegistry(string regFolder)
        {
            var regOut = OpenKeys(regFolder);
            if (regOut == null)
            {
                return EmptyConfig();
            }
            return new SQLConfig
            {
                Display = (String.IsNullOrEmpty(regFolder)) ? "LocalServer" : regFolder,
                Server = (string)regOut.GetValue("SQLServer", ""),
                Instance = (string)regOut.GetValue("Instance", ""),
                Database = (string)regOut.GetValue("Database", ""),
                User = (string)regOut.GetValue("SQLUser", ""),
                Password = (string)regOut.GetValue("SQLPass", ""),
                Endpoint = (string)regOut.GetValue("PortalEndpoint", "")
            };
        }

        /// <summary>
        /// A blank data contract for the SQLConfig class, with all fields empty.
        /// </summary>
        private static SQLConfig EmptyConfig()
        {
            return new SQLConfig
            {
                Display = "LocalServer",
                Server = "",
                Instance = "",
                Database = "",
                User = "",
                Password = "",
                Endpoint = ""
            };
        }

        /// <summary>
        /// Creates an SQLConnectionStringBuilder object from a SQLConfig, which is used to make a full connection string
        /// </summary>
        public static SqlConnectionStringBuilder SqlConnectionStringFromConfig(this SQLConfig config)
        {

            // Fills each empty field with a default and writes it back into the config passed in.
            if (string.IsNullOrEmpty(config.Server)) config.Server = Environment.MachineName;
            if (string.IsNullOrEmpty(config.Instance)) config.Instance = "DORMETROSYSTEMS";
            if (string.IsNullOrEmpty(config.Database)) config.Database = "PelriNorPro";
            if (string.IsNullOrEmpty(config.User)) config.User = "sa";
            if (string.IsNullOrEmpty(config.Password)) config.Password = "<SQL_PASSWORD>";
            return new SqlConnectionStringBuilder
            {
                DataSource = String.Format(@"{0}\{1}", config.Server, config.Instance),
                InitialCatalog = config.Database,
                UserID = config.User,
                Password = config.Password
            };
        }
    }
}

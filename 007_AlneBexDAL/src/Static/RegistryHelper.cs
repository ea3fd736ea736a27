/*
 * Reads and writes per-company SQL connection settings and a portal endpoint in the Windows
 * registry. Each company is a subkey under one base settings key, taken from the current user's
 * hive or, failing that, the local machine's. An empty folder name stands for the base key itself,
 * shown as "LocalServer". Readers go through OpenKeys and get null or empty results for missing
 * keys, while writers go through SetKeys or BaseKeys(true), which create missing keys.
 * SqlConnectionStringFromConfig fills gaps with built-in defaults, and OverwriteConfigurations
 * replaces the whole set by clearing every folder before writing each given config.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security;
using Microsoft.Win32;
using System.Data.SqlClient;
using cytelor.ManagementContract;

namespace ServiceRegistryHelper
{
    public static class RegistryHelper
    {
        /// <summary>
        /// Tries the current user hive first and, when writing, creates the key there if it is
        /// absent. Only when that still yields null does it try the local machine hive, creating
        /// the key there too when writing. Exceptions from creating or opening are swallowed, so
        /// callers may get null.
        /// </summary>
        private static RegistryKey BaseKeys(bool forWriting = false)
        {
            RegistryKey pathCU = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr", forWriting);
            if (pathCU == null && forWriting)
            {
                try
                {
                    Registry.CurrentUser.CreateSubKey(@"Software\Dormetro\SecAttr");
                    pathCU = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr", forWriting);
                }
                catch
                {
                }
            }
            if (pathCU == null)
            {
                try
                {
                    if (forWriting)
                    {
                        Registry.LocalMachine.CreateSubKey(@"Software\Dormetro\SecAttr");
                    }
                    pathCU = Registry.LocalMachine.OpenSubKey(@"Software\Dormetro\SecAttr", forWriting);
                }
                catch { }
            }

            return pathCU;
        }
        private static RegistryKey OpenKeys(string regFolderName)
        {
            // An empty name gives the base key itself; otherwise a read-only subkey, which is null
            // if either level is missing.
            RegistryKey pathCU = string.IsNullOrEmpty(regFolderName) ? BaseKeys() : BaseKeys()?.OpenSubKey(regFolderName);
            // A "LocalServer" folder with no subkey of its own falls back to the base key,
            // matching the Display name that CreateSQLConfigFromRegistry gives the base key.
            if(pathCU == null && regFolderName == "LocalServer")
            {
                pathCU = BaseKeys();
            }
            return pathCU;
        }
        /// <summary>
        /// Opens the base key for writing and creates or opens the named subkey with read-write
        /// access over its subtree; an empty name writes to the base key directly.
        /// </summary>
        private static RegistryKey SetKeys(string regFolderName)
        {
            if (!string.IsNullOrEmpty(regFolderName))
            {
                return BaseKeys(true).CreateSubKey(regFolderName, RegistryKeyPermissionCheck.ReadWriteSubTree);
            }
            return BaseKeys(true);
        }

        /// <summary>
        /// With no base key or no subkeys, this returns a single empty string rather than an empty
        /// array, so a caller looping over the result still visits the base key once.
        /// </summary>
        public static string[] CompanyRegistryFolders()
        {
            RegistryKey pathCU = OpenKeys("");
            if (pathCU == null || pathCU.GetSubKeyNames().Count() == 0)
            {
                return new string[] { "" };
            }
            return pathCU.GetSubKeyNames().ToArray();
        }
        /// <summary>
        /// When the key is missing, this returns EmptyConfig whatever withDefaults says. Each
        /// absent value falls back to the built-in default when withDefaults is true, else to "".
        /// For example, no "Database" value with withDefaults false gives Database "". The string
        /// casts throw if a value is stored as a non-string type.
        /// </summary>
        public static SQLConfig CreateSQLConfigFromRegistry(string regFolder, bool withDefaults = false)
        {
            SQLConfig defaults = DefaultConfig();

            RegistryKey pathCU = OpenKeys(regFolder);
            if(pathCU == null)
            {
                return EmptyConfig();
            }

            return new SQLConfig
            {
                Display = string.IsNullOrEmpty(regFolder) ? "LocalServer" : regFolder,
                Server = (string)pathCU.GetValue("SQLServer", withDefaults ? defaults.Server : ""),
                Instance = (string)pathCU.GetValue("Instance", withDefaults ? defaults.Instance : ""),
                Database = (string)pathCU.GetValue("Database", withDefaults ? defaults.Database : ""),
                User = (string)pathCU.GetValue("SQLUser", withDefaults ? defaults.User : ""),
                Password = (string)pathCU.GetValue("SQLPass", withDefaults ? defaults.Password : ""),
                Endpoint = (string)pathCU.GetValue("PortalEndpoint", withDefaults ? defaults.Endpoint : ""),
            };
        }
        /// <summary>
        /// This is what a missing key reads as: every field empty and Display "LocalServer", the
        /// same name used for the base key.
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
                Endpoint = "",
            };
        }
        /// <summary>
        /// Server is the current machine name, read on each call. Display is left unset because
        /// only the SQL fields and Endpoint are used as fallbacks.
        /// </summary>
        private static SQLConfig DefaultConfig()
        {
            return new SQLConfig
            {
                Server = Environment.MachineName,
                Instance = "DORMETROSYSTEMS",
                Database = "PelriNorPro",
                User = "sa",
                Password = "<default-sql-password>",
                Endpoint = $"https://api.vendor-cloud.example",
            };
        }

        /// <summary>
        /// Fills empty fields in place on the passed config, so the caller's object keeps the
        /// defaults afterwards. Endpoint is not touched. Example: Server "" and Instance "" give
        /// DataSource "&lt;machine name&gt;\DORMETROSYSTEMS".
        /// </summary>
        public static SqlConnectionStringBuilder SqlConnectionStringFromConfig(this SQLConfig config)
        {
            SQLConfig defaults = DefaultConfig();
            if (string.IsNullOrEmpty(config.Server))
            {
                config.Server = defaults.Server;
            }
            if (string.IsNullOrEmpty(config.Instance))
            {
                config.Instance = defaults.Instance;
            }
            if (string.IsNullOrEmpty(config.Database))
            {
                config.Database = defaults.Database;
            }
            if (string.IsNullOrEmpty(config.User))
            {
                config.User = defaults.User;
            }
            if (string.IsNullOrEmpty(config.Password))
            {
                config.Password = defaults.Password;
            }

            // After the filling above, both parts of DataSource are non-empty. A builder is
            // returned rather than a string, so callers can still adjust it before reading
            // ConnectionString.
            return new SqlConnectionStringBuilder
            {
                DataSource = $"{config.Server}\\{config.Instance}",
                InitialCatalog = config.Database,
                UserID = config.User,
                Password = config.Password,
            };
        }

        /// <summary>
        /// Returns null both when the folder cannot be opened and when it has no PortalEndpoint
        /// value.
        /// </summary>
        public static string CheckPortalEndpoingFromRegistry(string regFolderName)
        {
            RegistryKey pathCU = OpenKeys(regFolderName);

            if (pathCU == null)
            {
                return null;
            }

            return (string)pathCU.GetValue("PortalEndpoint", null);
        }

        /// <summary>
        /// The portal endpoint of the folder, read as CheckPortalEndpoingFromRegistry reads it.
        /// </summary>
        public static string GetPortal2EndPoint(string regFolderName)
        {
            return CheckPortalEndpoingFromRegistry(regFolderName);
        }

        /// <summary>
        /// The folder's "GetAllAPXRecurringPaymentSchedules" flag (True/False text or a DWORD);
        /// false when it is not set.
        /// </summary>
        public static bool GetAllAPXRecurringPaymentSchedules(string regFolderName)
        {
            // A stored string other than "True" or "False" (any case) makes Convert.ToBoolean
            // throw; a numeric value is true when non-zero.
            return Convert.ToBoolean(OpenKeys(regFolderName)?.GetValue("GetAllAPXRecurringPaymentSchedules", false) ?? false);
        }

        /// <summary>
        /// Every value of the folder as "Name = value", one a line, for the log; the SQL password
        /// is not shown.
        /// </summary>
        public static string GetConfigValues(string regFolderName)
        {
            RegistryKey pathCU = OpenKeys(regFolderName);
            if (pathCU == null)
            {
                return string.Empty;
            }
            // Values are listed in the order the registry returns them, and a key with no values
            // gives an empty string.
            return string.Join(Environment.NewLine, pathCU.GetValueNames()
                .Select(name => $"{name} = {(name == "SQLPass" ? "********" : pathCU.GetValue(name))}"));
        }

        /// <summary>
        /// Display picks the subkey, created if absent; an empty Display writes to the base key.
        /// Each non-empty field is written and each empty one deleted, with missing values ignored,
        /// so the key mirrors the object's fields afterwards.
        /// </summary>
        public static void UpdateOrAddConfig(SQLConfig sql)
        {
            RegistryKey pathCU = SetKeys(sql.Display);

            if(!string.IsNullOrEmpty(sql.Server))
            {
                pathCU.SetValue("SQLServer", sql.Server);
            }
            else
            {
                pathCU.DeleteValue("SQLServer", false);
            }
            if (!string.IsNullOrEmpty(sql.Instance))
            {
                pathCU.SetValue("Instance", sql.Instance);
            }
            else
            {
                pathCU.DeleteValue("Instance", false);
            }
            if (!string.IsNullOrEmpty(sql.Database))
            {
                pathCU.SetValue("Database", sql.Database);
            }
            else
            {
                pathCU.DeleteValue("Database", false);
            }
            if (!string.IsNullOrEmpty(sql.User))
            {
                pathCU.SetValue("SQLUser", sql.User);
            }
            else
            {
                pathCU.DeleteValue("SQLUser", false);
            }
            // A blank password, or one equal to the built-in default, is deleted rather than
            // stored. A config filled by SqlConnectionStringFromConfig therefore saves no
            // password, and reading it back with defaults restores the same one.
            if (!string.IsNullOrWhiteSpace(sql.Password) && sql.Password != "<default-sql-password>")
            {
                pathCU.SetValue("SQLPass", sql.Password);
            }
            else
            {
                pathCU.DeleteValue("SQLPass", false);
            }
            if (!string.IsNullOrEmpty(sql.Endpoint))
            {
                pathCU.SetValue("PortalEndpoint", sql.Endpoint);
            }
            else
            {
                pathCU.DeleteValue("PortalEndpoint", false);
            }
        }
        /// <summary>
        /// Only the six known values are deleted; any other values in the key are left. A missing
        /// folder is a quiet no-op.
        /// </summary>
        public static void RemoveConfig(string FolderName)
        {
            RegistryKey pathCU = null;
            if (string.IsNullOrEmpty(FolderName))
            {
                pathCU = BaseKeys(true);
            }
            else
            {
                pathCU = BaseKeys(true).OpenSubKey(FolderName, true);
            }
            if(pathCU == null)
            {
                return;
            }

            pathCU.DeleteValue("SQLServer", false);
            pathCU.DeleteValue("Instance", false);
            pathCU.DeleteValue("Database", false);
            pathCU.DeleteValue("SQLUser", false);
            pathCU.DeleteValue("SQLPass", false);
            pathCU.DeleteValue("PortalEndpoint", false);

            // Only a named folder left with no values is removed, and DeleteSubKeyTree also takes
            // any subkeys nested under it. The base key itself is never deleted.
            if(pathCU.GetValueNames().Length == 0  && !string.IsNullOrEmpty(FolderName))
            {
                BaseKeys(true).DeleteSubKeyTree(FolderName, false);
            }
        }

        /// <summary>
        /// All existing folders are cleared first, so any company absent from configs loses its
        /// settings; only with no company folders does the empty folder name clear the base key.
        /// </summary>
        public static void OverwriteConfigurations(List<SQLConfig> configs)
        {
            foreach(var folder in CompanyRegistryFolders())
            {
                RemoveConfig(folder);
            }

            // Each config lands in the folder named by its Display. Two configs with the same
            // Display share one key, and the later one sets or deletes every field the earlier one
            // wrote.
            foreach(var config in configs)
            {
                UpdateOrAddConfig(config);
            }
        }
    }
}

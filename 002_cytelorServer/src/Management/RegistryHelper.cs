/*
 * Stores and reads SQL connection settings in the registry, one subkey per configuration under a
 * fixed base key, with the base key itself holding the unnamed LocalServer configuration. Reads go
 * through OpenKeys and writes through SetKeys, both built on BaseKeys, which tries the current
 * user's hive first and then the local machine hive. CreateSQLConfigFromRegistry turns a key into
 * an SQLConfig, and SqlConnectionStringFromConfig fills empty fields from DefaultConfig.
 * OverwriteConfigurations replaces the stored set by removing each folder and then writing each
 * given config.
 */
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using cytelor.ManagementContract;

namespace cytelor.Server.Management
{
    public static class RegistryHelper
    {

        /// <summary>
        /// Returns the base settings key, or null. When writing, a missing current-user key is
        /// created first. If the key is still null, the local machine hive is tried, and the key is
        /// created there too when writing. Exceptions from create or open are swallowed, so callers
        /// get null rather than an error.
        /// </summary>
        private static RegistryKey BaseKeys(bool forWriting = false)
        {
            RegistryKey bkey = Registry.CurrentUser.OpenSubKey("Software\\Dormetro\\SecAttr", forWriting);
            if (bkey == null & forWriting)
            {
                try
                {
                    Registry.CurrentUser.CreateSubKey("Software\\Dormetro\\SecAttr");
                    bkey = Registry.CurrentUser.OpenSubKey("Software\\Dormetro\\SecAttr", forWriting);
                } catch {}
            }
            if (bkey == null)
            {
                try
                {
                    if (forWriting)
                        Registry.LocalMachine.CreateSubKey("Software\\Dormetro\\SecAttr");
                    bkey = Registry.LocalMachine.OpenSubKey("Software\\Dormetro\\SecAttr", forWriting);
                }
                catch { }
            }
            return bkey;
        }

        /// <summary>
        /// Opens a named subfolder read-only. An empty or null name, or a missing base key, returns
        /// the base key itself. The name LocalServer falls back to the base key when no such subkey
        /// exists, which matches the Display that CreateSQLConfigFromRegistry gives an empty folder
        /// name.
        /// </summary>
        private static RegistryKey OpenKeys(string regFolderName)
        {
            RegistryKey baseKey = BaseKeys();
            RegistryKey key = (string.IsNullOrEmpty(regFolderName) || baseKey == null) ? baseKey : baseKey.OpenSubKey(regFolderName);
            if (key == null && regFolderName == "LocalServer")
                key = BaseKeys();
            return key;
        }

        /// <summary>
        /// Opens the base key for writing, or creates or opens a named subkey beneath it with
        /// read-write access. If BaseKeys returns null, a named folder throws
        /// NullReferenceException and an unnamed one returns null.
        /// </summary>
        private static RegistryKey SetKeys(string regFolderName)
        {
            return string.IsNullOrEmpty(regFolderName) ? BaseKeys(true) : BaseKeys(true).CreateSubKey(regFolderName, RegistryKeyPermissionCheck.ReadWriteSubTree);
        }


        /// <summary>
        /// Lists the subkey names under the base key. With no base key or no subkeys, the result is
        /// a single empty string, so callers always get at least one entry, and OpenKeys maps that
        /// empty entry to the base key.
        /// </summary>
        public static string[] CompanyRegistryFolders()
        {
            RegistryKey key = OpenKeys("");
            if (key == null || key.GetSubKeyNames().Count() == 0) return new string[] { "" };
            return key.GetSubKeyNames().ToArray();
        }

        public static SQLConfig CreateSQLConfigFromRegistry(string regFolder, bool withDefaults=false)
        {
            // A missing value reads as an empty string unless withDefaults is set; then the
            // matching DefaultConfig field is used. For example, with no Database value and
            // withDefaults true, Database comes from DefaultConfig. A missing key gives
            // EmptyConfig whatever withDefaults is.
            SQLConfig config = DefaultConfig();

            RegistryKey key = OpenKeys(regFolder);
            if (key == null) return EmptyConfig();
            return new SQLConfig
            {
                Display = String.IsNullOrEmpty(regFolder) ? "LocalServer" : regFolder,
                Server = (string)key.GetValue("SQLServer", withDefaults ? config.Server : ""),
                Instance = (string)key.GetValue("Instance", withDefaults ? config.Instance : ""),
                Database = (string)key.GetValue("Database", withDefaults ? config.Database : ""),
                User = (string)key.GetValue("SQLUser", withDefaults ? config.User : ""),
                Password = (string)key.GetValue("SQLPass", withDefaults ? config.Password : ""),
                Endpoint = (string)key.GetValue("PortalEndpoint", withDefaults ? config.Endpoint : "")
            };
        }

        /// <summary>
        /// All fields are empty and the display name is LocalServer. CreateSQLConfigFromRegistry
        /// returns this when no settings key can be opened.
        /// </summary>
        private static SQLConfig EmptyConfig()
        {
            return new SQLConfig {
                Display = "LocalServer",
                Server = "",
                Instance = "",
                Database = "",
                User = "",
                Password = "",
                Endpoint = "" };
        }

        /// <summary>
        /// Fallback values, with the local machine name as the server. Display is left unset.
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
                Endpoint = "https://api.hosted-gateway.example"
            };
        }

        /// <summary>
        /// Each empty server, instance, database, user or password field of config is replaced from
        /// DefaultConfig before the builder is filled. Endpoint and Display play no part in the
        /// connection string.
        /// </summary>
        public static SqlConnectionStringBuilder SqlConnectionStringFromConfig(this SQLConfig config)
        {
            SQLConfig defaultConfig = DefaultConfig();
            if (string.IsNullOrEmpty(config.Server))
                config.Server = defaultConfig.Server;
            if (string.IsNullOrEmpty(config.Instance))
                config.Instance = defaultConfig.Instance;
            if (string.IsNullOrEmpty(config.Database))
                config.Database = defaultConfig.Database;
            if (string.IsNullOrEmpty(config.User))
                config.User = defaultConfig.User;
            if (string.IsNullOrEmpty(config.Password))
                config.Password = defaultConfig.Password;

            var bldr = new SqlConnectionStringBuilder();
            // Data source is server\instance, e.g. MACHINE1 and DORMETROSYSTEMS give
            // "MACHINE1\DORMETROSYSTEMS".
            bldr.DataSource = string.Format("{0}\\{1}", config.Server, config.Instance);
            bldr.InitialCatalog = config.Database;
            bldr.UserID = config.User;
            bldr.Password = config.Password;

            return bldr;
        }

        /// <summary>
        /// Returns a folder's stored PortalEndpoint, or null when the key or the value is absent.
        /// Unlike CreateSQLConfigFromRegistry, it applies no default.
        /// </summary>
        public static string CheckPortalEndpoingFromRegistry(string regFolderName)
        {
            RegistryKey key = OpenKeys(regFolderName);
            if (key == null) return null;
            return (string)key.GetValue("PortalEndpoint");
        }

        /// <summary>
        /// Writes each non-empty field as a registry value and deletes the value for each empty
        /// one, so the key ends up mirroring the config. DeleteValue with false ignores a value
        /// that is already absent.
        /// </summary>
        public static void UpdateOrAddConfig(SQLConfig sql)
        {
            // The folder comes from Display, so a config read with Display LocalServer is written
            // to a LocalServer subkey, not the base key. OpenKeys then prefers that subkey on
            // later reads.
            RegistryKey key = SetKeys(sql.Display);
            if (!String.IsNullOrEmpty(sql.Server))
                key.SetValue("SQLServer", sql.Server);
            else
                key.DeleteValue("SQLServer", false);

            if (!String.IsNullOrEmpty(sql.Instance))
                key.SetValue("Instance", sql.Instance);
            else
                key.DeleteValue("Instance", false);

            if (!String.IsNullOrEmpty(sql.Database))
                key.SetValue("Database", sql.Database);
            else
                key.DeleteValue("Database", false);

            if (!String.IsNullOrEmpty(sql.User))
                key.SetValue("SQLUser", sql.User);
            else
                key.DeleteValue("SQLUser", false);

            // The password is also removed when it is whitespace or equals the built-in default,
            // so only a non-default password is stored. SqlConnectionStringFromConfig restores the
            // default when the stored value reads back empty.
            if (!String.IsNullOrWhiteSpace(sql.Password) && sql.Password != "<default-sql-password>")
                key.SetValue("SQLPass", sql.Password);
            else
                key.DeleteValue("SQLPass", false);

            if (!String.IsNullOrEmpty(sql.Endpoint))
                key.SetValue("PortalEndpoint", sql.Endpoint);
            else
                key.DeleteValue("PortalEndpoint", false);
        }

        /// <summary>
        /// Deletes the six settings values from the base key (empty name) or from a named subkey.
        /// The base key itself is never deleted.
        /// </summary>
        public static void RemoveConfig(string FolderName)
        {
            RegistryKey key = null;
            if (String.IsNullOrEmpty(FolderName))
                key = BaseKeys(true);
            else
                key = BaseKeys(true).OpenSubKey(FolderName, true);
            if (key == null) return;
            key.DeleteValue("SQLServer", false);
            key.DeleteValue("Instance", false);
            key.DeleteValue("Database", false);
            key.DeleteValue("SQLUser", false);
            key.DeleteValue("SQLPass", false);
            key.DeleteValue("PortalEndpoint", false);
            // Only values are counted, so a named subkey with no values left is deleted together
            // with any child keys it still has.
            if (key.GetValueNames().Length == 0 && !String.IsNullOrEmpty(FolderName))
            {
                BaseKeys(true).DeleteSubKeyTree(FolderName, false);
            }
        }

        /// <summary>
        /// When there are no subfolders, CompanyRegistryFolders gives one empty name, so the base
        /// key's values are cleared. When subfolders exist, only those are cleared and the base
        /// key's values stay. Configs are then written in list order.
        /// </summary>
        public static void OverwriteConfigurations(List<SQLConfig> configs)
        {
            foreach(var SubRegName in CompanyRegistryFolders())
            {
                RemoveConfig(SubRegName);
            }
            foreach(SQLConfig config in configs)
            {
                UpdateOrAddConfig(config);
            }
        }
    }
}

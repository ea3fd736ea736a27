/*
 * Static helpers for the service's settings and data. Web service addresses come from the per-user
 * SecAttr registry key, with built-in defaults, and each of the four services has a matching SOAP
 * binding. The SQL connection string is built from the same key, which DemandForceSync fills from
 * config.xml. The remaining methods read sync credentials, flags, settings and visit dates from
 * the database through LinqLayer.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Text;
using System.Data.SqlClient;
using System.ServiceModel;
using Microsoft.Win32;
using System.Data;

namespace PrireRia
{
    public class Storage
    {
        public static EndpointAddress GetEndpoint()
        {
            // Each endpoint getter pairs a registry value name with a default address, and the
            // matching Get*Binding supplies the transport settings.
            return GetSettingEndpoint("RegistrationEndpoint", "http://license.vendor.example/advRegSvc.asmx");
        }

        public static EndpointAddress GetSkuEndpoint()
        {
            return GetSettingEndpoint("LicenseEndpoint", "http://license.vendor.example/License.asmx");
        }

        public static EndpointAddress GetProxyEndpoint()
        {
            return GetSettingEndpoint("MessageProxyEndpoint", "http://license.vendor.example/UpdateService/MessageProxy.asmx");
        }

        public static EndpointAddress GetUpdateEndpoint()
        {
            return GetSettingEndpoint("UpdateEndpoint", "http://license.vendor.example/UpdateService/UpdateInfoAsp.asmx");
        }

        /// <summary>
        /// The service address from the named value under Software\Dormetro\SecAttr, or the default
        /// when it is not set.
        /// </summary>
        private static EndpointAddress GetSettingEndpoint(string valueName, string defaultAddress)
        {
            using (var reg = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr"))
            {
                // A missing key gives the default here, and GetValue gives the same default when
                // only the named value is missing, so both cases behave alike. The key is disposed
                // once the address is built.
                return new EndpointAddress(reg == null ? defaultAddress : (string)reg.GetValue(valueName, defaultAddress));
            }
        }

        public static BasicHttpBinding GetBinding()
        {
            // Has the same name and settings as GetBinding's counterpart GetUpdateBinding, but
            // leaves Expect100Continue unchanged.
            var output = new BasicHttpBinding()
            {
                Name = "UpdateRequestSoap",
                CloseTimeout = new TimeSpan(0, 1, 0),
                OpenTimeout = new TimeSpan(0, 1, 0),
                ReceiveTimeout = new TimeSpan(0, 10, 0),
                AllowCookies = false,
                BypassProxyOnLocal = false,
                HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                MaxBufferSize = 65536,
                MaxBufferPoolSize = 524288,
                MessageEncoding = WSMessageEncoding.Text,
                TextEncoding = Encoding.UTF8,
                TransferMode = TransferMode.Buffered,
                ReaderQuotas = { MaxDepth = 12, MaxStringContentLength = 8192, MaxArrayLength = 16384, MaxBytesPerRead = 4096, MaxNameTableCharCount = 16384 },
                Security = { 
                    Mode = BasicHttpSecurityMode.None, 
                    Transport = {
                        ClientCredentialType = HttpClientCredentialType.None, ProxyCredentialType = HttpProxyCredentialType.None, Realm = ""
                    }, 
                    Message = {
                        ClientCredentialType = BasicHttpMessageCredentialType.UserName, AlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default
                    }
                }
            };

            return output;
        }

        public static BasicHttpBinding GetSkuBinding()
        {
            // Uses the same settings as GetBinding, under the LicenseSoap name.
            var output = new BasicHttpBinding()
            {
                Name = "LicenseSoap",
                CloseTimeout = new TimeSpan(0, 1, 0),
                OpenTimeout = new TimeSpan(0, 1, 0),
                ReceiveTimeout = new TimeSpan(0, 10, 0),
                AllowCookies = false,
                BypassProxyOnLocal = false,
                HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                MaxBufferSize = 65536,
                MaxBufferPoolSize = 524288,
                MessageEncoding = WSMessageEncoding.Text,
                TextEncoding = Encoding.UTF8,
                TransferMode = TransferMode.Buffered,
                ReaderQuotas = { MaxDepth = 12, MaxStringContentLength = 8192, MaxArrayLength = 16384, MaxBytesPerRead = 4096, MaxNameTableCharCount = 16384 },
                Security = { 
                    Mode = BasicHttpSecurityMode.None, 
                    Transport = {
                        ClientCredentialType = HttpClientCredentialType.None, ProxyCredentialType = HttpProxyCredentialType.None, Realm = ""
                    }, 
                    Message = {
                        ClientCredentialType = BasicHttpMessageCredentialType.UserName, AlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default
                    }
                }
            };

            return output;
        }

        public static BasicHttpBinding GetProxyBinding()
        {
            // Holds the same values as the initializer-based bindings, set one property at a time.
            BasicHttpBinding output = new BasicHttpBinding();
            output.Name = "MessageProxySoap";
            output.CloseTimeout = new TimeSpan(0, 1, 0);
            output.OpenTimeout = new TimeSpan(0, 1, 0);
            output.ReceiveTimeout = new TimeSpan(0, 10, 0);
            output.AllowCookies = false;
            output.BypassProxyOnLocal = false;
            output.HostNameComparisonMode = HostNameComparisonMode.StrongWildcard;
            output.MaxBufferSize = 65536;
            output.MaxBufferPoolSize = 524288;
            output.MessageEncoding = WSMessageEncoding.Text;
            output.TextEncoding = System.Text.Encoding.UTF8;
            output.TransferMode = TransferMode.Buffered;
            output.ReaderQuotas.MaxDepth = 12;
            output.ReaderQuotas.MaxStringContentLength = 8192;
            output.ReaderQuotas.MaxArrayLength = 16384;
            output.ReaderQuotas.MaxBytesPerRead = 4096;
            output.ReaderQuotas.MaxNameTableCharCount = 16384;
            output.Security.Mode = BasicHttpSecurityMode.None;
            output.Security.Transport.ClientCredentialType = HttpClientCredentialType.None;
            output.Security.Transport.ProxyCredentialType = HttpProxyCredentialType.None;
            output.Security.Transport.Realm = "";
            output.Security.Message.ClientCredentialType = BasicHttpMessageCredentialType.UserName;
            output.Security.Message.AlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default;

            // Expect100Continue is a process-wide ServicePointManager setting, so this call
            // affects every later HTTP request and not just this binding. Requests are then sent
            // without waiting for a 100-Continue reply.
            ServicePointManager.Expect100Continue = false;
            return output;
        }

        public static BasicHttpBinding GetUpdateBinding()
        {
            BasicHttpBinding output = new BasicHttpBinding();
            // Uses the same name and settings as GetBinding; only this method and GetProxyBinding
            // also clear Expect100Continue.
            output.Name = "UpdateRequestSoap";
            output.CloseTimeout = new TimeSpan(0, 1, 0);
            output.OpenTimeout = new TimeSpan(0, 1, 0);
            output.ReceiveTimeout = new TimeSpan(0, 10, 0);
            output.AllowCookies = false;
            output.BypassProxyOnLocal = false;
            output.HostNameComparisonMode = HostNameComparisonMode.StrongWildcard;
            output.MaxBufferSize = 65536;
            output.MaxBufferPoolSize = 524288;
            output.MessageEncoding = WSMessageEncoding.Text;
            output.TextEncoding = System.Text.Encoding.UTF8;
            output.TransferMode = TransferMode.Buffered;
            output.ReaderQuotas.MaxDepth = 12;
            output.ReaderQuotas.MaxStringContentLength = 8192;
            output.ReaderQuotas.MaxArrayLength = 16384;
            output.ReaderQuotas.MaxBytesPerRead = 4096;
            output.ReaderQuotas.MaxNameTableCharCount = 16384;
            output.Security.Mode = BasicHttpSecurityMode.None;
            output.Security.Transport.ClientCredentialType = HttpClientCredentialType.None;
            output.Security.Transport.ProxyCredentialType = HttpProxyCredentialType.None;
            output.Security.Transport.Realm = "";
            output.Security.Message.ClientCredentialType = BasicHttpMessageCredentialType.UserName;
            output.Security.Message.AlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default;

            ServicePointManager.Expect100Continue = false;
            return output;
        }

        public static string GetDFUserName()
        {
            // The filter skips rows where the user name is null.
            var output = LinqLayer.Utility.DLookupD(
                "DemandForceUserName", "tblMyCompanyInfo2", "DemandForceUserName is not null");

            return output.ToString();
        }

        public static string GetDFPassword()
        {
            var output = LinqLayer.Utility.DLookupD(
                "DemandForcePassword", "tblMyCompanyInfo2", "DemandForcePassword is not null");

            return output.ToString();
        }

        public static string GetDFKey()
        {
            var output = LinqLayer.Utility.DLookupD(
                "DemandForceAPIKey", "tblMyCompanyInfo2", "DemandForceAPIKey is not null");

            // Upper-cased, so the key comes back the same whatever case it was stored in.
            return output.ToString().ToUpper();
        }

        public static bool GetDFSyncNow()
        {
            // Counts rows whose flag is 1, so the result is true when any row asks for an
            // immediate sync; null flags are not counted.
            var output = LinqLayer.Utility.DLookup(
                "count(DemandForceSyncNow)", "tblMyCompanyInfo2", "DemandForceSyncNow = 1");

            return int.Parse(output.ToString()) > 0;
        }

        public static bool GetDFSyncEnabled()
        {
            var output = LinqLayer.Utility.DLookup(
                "count(DemandForceSyncEnabled)", "tblMyCompanyInfo2", "DemandForceSyncEnabled = 1");

            return int.Parse(output.ToString()) > 0;
        }

        public static void DisableSyncNow()
        {
            // Clears the flag on every row where it is set, matching the any-row test in
            // GetDFSyncNow.
            LinqLayer.Utility.RunSQL("UPDATE tblMyCompanyInfo2 SET DemandForceSyncNow = 0 where DemandForceSyncNow = 1;");
        }

        public static string GetEntityTypeName(int entityTypeID)
        {
            // An unknown ID gives an empty string rather than null.
            object output = LinqLayer.ScalarConnection.DLookup("fldEntityType", "valtblEntityTypes", string.Format("fldEntityTypeID = {0}", entityTypeID));

            if (output == null)
                output = "";

            return output.ToString();
        }

        public static string GetSqlConnectionString()
        {
            // reg is null when the key does not exist, and the ?. with ?? turns that, or any
            // missing value, into the default.
            var reg = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr");
            string strUser = (string)(reg?.GetValue("SQLUser") ?? "sa"),
                strPass = (string)(reg?.GetValue("SQLPass") ?? "<SQL_PASSWORD>"),
                strServer = (string)(reg?.GetValue("SQLServer") ?? "LocalHost"),
                strInstance = (string)(reg?.GetValue("Instance") ?? "DormetroSystems"),
                strCatalog = (string)(reg?.GetValue("Database") ?? "PelriNorPro"); 

            // A stored empty string is not null, so it skips the default and leaves the bare
            // server name, which addresses the default instance. Example: LocalHost with instance
            // DormetroSystems gives LocalHost\DormetroSystems, while an empty Instance value gives
            // just LocalHost.
            if (!string.IsNullOrEmpty(strInstance))
                strServer = strServer + "\\" + strInstance;

            // Persist Security Info=True keeps the password readable in the connection's
            // ConnectionString after it opens.
            return string.Format("Server={0};Initial Catalog={1};Persist Security Info=True;User ID={2};Password={3};",
                strServer, strCatalog, strUser, strPass);
        }

        public static Dictionary<int, DateTime> GetLastVisits()
        {
            Dictionary<int, DateTime> output = new Dictionary<int, DateTime>();

            // For each contact, takes the latest past completed schedule date, the latest past
            // invoice with status 3 or above, and the latest past payment, each cast to float so a
            // missing one compares as 0 through IsNull. It compares schedule with invoice, then
            // the winner with payment. Example: schedule 45000, no invoice and payment 45010 gives
            // 45000 > 0, then 45000 < 45010, so the payment date is returned. Contacts with
            // neither a schedule nor an invoice are dropped even if they have payments.
            var dt = LinqLayer.ScalarConnection.DTable("SELECT c.fldContactID, CASE WHEN IsNULL(s.minDate, 0) > IsNULL(i.minDate, 0) THEN CASE WHEN s.minDate > IsNULL(p.minDate,0) THEN CONVERT(datetime, s.minDate) ELSE CONVERT(datetime, p.minDate) END ELSE CASE WHEN i.minDate > IsNULL(p.minDate,0) THEN CONVERT(datetime, i.minDate) ELSE CONVERT(datetime, p.minDate) END END as LastVisit FROM tblContacts c LEFT JOIN ( SELECT MAX(CAST(fldScheduleDate  as float)) as minDate, fldScheduleContactID FROM tblSchedule WHERE fldScheduleDate < getdate() and fldScheduleCompleted = 1 GROUP BY fldScheduleContactID ) s ON c.fldContactID = s.fldScheduleContactID LEFT JOIN ( SELECT MAX(CAST(fldInvoiceDate as float)) as minDate, fldInvoiceContactID FROM tblInvoice WHERE fldInvoiceDate < getdate() AND fldInvoiceStatusID >= 3 GROUP BY fldInvoiceContactID ) i ON c.fldContactID = i.fldInvoiceContactID LEFT JOIN ( SELECT MAX(CAST(fldPaymentDate as float)) as minDate, fldPaymentContactID FROM tblPayment WHERE fldPaymentDate < getdate() GROUP BY fldPaymentContactID ) p ON c.fldContactID = p.fldPaymentContactID WHERE IsNull(s.minDate, i.minDate) IS NOT NULL; ");
            
            foreach(DataRow r in dt.Rows)
            {
                // Add throws if a contact ID appears twice, so the query must return one row per
                // contact.
                output.Add(Convert.ToInt32(r["fldContactID"]), Convert.ToDateTime(r["LastVisit"]));
            }

            // The table is disposed only after its rows have been copied into the dictionary.
            dt.Dispose();

            return output;
        }

        public static Dictionary<int, DateTime> GetFirstVisits()
        {
            Dictionary<int, DateTime> output = new Dictionary<int, DateTime>();

            // Takes the earliest schedule date of any entry, past or future, completed or not. The
            // inner join leaves out contacts with no schedule entries.
            var dt = LinqLayer.ScalarConnection.DTable("SELECT c.fldContactID, CONVERT(datetime, s.minDate) as FirstVisit FROM tblContacts c INNER JOIN ( SELECT MIN(CAST(fldScheduleDate  as float)) as minDate, fldScheduleContactID FROM tblSchedule WHERE fldScheduleDate IS NOT NULL GROUP BY fldScheduleContactID ) s ON c.fldContactID = s.fldScheduleContactID");

            foreach (DataRow r in dt.Rows)
            {
                output.Add(Convert.ToInt32(r["fldContactID"]), Convert.ToDateTime(r["FirstVisit"]));
            }

            dt.Dispose();

            return output;
        }

        public static SyncSettings GetSettings()
        {
            // Parses the settings text from a row where it is not null; RunCheck calls SyncCheck
            // on the result on every tick.
            return SyncSettings.FromString(LinqLayer.Utility.DLookup("DemandForceSettings", "tblMyCompanyInfo2", "DemandForceSettings is not null").ToString());
        }
    }
}

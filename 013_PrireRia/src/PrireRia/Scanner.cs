/*
 * Collects customer, appointment and transaction data from the local SQL database, feeds it into a
 * DFBusinessLocation COM object and uploads the result through a remote service, logging each run
 * to the Windows event log and a DemandForceLog table. A Scanner is built only when the license
 * checks pass and credentials are stored. DoScan then runs ScanAsync on a thread-pool thread
 * through an async delegate, and ScannerCallback raises ScanComplete and records the ScanResults.
 * ScanAsync loads visit dictionaries that GetFirstVisit and GetLastVisit read while
 * ExtractContact, ExtractAppointments, ExtractTransactions and ExtractAppointmentTransaction build
 * each record and an XML mirror of it. Static flags and caches are shared by every instance.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.ServiceModel;
using System.Text;
using System.Xml.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Linq.Expressions;
using D3COMSvr;
using LinqLayer;
using PrireRia.AutoUpdate;
using PrireRia.Licensing;
using PrireRia.MessageProxy;
using LicenseInfo = PrireRia.SkuLicense.LicenseInfo;
namespace PrireRia
{
    /// <summary>
    /// This class encapsulates all methods used to scan the BELNONO database, extract all relevant data and push to DemandForce servers.
    /// </summary>
    public class Scanner
    {
        /// <summary>
        /// FullScan and Diagnostic are static and volatile because another thread sets them while
        /// ScanAsync reads them on a pool thread. FullScan widens the time-card window from 14 days
        /// to 2 years, and Diagnostic skips the upload entirely.
        /// </summary>
        public volatile static bool FullScan = false;
        public volatile static bool Diagnostic = false;
        /// <summary>
        /// Cache for IsLicensed, shared by all instances. Only a positive result is reused, so a
        /// negative one is re-queried on every call until ResetLicenseState clears both fields.
        /// </summary>
        static bool licenseChecked = false;
        static bool licenseValue = false;
        static string _companyname = "";
        static bool _log = true;
        public delegate void ScanCompleteHandler(Scanner sender);
        private delegate ScanResults ScanDelegate();
        public event ScanCompleteHandler ScanComplete;
        private ScanDelegate scanDele;
        /// <summary>
        /// Time cards whose TimeCardSource equals this value carry a schedule ID in
        /// TimeCardSourceID, which ExtractTransactions uses to link the transaction to an
        /// appointment.
        /// </summary>
        private const Int32 sourceID = 837;
        /// <summary>
        /// Keyed by ContactID and filled from Storage at the start of each ScanAsync run. The
        /// helpers that read them assume a scan has loaded them, since before that both are null.
        /// </summary>
        private static Dictionary<Int32, DateTime> FirstVisits;
        private static Dictionary<Int32, DateTime> LastVisits;
        /// <summary>
        /// Highest progress percentage already written by EvalProgress, so each 10% step is logged
        /// only once per instance.
        /// </summary>
        private double lastReport;
        static string CompanyName
        {
            // The company name is fetched from tblMyCompanyInfo on first use and then kept in the
            // static field, so later error reports skip the query.
            get
            {
                if (_companyname == "")
                {
                    _companyname = ScalarConnection.DLookup("fldCompanyName", "tblMyCompanyInfo", "fldCompanyID = 0").ToString();
                }
                return _companyname;
            }
        }

        public static Boolean Log
        {
            // HIGH in the override file forces logging on whatever Log was set to; at any other
            // level the stored flag decides.
            get
            {
                return LogLevel == DFEnums_DebugLevel.HIGH ? true : _log;
            }
            set
            {
                _log = value;
            }
        }

        public static DFEnums_DebugLevel LogLevel
        {
            get
            {
                // The level is re-read from the override file on every access, so editing
                // LogLevelOverride.txt takes effect without a restart. A missing file or unknown
                // text both yield LOW.
                DFEnums_DebugLevel retVal = DFEnums_DebugLevel.LOW;
                //The logic here is that since the default was low, case more verbose setting need to be dealt with:
                var f = new FileInfo(Path.Combine(GetLogFileDirectory(), "LogLevelOverride.txt"));
                // Reading this property also creates the log directory when absent, since
                // GetLogFileDirectory does that as a side effect.
                if (f.Exists)
                {
                    using (var r = f.OpenText())
                    {
                        // Trim and ToUpper make the match lenient: a file holding " high\r\n"
                        // selects HIGH.
                        switch (r.ReadToEnd().Trim().ToUpper())
                        {
                            case "NONE":
                                retVal = DFEnums_DebugLevel.NONE;
                                break;
                            case "LOW":
                                retVal = DFEnums_DebugLevel.LOW;
                                break;
                            case "MEDIUM":
                                retVal = DFEnums_DebugLevel.MEDIUM;
                                break;
                            case "HIGH":
                                retVal = DFEnums_DebugLevel.HIGH;
                                break;
                            default:
                                retVal = DFEnums_DebugLevel.LOW; break;
                        }
                    }
                }
                return retVal;
            }
        }


        /// <summary>
        /// Serves as default constructor
        /// </summary>
        /// <exception cref="Exception">If not licensed</exception>
        public Scanner()
        {
            // The delegate is bound here so DoScan can start ScanAsync with BeginInvoke and
            // ScannerCallback can finish it with EndInvoke on the same object.
            scanDele = new ScanDelegate(ScanAsync);
            var un = Storage.GetDFUserName();
            var pw = Storage.GetDFPassword();

            // The license is checked before the credentials, so an unlicensed system reports the
            // license error even when no credentials are stored.
            if (!IsLicensed())
            {
                throw new Exception("The current license is not authorized for use of the DemandForce service.");
            }

            // All three values, user name, password and key, must be non-empty; ScanAsync later
            // copies them into busLoc.
            if (String.IsNullOrEmpty(un) || String.IsNullOrEmpty(pw) || String.IsNullOrEmpty(Storage.GetDFKey()))
            {
                throw new Exception("Cannot connect with DemandForce Servers : Username and/or Password not set.");
            }
        }


        /// <summary>
        /// Determines if the current system is licensed for this AddIn
        /// </summary>
        /// <returns></returns>
        /// <exception cref="Exception">Usually indicates a networking issue.</exception>
        internal static Boolean IsLicensed()
        {
            // A cached true short-circuits the service calls; a cached false falls through and
            // both services are asked again.
            if (licenseChecked && licenseValue)
            {
                return licenseValue;
            }

            // first try the old way
            var retVal = IsLicensedOld();

            // if that failed, try the new way.
            if (!retVal)
                retVal = IsLicensedNew();

            return retVal;
        }
        /// <summary>
        /// Clears the cache so the next IsLicensed call contacts the services even after a positive
        /// result.
        /// </summary>
        internal static void ResetLicenseState()
        {
            licenseChecked = false;
            licenseValue = false;
        }
        /// <summary>
        /// Asks the SKU license service for the product code stored in tblMyCompanyInfo2 and
        /// accepts the license only inside its purchase/expiration window. Service failures are
        /// logged and give false, but the two database lookups sit outside the try, so their
        /// exceptions reach the caller.
        /// </summary>
        private static Boolean IsLicensedNew()
        {
            Boolean retVal = false;
            SkuLicense.LicenseSoapClient client = new SkuLicense.LicenseSoapClient(Storage.GetSkuBinding(), Storage.GetSkuEndpoint());
            string compName = ScalarConnection.DLookup("fldCompanyName", "tblMyCompanyInfo", "fldCompanyID = 0").ToString();
            // IsNull turns a missing product code into 0, and Convert.ToInt32 then parses the
            // looked-up value.
            int sku = Convert.ToInt32(ScalarConnection.DLookup("IsNull(prodCode,0)", "tblMyCompanyInfo2", "fldCompanyID = 0"));
            try
            {
                var licInfo = client.GetLicenseForSku(sku, compName, "ADDIN006");
                // Keys and Values are parallel lists, so IndexOf on Keys gives the position of the
                // matching value. Without both dates the license counts as invalid.
                if (licInfo.Keys.Contains("purchasedate") && licInfo.Keys.Contains("expirationdate"))
                {

                    // The dates arrive as OLE Automation doubles. For example 45000.0 is 16 Mar
                    // 2023, so a purchase at that value and an expiration a year later pass only
                    // while now falls between them.
                    retVal = DateTime.FromOADate(Convert.ToDouble(licInfo.Values[licInfo.Keys.IndexOf("purchasedate")])) <= DateTime.Now &&
                             DateTime.FromOADate(Convert.ToDouble(licInfo.Values[licInfo.Keys.IndexOf("expirationdate")])) > DateTime.Now;
                }
                else
                {
                    retVal = false;
                }
            }
            catch (Exception ex)
            {
                // A service failure leaves retVal false, and that false is still cached below.
                WriteToLog(ex);
            }
            licenseValue = retVal;
            licenseChecked = true;
            return retVal;
        }
        
        /// <summary>
        /// Sends the company name and product code as ASCII bytes to the registration service and
        /// uses its Addin6 flag as the answer. IsLicensed tries this first and falls back to
        /// IsLicensedNew only on false.
        /// </summary>
        private static Boolean IsLicensedOld()
        {
            Boolean retVal = false;
            advRegSvcSoapClient client = new advRegSvcSoapClient(Storage.GetBinding(), Storage.GetEndpoint());
            Encoding asciiEncoding = Encoding.ASCII;
            // ASCII encoding replaces characters outside 0–127 with '?', so a name with accented
            // letters is sent altered.
            byte[] name = asciiEncoding.GetBytes(ScalarConnection.DLookup("fldCompanyName", "tblMyCompanyInfo", "fldCompanyID = 0").ToString());
            byte[] serial = asciiEncoding.GetBytes(ScalarConnection.DLookup("IsNull(prodCode,0)", "tblMyCompanyInfo2", "fldCompanyID = 0").ToString());
            try
            {
                // Any exception, network or a null response, is logged and leaves the result
                // false.
                retVal = client.GetRegistrationInfo(name, serial).Addin6;
            }
            catch (Exception ex)
            {
                WriteToLog(ex);
            }
            licenseValue = retVal;
            licenseChecked = true;
            return retVal;
        }

        /// <summary>
        /// Ensures logging of an Exception string
        /// </summary>
        /// <param name="ex">Exception to be logged</param>
        public static void WriteToLog(Exception ex)
        {
            // The executing assembly's name and version go with each report so the receiver can
            // tell which build raised it.
            var assemblyName = Assembly.GetExecutingAssembly().GetName();
            var serviceName = assemblyName.Name;
            var ver = assemblyName.Version.ToString();
            try
            {
                // Posts the exception, with machine and Windows user names from environment
                // variables, to the message proxy service.
                using (MessageProxySoapClient client = new MessageProxySoapClient(Storage.GetProxyBinding(), Storage.GetProxyEndpoint()))
                {
                    client.PostErrorReport(CompanyName, Environment.GetEnvironmentVariable("COMPUTERNAME"), Environment.GetEnvironmentVariable("USERNAME"),
                        ex.GetType().ToString(), ex.Message, ex.StackTrace, serviceName, ver, DateTime.Now);
                }
            }
            catch(Exception exx)
            {
                // If the proxy cannot be reached the failure falls back to a warning in the event
                // log; the original exception's details are not written there.
                WriteToLog("Error communicating with proxy : " + exx.Message, EventLogEntryType.Warning);
            }
        }

        /// <summary>
        /// Ensures logging of a ScanResults object
        /// </summary>
        /// <param name="results">ScanResults object to be logged</param>
        public static void WriteToLog(ScanResults results)
        {
            // A result carrying an Error is stored as a failed row with the stack trace and
            // message; otherwise a success row with the synced counts is written. Either way the
            // same text also goes to the event log.
            if (results.Error != null)
            {
                using (var log = new DemandForceLogManager())
                {
                    var entry = log.AddNew();
                    entry.ActionDate = DateTime.Now;
                    entry.RawData = results.Error.StackTrace;
                    entry.ErrorMessage = results.Error.Message;
                    entry.Successful = results.Completed;
                    log.Save(entry);
                }
                Scanner.WriteToLog("Sync Failed : " + results.Error.ToString(), EventLogEntryType.Error);
            }
            else
            {
                // The transaction count appears only in this message text; the row itself stores
                // contact and appointment counts and the message as RawData.
                var message = "Sync Successfully pushed " + results.ContactCount.ToString() + " Contacts, " + results.AppointmentCount.ToString() + " Appointments, and " +
                    results.TransactionCount.ToString() + " Transactions to DemandForce Servers.";
                using (var log = new DemandForceLogManager())
                {
                    var entry = log.AddNew();
                    entry.ActionDate = DateTime.Now;
                    entry.AppointmentsSynced = results.AppointmentCount;
                    entry.ContactsSynced = results.ContactCount;
                    entry.RawData = message;
                    
                    entry.Successful = results.Completed;
                    
                    log.Save(entry);
                    
                }
                Scanner.WriteToLog(message, EventLogEntryType.Information);
            }
        }

        /// <summary>
        /// Ensures logging of a string message
        /// </summary>
        /// <param name="message">String message</param>
        /// <param name="type"></param>
        public static void WriteToLog(String message, EventLogEntryType type)
        {
            // Entries go to the Application log under a fixed source name.
            var sourceName = "PelriNor DemandForce Data Service";

            // Create the source, if it does not already exist.
            if (!EventLog.SourceExists(sourceName))
            {
                // Creating an event source needs administrative rights on Windows, so the first
                // call on a machine without the source can throw here; later calls only write.
                EventLog.CreateEventSource(sourceName, "Application");
            }

            EventLog.WriteEntry(sourceName, message, type);
        }

        /// <summary>
        /// Determines if the database needs to be updated
        /// </summary>
        /// <returns></returns>
        private static Boolean IsUpToDate()
        {
            // Brings DemandForceLog up to the expected columns by reading its schema and adding
            // each missing column as nullable. Returns true once all checks ran, and false on any
            // exception, which is swallowed.
            Boolean retVal = false;
            // TOP 1 is enough because only the result set's schema is read, never its rows.
            String sqlText = "SELECT TOP 1 * FROM DemandForceLog";
            try
            {
                using (SqlConnection c = new SqlConnection(Storage.GetSqlConnectionString()))
                {
                    c.Open();

                    SqlCommand comm = new SqlCommand();
                    comm.Connection = c;
                    comm.CommandText = sqlText;

                    var reader = comm.ExecuteReader();
                    // GetSchemaTable returns one row per result column with its name under
                    // ColumnName. The table stays usable after the reader is closed.
                    DataTable table = reader.GetSchemaTable();
                    reader.Close();
                    reader.Dispose();

                    // Each expected column starts false and is flipped when found. Names outside
                    // this set are ignored, so extra columns in the table do no harm.
                    Dictionary<String, Boolean> hasColumn = new Dictionary<string, bool>();
                    hasColumn.Add("ActionDate", false);
                    hasColumn.Add("Successful", false);
                    hasColumn.Add("ContactsSynced", false);
                    hasColumn.Add("AppointmentsSynced", false);
                    hasColumn.Add("TransactionsSynced", false);
                    hasColumn.Add("TaxesSynced", false);
                    hasColumn.Add("ErrorMessage", false);
                    hasColumn.Add("RawData", false);
                    hasColumn.Add("IssueAddressed", false);

                    // The ContainsKey lookup is case-sensitive, so a column that differs only in
                    // case is treated as missing and the ALTER below would fail, which lands in
                    // the catch.
                    foreach (DataRow row in table.Rows)
                    {
                        if (hasColumn.ContainsKey((String)row["ColumnName"]))
                        {
                            hasColumn[(String)row["ColumnName"]] = true;
                        }
                    }

                    table.Dispose();

                    // Each missing column is added in its own statement, so a failure partway
                    // leaves earlier columns in place and a later run adds the rest.
                    if (!hasColumn["ActionDate"])
                    {
                        ScalarConnection.RunSQL("ALTER TABLE DemandForceLog ADD ActionDate [datetime] NULL;");
                        Scanner.WriteToLog("Added field 'ActionDate [datetime] NULL' to database", EventLogEntryType.Information);
                    }
                    if (!hasColumn["Successful"])
                    {
                        ScalarConnection.RunSQL("ALTER TABLE DemandForceLog ADD Successful [bit] NULL;");
                        Scanner.WriteToLog("Added field 'Successful [bit] NULL' to database", EventLogEntryType.Information);
                    }
                    if (!hasColumn["ContactsSynced"])
                    {
                        ScalarConnection.RunSQL("ALTER TABLE DemandForceLog ADD ContactsSynced [int] NULL;");
                        Scanner.WriteToLog("Added field 'ContactsSynced [int] NULL' to database", EventLogEntryType.Information);
                    }
                    if (!hasColumn["AppointmentsSynced"])
                    {
                        ScalarConnection.RunSQL("ALTER TABLE DemandForceLog ADD AppointmentsSynced [int] NULL;");
                        Scanner.WriteToLog("Added field 'AppointmentsSynced [int] NULL' to database", EventLogEntryType.Information);
                    }
                    if (!hasColumn["TransactionsSynced"])
                    {
                        ScalarConnection.RunSQL("ALTER TABLE DemandForceLog ADD TransactionsSynced [int] NULL;");
                        Scanner.WriteToLog("Added field 'TransactionsSynced [int] NULL' to database", EventLogEntryType.Information);
                    }
                    if (!hasColumn["TaxesSynced"])
                    {
                        ScalarConnection.RunSQL("ALTER TABLE DemandForceLog ADD TaxesSynced [int] NULL;");
                        Scanner.WriteToLog("Added field 'TaxesSynced [int] NULL' to database", EventLogEntryType.Information);
                    }
                    if (!hasColumn["ErrorMessage"])
                    {
                        ScalarConnection.RunSQL("ALTER TABLE DemandForceLog ADD ErrorMessage [nvarchar](max) NULL;");
                        Scanner.WriteToLog("Added field 'ErrorMessage [nvarchar](max) NULL' to database", EventLogEntryType.Information);
                    }
                    if (!hasColumn["RawData"])
                    {
                        ScalarConnection.RunSQL("ALTER TABLE DemandForceLog ADD RawData [nvarchar](max) NULL;");
                        Scanner.WriteToLog("Added field 'RawData [nvarchar](max) NULL' to database", EventLogEntryType.Information);
                    }
                    if (!hasColumn["IssueAddressed"])
                    {
                        ScalarConnection.RunSQL("ALTER TABLE DemandForceLog ADD IssueAddressed [bit] NULL;");
                        Scanner.WriteToLog("Added field 'IssueAddressed [bit] NULL' to database", EventLogEntryType.Information);
                    }

                    // Reached only after every check and ALTER succeeded.
                    retVal = true;
                }
            }
            catch (Exception)
            {
            }

            return retVal;
        }
        /// <summary>
        /// Gets latest update if one exists
        /// </summary>
        /// <returns></returns>
        internal static UpdateInfo GetUpdate()
        {
            UpdateInfo retVal = null;
            // The client is disposed when the using block ends; exceptions from the call propagate
            // to the caller.
            using (UpdateRequestSoapClient client = new UpdateRequestSoapClient(Storage.GetUpdateBinding(), Storage.GetUpdateEndpoint()))
            {
                retVal = client.GetLatest("demandforce");
            }

            return retVal;
        }

        /// <summary>
        /// Gets the specified employees name description
        /// </summary>
        /// <param name="empID">Employee's ID</param>
        /// <returns></returns>
        private static String GetEmployeeName(Int32 empID)
        {
            String retVal = "";
            // The ID is formatted straight into the filter text, so it must be an integer, which
            // the Int32 parameter ensures. A null lookup gives an empty name.
            var res = ScalarConnection.DLookup("FullName", "tblEmployees", String.Format("fldEmployeeID = {0}", empID));
            if (res != null)
            {
                retVal = res.ToString();
            }
            return retVal;
        }

        /// <summary>
        /// Gets the current location in which application logs should be written
        /// </summary>
        /// <returns></returns>
        internal static String GetLogFileDirectory()
        {
            String ret = "";
            // Logs live under the machine-wide application data folder, shared by all users.
            ret = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PelriNor Professional");

            if (!Directory.Exists(ret))
            {
                Directory.CreateDirectory(ret);
            }

            return ret;
        }
        private static String GetLogFileLocation()
        {
            return Path.Combine(GetLogFileDirectory(), "dfLog.txt");
        }

        /// <summary>
        /// Gets a string indicating the category of an invoices line item
        /// </summary>
        /// <returns>String indicating the category of an invoices line item</returns>
        private static String GetCategory(InvoiceManager.InvoiceType invType, InvLineItem li)
        {
            // Date invoices use the line item's service date. The others describe the line
            // item's group, and unknown types fall back to a fixed text.
            String retVal = "";
            switch (invType)
            {
                case InvoiceManager.InvoiceType.Date_Invoice:
                    retVal = String.Format("Services provided on {0}", li.ServiceDate.ToShortDateString());
                    break;
                case InvoiceManager.InvoiceType.Department_Invoice:
                    retVal = DataStoreRepository.GetWorkCodeDeptDescription(li.GroupID);
                    break;
                case InvoiceManager.InvoiceType.Group_Invoice:
                    retVal = DataStoreRepository.GetWorkCodeGroupDescription(li.GroupID);
                    break;
                case InvoiceManager.InvoiceType.Project_Invoice:
                    retVal = String.Format("Services provided on the project '{0}'", DataStoreRepository.GetProjectDescription(li.GroupID));
                    break;
                case InvoiceManager.InvoiceType.Staff_Invoice:
                    retVal = String.Format("Services provided by {0}", DataStoreRepository.GetEmployeeName(li.GroupID));
                    break;
                case InvoiceManager.InvoiceType.WorkCode_Invoice:
                    retVal = DataStoreRepository.GetWorkCodeDescription(li.GroupID);
                    break;
                default:
                    // The doubled backslash in the literal produces a single backslash in the
                    // text.
                    retVal = "General Service\\Product";
                    break;
            }
            return retVal;
        }
        private static String GetInvoiceStatus(InvoiceManager.InvoiceStatus status)
        {
            String retVal = "";
            switch (status)
            {
                case InvoiceManager.InvoiceStatus.Final:
                    retVal = "Final";
                    break;
                case InvoiceManager.InvoiceStatus.In_Process:
                    retVal = "In Process";
                    break;
                case InvoiceManager.InvoiceStatus.Review:
                    retVal = "In Review";
                    break;
                case InvoiceManager.InvoiceStatus.Paid_In_Full:
                    retVal = "Paid In Full";
                    break;
                case InvoiceManager.InvoiceStatus.Partial_Paid:
                    retVal = "Partially Paid";
                    break;
                // Written_Off and any value not listed both map to "Written Off".
                case InvoiceManager.InvoiceStatus.Written_Off:
                default:
                    retVal = "Written Off";
                    break;
            }
            return retVal;
        }
        /// <summary>
        /// Reads from FirstVisits, which ScanAsync loads; a contact with no entry yields null.
        /// GetLastVisit below does the same against LastVisits.
        /// </summary>
        private static DateTime? GetFirstVisit(Int32 ContactID)
        {
            object res = null;
            if (FirstVisits.ContainsKey(ContactID))
            {
                res = FirstVisits[ContactID];
            }
            if (res != null && res is DateTime)
            {
                return (DateTime)res;
            }
            return null;
        }
        private static DateTime? GetLastVisit(Int32 ContactID)
        {
            object res = null;
            if (LastVisits.ContainsKey(ContactID))
            {
                res = LastVisits[ContactID];
            }
            if (res != null && res is DateTime)
            {
                return (DateTime)res;
            }
            return null;
        }
        /// <summary>
        /// With a comma the name is read as "Last, First": "Smith, John" gives first name "John"
        /// and last name "Smith". Without a comma the split yields one piece, so both GetFirstName
        /// and GetLastName return the whole trimmed string.
        /// </summary>
        private static String GetFirstName(String s)
        {
            if (s.Contains(','))
            {
                // The last comma-separated piece is taken, so "Smith, Jr., John" gives "John".
                return ParseStringReverse(s, ',', 1).Trim();
            }
            return ParseString(s, ',', 1).Trim();
        }
        private static String GetLastName(String s)
        {
            if (s.Contains(','))
            {
                // The first comma-separated piece is taken, so "Smith, Jr., John" gives "Smith".
                return ParseString(s, ',', 1).Trim();
            }
            return ParseStringReverse(s, ',', 1).Trim();
        }
        /// <summary>
        /// viNumber is 1-based; 0 or a number past the piece count throws IndexOutOfRangeException.
        /// </summary>
        private static String ParseString(String vsString, char vsDelimiter, Int32 viNumber)
        {
            return vsString.Split(vsDelimiter)[viNumber - 1];
        }
        /// <summary>
        /// Counts pieces from the end, so viNumber 1 is the last piece; the same 1-based range rule
        /// applies.
        /// </summary>
        private static String ParseStringReverse(String vsString, char vsDelimiter, Int32 viNumber)
        {
            return Enumerable.Reverse(vsString.Split(vsDelimiter)).ToArray<String>()[viNumber - 1];
        }
        /// <summary>
        /// Keeps only the digits of a phone number and at most the last 10 of them. "+1 (555)
        /// 123-4567" gives "15551234567", which is cut to "5551234567". The input must not be null
        /// because its Length is read.
        /// </summary>
        private static String StripNumber(string s)
        {
            string retVal = "";
            for (int i = 0; i < s.Length; i++)
            {
                char c = s[i];
                int n;
                // Parsing each character alone accepts exactly the characters Int32 can parse as
                // one digit; signs, spaces and punctuation fail and are dropped.
                if (Int32.TryParse(c.ToString(), out n))
                {
                    retVal += c.ToString();
                }
            }
            // The leading digits are the ones removed, which for an 11-digit number drops a
            // country code.
            if (retVal.Length > 10)
            {
                retVal = retVal.Substring(retVal.Length - 10);
            }
            return retVal;
        }
        /// <summary>
        /// Thin wrappers that build an element or attribute from a plain local name with no
        /// namespace.
        /// </summary>
        private static XElement newXElement(string xname, object value)
        {
            return new XElement(XName.Get(xname), value);
        }
        private static XAttribute newXAttribute(string xname, object value)
        {
            return new XAttribute(XName.Get(xname), value);
        }

        /// <summary>
        /// Fills the DFCustomer passed in and returns a Customer element for the extract log. Each
        /// value is assigned from LogDF, which is also given either the Customer element or its
        /// Demographics child by reference. Visits, type and entity are passed the Customer
        /// element; all other fields go with Demographics, which is appended last.
        /// </summary>
        private static XElement ExtractContact(EntityTypeManager entities, Contact cont, DFCustomer dC)
        {
            
            XElement retVal = new XElement(XName.Get("Customer"));
            XElement extraDemo = new XElement(XName.Get("Demographics"));
            // Create is called before any field is set, keyed by the contact's ID as text.
            dC.Create(cont.ContactID.ToString());
            retVal.Add(newXAttribute("id", cont.ContactID));
            dC.Address1 = cont.AddressLine1.LogDF("address1", ref extraDemo);
            dC.Address2 = cont.AddressLine2.LogDF("address2", ref extraDemo);
            dC.CellPhone = StripNumber(cont.MobilePhone).LogDF("cellPhone", ref extraDemo);
            dC.City = cont.City.LogDF("city", ref extraDemo);
            dC.Email = cont.EmailAddress.LogDF("email", ref extraDemo);

            // A DOB of exactly 1 Jan 1970 is handled the same as a missing one, so no birthday
            // fields are set.
            if (cont.DOB != null)
            {
                if (cont.DOB != new DateTime(1970, 1, 1))
                {
                    dC.Birthday = ((DateTime)cont.DOB).LogDF("birthday", ref extraDemo);
                    dC.BirthdayDay = (sbyte)((DateTime)cont.DOB).Day.LogDF("birthdayDay", ref extraDemo);
                    dC.BirthdayMonth = (sbyte)((DateTime)cont.DOB).Month.LogDF("birthdayMonth", ref extraDemo);
                }
            }
            
            // These read the dictionaries ScanAsync loaded, so this method is only valid during a
            // scan.
            DateTime? firstvis = GetFirstVisit(cont.ContactID);
            DateTime? lastvis = GetLastVisit(cont.ContactID);
            if (firstvis.HasValue)
            {
                dC.FirstVisit = firstvis.Value.LogDF("firstVisit", ref retVal);
            }
            if (lastvis.HasValue)
            {
                dC.LastVisit = lastvis.Value.LogDF("lastVisit", ref retVal);
            }

            // Type is sent only for a positive EntityTypeID, with the name resolved through
            // Storage.
            if (cont.EntityTypeID.HasValue)
            {
                if (cont.EntityTypeID.Value > 0)
                {
                    dC.Type_ = Storage.GetEntityTypeName(cont.EntityTypeID.Value).LogDF("type", ref retVal);
                }
            }

            dC.HomePhone = StripNumber(cont.MainPhone).LogDF("homePhone", ref extraDemo);
            dC.Pager = StripNumber(cont.Pager).LogDF("pager", ref extraDemo);
            dC.State = cont.StateName.LogDF("state", ref extraDemo);
            dC.Zip = cont.ZipCode.LogDF("zip", ref extraDemo);
            // Any exception while reading or setting the web address is ignored, so that field is
            // simply left out.
            try
            {
                dC.Website = cont.WebAddress.LogDF("website", ref extraDemo);
            }
            catch (Exception) { }
            if (!String.IsNullOrEmpty(cont.Salutation))
            {
                dC.Salutation = cont.Salutation.LogDF("salutation", ref extraDemo);
            }
            // When the work phone equals the main phone, the home phone is sent as the work phone
            // instead, so the same number is not repeated.
            if (cont.WorkPhone != cont.MainPhone)
            {
                dC.WorkPhone = StripNumber(cont.WorkPhone).LogDF("workPhone", ref extraDemo);
            }
            else
            {
                dC.WorkPhone = StripNumber(cont.HomePhone).LogDF("workPhone", ref extraDemo);
            }

            // Decides whether the contact is a person. With an entity type, its isIndividual flag
            // or an "Individual" description decides. Without one, both names must be present and
            // match what GetFirstName and GetLastName parse from CompanyName.
            Boolean isPer = false;
            if (cont.EntityTypeID.HasValue)
            {
                EntityType et = entities.FirstOrDefault(f => f.EntityTypeID == cont.EntityTypeID);
                if (et != null)
                {
                    isPer = et.isIndividual || et.Description == "Individual";
                }
            }
            else if (!String.IsNullOrEmpty(cont.FirstName) && !String.IsNullOrEmpty(cont.LastName))
            {
                // For example CompanyName "Smith, John" with FirstName "John" and LastName "Smith"
                // counts as a person.
                if (GetFirstName(cont.CompanyName) == cont.FirstName && GetLastName(cont.CompanyName) == cont.LastName)
                {
                    isPer = true;
                }
            }

            // For a person, an empty first or last name falls back to the part parsed from
            // CompanyName, overwriting the empty value set just before.
            if (isPer)
            {
                dC.FirstName = cont.FirstName.LogDF("firstName", ref extraDemo);
                dC.LastName = cont.LastName.LogDF("lastName", ref extraDemo);
                if (String.IsNullOrEmpty(cont.FirstName))
                {
                    dC.FirstName = GetFirstName(cont.CompanyName).LogDF("firstName", ref extraDemo);
                }
                if (String.IsNullOrEmpty(cont.LastName))
                {
                    dC.LastName = GetLastName(cont.CompanyName).LogDF("lastName", ref extraDemo);
                }
            }
            else
            {
                // A non-person is sent with CompanyName both as the entity and as the last name.
                dC.Entity = cont.CompanyName.LogDF("entity", ref retVal);
                dC.LastName = cont.CompanyName.LogDF("lastName", ref extraDemo);
            }
            // Demographics is appended after all fields are collected, so it is the last child of
            // Customer.
            retVal.Add(extraDemo);
            return retVal;
        }

        /// <summary>
        /// Builds the same Customer/Demographics element as ExtractContact using the same selection
        /// rules, but writes attributes directly and fills no DFCustomer. Some attribute names
        /// differ in casing, such as HomePhone here against homePhone there.
        /// </summary>
        private static XElement LogContact(EntityTypeManager entities, Contact cont)
        {
            XElement retVal = new XElement(XName.Get("Customer"));
            XElement extraDemo = new XElement(XName.Get("Demographics"));
            retVal.Add(newXAttribute("id", cont.ContactID));
            extraDemo.Add(newXAttribute("address1", cont.AddressLine1));
            extraDemo.Add(newXAttribute("address2", cont.AddressLine2));
            extraDemo.Add(newXAttribute("cellPhone", StripNumber(cont.MobilePhone)));
            extraDemo.Add(newXAttribute("city", cont.City));
            extraDemo.Add(newXAttribute("email", cont.EmailAddress));
            
            if (cont.DOB != null)
            {
                if (cont.DOB != new DateTime(1970, 1, 1))
                {
                    extraDemo.Add(newXAttribute("birthday", cont.DOB));
                    extraDemo.Add(newXAttribute("birthdayDay", (sbyte)((DateTime)cont.DOB).Day));
                    extraDemo.Add(newXAttribute("birthdayMonth", (sbyte)((DateTime)cont.DOB).Month));
                }
            }

            DateTime? firstvis = GetFirstVisit(cont.ContactID);
            DateTime? lastvis = GetLastVisit(cont.ContactID);
            if (firstvis.HasValue)
            {
                retVal.Add(newXAttribute("firstVisit", firstvis));
            }
            if (lastvis.HasValue)
            {
                retVal.Add(newXAttribute("lastVisit", lastvis));
            }

            if (cont.EntityTypeID.HasValue)
            {
                if (cont.EntityTypeID.Value > 0)
                {
                    retVal.Add(newXAttribute("type", Storage.GetEntityTypeName(cont.EntityTypeID.Value)));
                }
            }

            // XAttribute rejects a null value with ArgumentNullException, so null text fields
            // throw from these calls.
            extraDemo.Add(newXAttribute("HomePhone", StripNumber(cont.MainPhone)));
            extraDemo.Add(newXAttribute("Pager", StripNumber(cont.Pager)));
            extraDemo.Add(newXAttribute("State", cont.StateName));
            try
            {
                extraDemo.Add(newXAttribute("Website", cont.WebAddress));
            }
            catch (Exception) { }
            if (!String.IsNullOrEmpty(cont.Salutation))
            {
                extraDemo.Add(newXAttribute("Salutation", cont.Salutation));
            }
            if (cont.WorkPhone != cont.MainPhone)
            {
                extraDemo.Add(newXAttribute("WorkPhone", StripNumber(cont.WorkPhone)));
            }
            else
            {
                extraDemo.Add(newXAttribute("WorkPhone", StripNumber(cont.HomePhone)));
            }
            extraDemo.Add(newXAttribute("Zip", cont.ZipCode));

            Boolean isPer = false;
            if (cont.EntityTypeID.HasValue)
            {
                EntityType et = entities.FirstOrDefault(f => f.EntityTypeID == cont.EntityTypeID);
                if (et != null)
                {
                    isPer = et.isIndividual || et.Description == "Individual";
                }
            }
            else if (!String.IsNullOrEmpty(cont.FirstName) && !String.IsNullOrEmpty(cont.LastName))
            {
                if (GetFirstName(cont.CompanyName) == cont.FirstName && GetLastName(cont.CompanyName) == cont.LastName)
                {
                    isPer = true;
                }
            }

            // Same person fallback as ExtractContact: an empty name is replaced by the part parsed
            // from CompanyName.
            if (isPer)
            {
                if (String.IsNullOrEmpty(cont.FirstName))
                {
                    extraDemo.Add(newXAttribute("FirstName", GetFirstName(cont.CompanyName)));
                }
                else
                {
                    extraDemo.Add(newXAttribute("FirstName", cont.FirstName));
                }
                if (String.IsNullOrEmpty(cont.LastName))
                {
                    extraDemo.Add(newXAttribute("LastName", GetLastName(cont.CompanyName)));
                }
                else
                {
                    extraDemo.Add(newXAttribute("LastName", cont.LastName));
                }
            }
            else
            {
                retVal.Add(newXAttribute("entity", cont.CompanyName));
                extraDemo.Add(newXAttribute("LastName", cont.CompanyName));
            }
            retVal.Add(extraDemo);
            return retVal;
        }

        /// <summary>
        /// Extracts all available appointments from specified contact
        /// </summary>
        /// <param name="busLoc">DemandForce Business object to which appointments are added</param>
        /// <param name="appts">Appointments of the contact</param>
        /// <param name="contID">Contact ID</param>
        /// <param name="xCust">Customer element that receives the appointment elements</param>
        /// <returns>The last error message</returns>
        private static String ExtractAppointments(ScanResults ret, SyncSettings settings, DFBusinessLocation busLoc, String err, IEnumerable<Schedule> appts, String contID, ref XElement xCust)
        {
            // err comes in from the caller and is handed back, so the message left by the last
            // service call survives to the next step.
            foreach (var appt in appts)
            {
                // Appointments with no type count as type 0 and are sent only if 0 is among the
                // allowed schedule types.
                if (settings.ScheduleTypes.Contains(appt.ScheduleTypeID.GetValueOrDefault(0)))
                {
                    try
                    {
                        // Only appointments from now onward are sent as appointments; a completed
                        // one can additionally yield a transaction below, so one schedule row may
                        // produce both.
                        if (appt.ScheduleDate >= DateTime.Now)
                        {
                            XElement xAppt = new XElement(XName.Get("Appointment"));
                            xAppt.Add(newXAttribute("id", appt.ScheduleID));
                            DFAppointment a = new DFAppointment();
                            a.Create(appt.ScheduleID.ToString());
                            a.Code = appt.ScheduleTypeDesc.LogDF("code", ref xAppt);
                            a.Confirmed = appt.Confirmed.LogDF("confirmed", ref xAppt);
                            a.Provider = appt.EmployeeID.ToString().LogDF("provider", ref xAppt);
                            a.ProviderName = GetEmployeeName(appt.EmployeeID).LogDF("providerName", ref xAppt);
                            if (appt.Confirmed)
                            {
                                a.ComfirmDate = appt.ConfirmedDateTime.LogDF("confirmDate", ref xAppt);
                            }
                            a.Date = appt.ScheduleBegin.LogDF("date", ref xAppt);
                            if (!String.IsNullOrEmpty(appt.DisplayAs))
                            {
                                a.Description = appt.DisplayAs.LogDF("description", ref xAppt);
                            }
                            else
                            {
                                a.Description = appt.ScheduleTypeDesc.LogDF("description", ref xAppt);
                            }
                            // LogDF receives the double minutes and the cast truncates its result
                            // afterwards: 9:00 to 9:45:30 gives 45.5 minutes and a duration of 45.
                            a.Duration = (Int32)appt.ScheduleEnd.Subtract(appt.ScheduleBegin).TotalMinutes.LogDF("duration", ref xAppt);
                            if (!String.IsNullOrEmpty(appt.LocationDescription))
                            {
                                a.Facility = appt.LocationDescription.LogDF("facility", ref xAppt);
                            }

                            // The count rises only when the service call reports success.
                            if (busLoc.AddCustomerAppointment(contID, a, ref err))
                            {
                                ret.AppointmentCount++;
                            }
                            // The element joins the Customer element only while err is empty after
                            // the call, so the XML shows only records sent without a message.
                            if (String.IsNullOrEmpty(err))
                            {
                                xCust.Add(xAppt);
                            }

                        }
                        // Completed appointments are turned into transactions regardless of their
                        // date.
                        if (appt.Completed)
                        {
                            ExtractAppointmentTransaction(ret, settings, busLoc, err, appt, ref xCust);
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure on one appointment is logged and the loop moves on to the
                        // next.
                        WriteToLog(ex);
                    }
                }
            }
            return err;
        }

        /// <summary>
        /// Extracts all available transactions from specified contact
        /// </summary>
        /// <param name="busLoc">DemandForce Business object to which transactions are added</param>
        /// <param name="contID">Contact ID</param>
        /// <param name="tcm">Time cards to extract transactions from</param>
        /// <param name="xCust">Customer element that receives the transaction elements</param>
        /// <returns>The last error message</returns>
        private static String ExtractTransactions(ScanResults ret, SyncSettings settings, DFBusinessLocation busLoc, String err, Int32 contID, TimeCardManager tcm, ref XElement xCust)
        {
            // Scans the whole time-card set for each contact, keeping only cards for this
            // ContactID.
            foreach (var tc in tcm.Where(t => t.ContactID == contID))
            {
                Boolean bad = false;
                // A card is sent only when its invoice exists with status Final, Partial_Paid or
                // Paid_In_Full; any other status, or no invoice, marks it bad and skips it.
                using (var invMan = new InvoiceManager(contID, tc.InvoiceID, InvoiceManager.ID_Type.InvoiceID, false))
                {
                    Invoice i = invMan.FirstOrDefault(f => f.InvoiceID == tc.InvoiceID);
                    if (i != null)
                    {
                        switch (i.InvoiceStatus)
                        {
                            case InvoiceManager.InvoiceStatus.Final:
                            case InvoiceManager.InvoiceStatus.Partial_Paid:
                            case InvoiceManager.InvoiceStatus.Paid_In_Full:
                                break;
                            default:
                                bad = true;
                                break;
                        }
                    }
                    else
                    {
                        bad = true;
                    }
                }
                if (!bad)
                {
                    try
                    {
                        Int32 appointmentID = 0;
                        // A card from this source is linked to its schedule entry only when that
                        // entry's type is positive and allowed in settings; otherwise
                        // appointmentID stays 0.
                        if (tc.TimeCardSource == sourceID)
                        {
                            object apptType = ScalarConnection.DLookup("IsNull(fldScheduleTypeID,0)", "tblSchedule", String.Format("fldScheduleID = {0}", tc.TimeCardSourceID));
                            if (apptType != null)
                            {
                                // The unboxing cast requires the lookup to return an Int32; any
                                // other type throws InvalidCastException, which the surrounding
                                // catch logs.
                                Int32 at = (Int32)apptType;
                                if (at > 0)
                                {
                                    if (settings.ScheduleTypes.Contains(at))
                                    {
                                        appointmentID = tc.TimeCardSourceID;
                                    }
                                }
                            }
                        }


                        XElement xTrans = new XElement(XName.Get("Transaction"));
                        xTrans.Add(newXAttribute("id", tc.TimeCardID));
                        DFTransaction t = new DFTransaction();
                        t.Create(tc.TimeCardID.ToString());
                        // The category prefers the work code group with the work code as
                        // subcategory; otherwise the project is used, with a subcategory only when
                        // a status is set.
                        if (!String.IsNullOrEmpty(tc.WorkCodeGroupDescription))
                        {
                            t.Category = tc.WorkCodeGroupDescription.LogDF("category", ref xTrans);
                            t.SubCategory = tc.WorkCodeDescription.LogDF("subCategory", ref xTrans);
                        }
                        else if (tc.ProjectID.HasValue)
                        {
                            t.Category = tc.ProjectDescription.LogDF("category", ref xTrans);
                            if (tc.StatusID.HasValue)
                            {
                                t.SubCategory = tc.WorkCodeDescription.LogDF("subCategory", ref xTrans);
                            }
                        }
                        // Charge is the card's billable amount, while type is fixed at 1 for every
                        // transaction.
                        t.Charge = Convert.ToDecimal(tc.BillableAmount).LogDF("charge", ref xTrans);
                        t.Type_ = 1.LogDF("type", ref xTrans); //defaulting to payments
                        t.Provider = tc.EmployeeID.ToString().LogDF("provider", ref xTrans);
                        t.ProviderName = DataStoreRepository.GetEmployeeName(tc.EmployeeID).LogDF("providerName", ref xTrans);
                        // The date is the invoice date; a null date throws here and the card is
                        // logged and skipped.
                        t.Date = tc.TimeCardTable.tblInvoice.fldInvoiceDate.Value.LogDF("date", ref xTrans);
                        // The description falls back from the long work code text, to the short
                        // one, to a fixed text; a missing work code is looked up as 0.
                        String desc = DataStoreRepository.GetWorkCodeLongDescription(tc.WorkCodeID.GetValueOrDefault(0));
                        if (String.IsNullOrEmpty(desc))
                        {
                            desc = DataStoreRepository.GetWorkCodeDescription(tc.WorkCodeID.GetValueOrDefault(0));
                        }
                        if (String.IsNullOrEmpty(desc))
                        {
                            desc = "No Description Available";
                        }
                        t.Description = desc.LogDF("description", ref xTrans);
                        // Cards without an appointment link get the code "Invoice"; linked ones
                        // use the numeric work code, or the work code description if that is
                        // empty.
                        if (appointmentID == 0)
                        {
                            t.Code = "Invoice".LogDF("code", ref xTrans);
                        }
                        else
                        {
                            if (!String.IsNullOrEmpty(tc.WorkCodeNumericString))
                            {
                                t.Code = tc.WorkCodeNumericString.LogDF("code", ref xTrans);
                            }
                            else
                            {
                                t.Code = tc.WorkCodeDescription.LogDF("code", ref xTrans);
                            }
                        }
                        if (appointmentID > 0)
                        {
                            t.AppointmentId = appointmentID.ToString().LogDF("appointmentId", ref xTrans);
                        }

                        // Same counting and XML rule as appointments: count on success, append
                        // only while err is empty.
                        if (busLoc.AddCustomerTransaction(contID.ToString(), t, ref err))
                        {
                            ret.TransactionCount++;
                        }
                        if (String.IsNullOrEmpty(err))
                        {
                            xCust.Add(xTrans);
                        }
                    }
                    catch (Exception e)
                    {
                        WriteToLog(e);
                    }
                }
            }
            return err;
        }

        /// <summary>
        /// Builds a zero-charge transaction for a completed appointment, tied to it through
        /// AppointmentId. Here err is a plain value parameter, so any message
        /// AddCustomerTransaction writes stays inside this method and does not reach
        /// ExtractAppointments.
        /// </summary>
        private static void ExtractAppointmentTransaction(ScanResults ret, SyncSettings settings, DFBusinessLocation busLoc, String err, Schedule appt, ref XElement xCust)
        {
            if (!appt.Completed)
            {
                return; //only process appointments that have been completed
            }
            XElement xTrans = new XElement(XName.Get("Transaction"));
            // The "tc" suffix keeps these IDs apart from time-card IDs: schedule 512 becomes
            // "512tc".
            xTrans.Add(newXAttribute("id", appt.ScheduleID.ToString() + "tc"));
            DFTransaction t = new DFTransaction();
            t.Create(appt.ScheduleID.ToString() + "tc");
            // With a work code, the category is its group's description when a group relationship
            // exists, and the subcategory is the work code. Otherwise the project and its status
            // code are used, or just the schedule type when there is no project.
            if (appt.WorkCodeID.GetValueOrDefault(0) > 0)
            {
                object wcgID = ScalarConnection.DLookup("fldWorkCodeGroupID", "tblWorkCodeGroupRelationships", String.Format("fldWorkCodeID = {0}", appt.WorkCodeID));
                if (wcgID != null)
                {
                    t.Category = DataStoreRepository.GetWorkCodeGroupDescription((Int32)wcgID).LogDF("category", ref xTrans);
                }
                t.SubCategory = appt.WorkCodeDesc.LogDF("subCategory", ref xTrans);
            }
            else
            {
                // The project path assigns the category directly, without LogDF, so it is not
                // recorded in xTrans.
                if (appt.ProjectID.GetValueOrDefault(0) > 0)
                {
                    t.Category = appt.ProjectDesc;
                    if (appt.StatusCodeID.GetValueOrDefault(0) > 0)
                    {
                        t.SubCategory = appt.StatusCodeDesc.LogDF("subCategory", ref xTrans);
                    }
                }
                else
                {
                    t.SubCategory = appt.ScheduleTypeDesc.LogDF("subCategory", ref xTrans);
                }

            }
            // Completed appointments carry no charge of their own; billing comes through time
            // cards in ExtractTransactions.
            t.Charge = Convert.ToDecimal(0).LogDF("charge", ref xTrans);
            t.Type_ = 1.LogDF("type", ref xTrans); //defaulting to payments
            t.Provider = appt.EmployeeID.ToString().LogDF("provider", ref xTrans);
            t.ProviderName = DataStoreRepository.GetEmployeeName(appt.EmployeeID).LogDF("providerName", ref xTrans);
            t.Date = appt.ScheduleDate.LogDF("date", ref xTrans);
            // Same three-step description fallback as ExtractTransactions, keyed by the
            // appointment's work code.
            String desc = DataStoreRepository.GetWorkCodeLongDescription(appt.WorkCodeID.GetValueOrDefault(0));
            if (String.IsNullOrEmpty(desc))
            {
                desc = DataStoreRepository.GetWorkCodeDescription(appt.WorkCodeID.GetValueOrDefault(0));
            }
            if (String.IsNullOrEmpty(desc))
            {
                desc = "No Description Available";
            }
            t.Description = desc.LogDF("description", ref xTrans);
            if (appt.WorkCodeID.GetValueOrDefault(0) > 0)
            {
                // The code prefers the numeric work code; IsNull turns a missing one into empty
                // text, which then falls back to the work code description.
                object code = ScalarConnection.DLookup("IsNull(fldWorkCodeNumeric,'')", "valtblWorkCodes", "fldWorkCodeID = @p0", new SqlParameter("@p0", appt.WorkCodeID));
                if (code != null && !String.IsNullOrEmpty((String)code))
                {
                    t.Code = ((String)code).LogDF("code", ref xTrans);
                }
                else
                {
                    t.Code = appt.WorkCodeDesc.LogDF("code", ref xTrans);
                }
            }
            else
            {
                t.Code = "Appointment Completed".LogDF("code", ref xTrans);
            }
            // Every transaction built here is linked to its appointment.
            t.AppointmentId = appt.ScheduleID.ToString().LogDF("appointmentId", ref xTrans);

            // Sent under the appointment's own ContactID rather than a passed-in ID.
            if (busLoc.AddCustomerTransaction(appt.ContactID.ToString(), t, ref err))
            {
                ret.TransactionCount++;
            }
            if (String.IsNullOrEmpty(err))
            {
                xCust.Add(xTrans);
            }
        }

        /// <summary>
        /// Begins scan asynchronously
        /// </summary>
        public void DoScan()
        {
            if (!IsLicensed())
            {
                throw new Exception("The current license is not authorized for use of the Demandforce Service.");
            }

            // BeginInvoke runs ScanAsync on a thread-pool thread and calls ScannerCallback when
            // done. Async delegate invocation is supported only on .NET Framework.
            scanDele.BeginInvoke(ScannerCallback, null);
        }

        /// <summary>
        /// Writes one progress entry per 10% band crossed. At index 45 of 100 the loop finds 45
        /// &gt; 40 and logs 40% if lastReport is below 40. The loop stops above 10, so the lowest
        /// step reported is 20%.
        /// </summary>
        private void EvalProgress(int index, int total)
        {
            // total must not be 0, though an empty contact list never reaches this call.
            double prog = ((double)index / total);

            for(int prg = 90; prg > 10; prg-=10)
            {
                if (prog * 100 > prg)
                {
                    if (lastReport < prg)
                    {
                        Scanner.WriteToLog(String.Format("Data Extract Progress at {0}%", prg), EventLogEntryType.Information);
                        this.lastReport = prg;
                    }
                    break;
                }
            }
        }

        /// <summary>
        /// Runs the whole extract: configure busLoc, walk contacts with their appointments and time
        /// cards, save the XML files, then upload unless Diagnostic is set. Most failures are
        /// caught and returned in ScanResults.Error instead of being thrown.
        /// </summary>
        private ScanResults ScanAsync()
        {
            ScanResults retVal = new ScanResults();
            // Read before the try, so a failure here escapes to EndInvoke in ScannerCallback.
            SyncSettings settings = Storage.GetSettings();

            // Re-checked because the flag may have changed between DoScan and the pool thread
            // starting.
            if (!IsLicensed())
            {
                retVal.Error = new Exception("The current license is not authorized for use of the DemandForce service.");
                return retVal;
            }

            try
            {
                // busLoc receives the service key, credentials, log settings and the program's
                // name and version before any customer is added.
                DFBusinessLocation busLoc = new DFBusinessLocation();
                busLoc.Init();
                busLoc.License = Storage.GetDFKey();
                busLoc.LogFileLocation = GetLogFileLocation();
                busLoc.DebugLevel = Scanner.LogLevel;
                AssemblyName assName = Assembly.GetExecutingAssembly().GetName();
                busLoc.ManagementSystemName = "PelriNor Professional";
                busLoc.ManagementSystemVersion = assName.Version.ToString();
                busLoc.UserName = Storage.GetDFUserName();
                busLoc.Password = Storage.GetDFPassword();
                var entities = new EntityTypeManager();
                // Loaded once per scan into the static dictionaries that GetFirstVisit and
                // GetLastVisit read for every contact.
                FirstVisits = Storage.GetFirstVisits();
                LastVisits = Storage.GetLastVisits();
                XName xBus = XName.Get("Business");
                XName xExt = XName.Get("Extract");
                // Root of the extract log: a Business element holding an Extract element stamped
                // with the local time and program version; Customer elements are added to it
                // below.
                XElement xParent = new XElement(
                    xBus,
                    new XElement(xExt,
                        new XAttribute(XName.Get("extractDateTime"), DateTime.Now.ToString()),
                        new XAttribute("managementSystemName", "PelriNor Professional"),
                        new XAttribute("managementSystemVersion", Assembly.GetExecutingAssembly().GetName().Version.ToString())));

                using (ContactManager cm = new ContactManager(true))
                {
                    // Appointments from 14 days back to 209 days ahead are loaded, and cancelled
                    // ones are removed before the join.
                    using (ScheduleManager sm = new ScheduleManager(DateTime.Now.Date.AddDays(-14), DateTime.Now.Date.AddDays(209)))
                    {
                        sm.RemoveAll(x => x.Cancelled);
                        // A group join gives every contact, including those with no appointments,
                        // together with its appointments. Ordering by the ID as text is
                        // lexicographic, so 10 comes before 9.
                        var all = from cont in cm
                                      join appt in sm
                                      on cont.ContactID equals appt.ContactID
                                      into appts
                                      orderby cont.ContactID.ToString()
                                      select new { Contact = cont, Appointments = appts };

                        // Count runs the query once here, and the foreach below runs it again.
                        Int32 total = all.Count();
                        Int32 prog = 0;

                        DateTime lookDate;
                        // Normal scans read time cards from the last 14 days; FullScan reaches
                        // back 2 years. Both end at the start of tomorrow so today's cards are
                        // included.
                        if (!FullScan)
                        {
                            lookDate = DateTime.Now.Date.AddDays(-14);
                        }
                        else
                        {
                            lookDate = DateTime.Now.Date.AddYears(-2);
                        }
                        using (var tcm = new TimeCardManager(lookDate, DateTime.Now.Date.AddDays(1), true))
                        {
                            foreach (var cont in all)
                            {
                                try
                                {
                                    // Contacts whose contact type or entity type is not allowed
                                    // are skipped; a missing ID counts as 0. The continue leaves
                                    // before prog++, so skipped contacts do not advance the
                                    // progress count.
                                    if (!settings.ContactTypes.Contains(cont.Contact.ContactTypeID.GetValueOrDefault(0)) ||
                                        !settings.EntityTypes.Contains(cont.Contact.EntityTypeID.GetValueOrDefault(0)))
                                    {
                                        continue;
                                    }

                                    DFCustomer c = new DFCustomer();
                                    XElement xCust = ExtractContact(entities, cont.Contact, c);
                                    xParent.Add(xCust);
                                    String err = "";

                                    // Appointments and transactions are sent only after the
                                    // customer itself was accepted; the XML element was already
                                    // added either way.
                                    if (busLoc.AddCustomer(c, ref err))
                                    {
                                        retVal.ContactCount++;
                                        Int32 contID = cont.Contact.ContactID;

                                        var appts = cont.Appointments;
                                        // The ExtractAppointments result becomes the err that
                                        // ExtractTransactions starts with.
                                        if (appts.Count() > 0)
                                        {
                                            err = ExtractAppointments(retVal, settings, busLoc, err, appts, contID.ToString(), ref xCust);
                                        }
                                        err = ExtractTransactions(retVal, settings, busLoc, err, contID, tcm, ref xCust);
                                    }
                                }
                                catch(Exception e) {
                                    // An error on one contact is logged and the scan carries on
                                    // with the next.
                                    WriteToLog(e);
                                }
                                prog++;
                                EvalProgress(prog, total);
                            }
                        }
                    }
                }
                var xmlMessages = "";
                // The extract log holds the license key and user name, but the password is masked.
                if (Log)
                {
                    try
                    {
                        // A failure while building or saving this log is ignored so it never stops
                        // the upload.
                        XElement xml = new XElement(XName.Get("DemandForce"),
                            new XAttribute(XName.Get("licenseKey"), Storage.GetDFKey()),
                            new XAttribute(XName.Get("username"), Storage.GetDFUserName()),
                            new XAttribute(XName.Get("password"), "********")
                            );
                        xml.Add(new XAttribute(XName.Get("scope"), "Full"));
                        xml.Add(xParent);

                        xml.Save(GetLogFileDirectory() + "\\ExtractLog.xml");
                    }
                    catch { }
                }
                // busLoc writes its own XML into the log directory on every run, including
                // diagnostic ones.
                busLoc.SaveAsXML(GetLogFileDirectory() + "\\");
                if (!Diagnostic)
                {
                    
                    // On a failed upload, the COM library is re-registered when the message points
                    // to a COM activation problem, and the upload is tried once more; if either
                    // step fails, the error goes to the event log and the proxy.
                    if (!AttemptUpload(busLoc, ref xmlMessages))
                    {
                        if (!ReRegisterComIfNecessary(xmlMessages) || !AttemptUpload(busLoc, ref xmlMessages))
                        {
                            WriteToLog("Error during Sync: " + xmlMessages, EventLogEntryType.Error);
                            Scanner.WriteToLog(new PostToServerException(xmlMessages));
                        }
                    }
                }
                // The run counts as complete when no message came back or the message only reports
                // a written file; a Diagnostic run leaves the message empty and so is complete.
                if(!String.IsNullOrEmpty(xmlMessages) && !xmlMessages.ToLower().Contains("file written as"))
                {
                    retVal.RawData = xmlMessages;
                    retVal.Completed = false;
                    retVal.Error = new PostToServerException(xmlMessages);
                }
                else
                {
                    retVal.Completed = true;
                }
            }
            catch (Exception e)
            {
                WriteToLog(e);
                retVal.Error = e;
            }

            return retVal;
        }

        /// <summary>
        /// Runs regsvr32 with the "runas" verb on the COM library next to this assembly and waits
        /// for it. Returns true only for exit code 0; a missing file, a refused elevation or any
        /// exception gives false.
        /// </summary>
        private Boolean ReRegisterComIfNecessary(String msg)
        {
            if (!String.IsNullOrEmpty(msg) && msg.ToLower().Contains("com class factory") | msg.ToLower().Contains("clsid"))
            {
                // get regsvr32
                try
                {
                    // regsvr32 is taken from the Windows system folder and the library from this
                    // assembly's own folder.
                    var exe = new FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "regsvr32.exe"));
                    
                    // Locate the DLL
                    var dll = new FileInfo(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "D3COMSvr.dll"));

                    if (exe.Exists && dll.Exists)
                    {
                        // run the process
                        Process p = Process.Start(new ProcessStartInfo(exe.FullName, String.Format("\"{0}\"", dll.FullName)) { WindowStyle = ProcessWindowStyle.Hidden, Verb = "runas" });

                        // Polls every 10 ms until regsvr32 exits, blocking the scan thread until
                        // then.
                        while (!p.HasExited)
                        { // wait for the process to close
                            System.Threading.Thread.Sleep(10);
                        }
                        //if the action was successful, let the process know
                        if (p.ExitCode == 0)
                        {
                            return true;
                        }
                        else return false;
                    }
                }
                catch (Exception) { }
            }
            return false;
        }

        /// <summary>
        /// Returns false on an exception, or on any message other than the "file written as" note.
        /// errormsg keeps whatever PostToServer wrote to it, or takes the exception's message.
        /// </summary>
        private Boolean AttemptUpload(DFBusinessLocation busLoc, ref String errormsg)
        {
            Boolean retVal = true;
            try
            {
                // Set before each post, so a retry in ScanAsync uses the same setting.
                busLoc.PostToServer_KeepXML = false;
                busLoc.PostToServer(DFEnums_PostToServer.PRODUCTION, ref errormsg);
                if (!String.IsNullOrEmpty(errormsg) && !errormsg.ToLower().Contains("file written as"))
                {
                    retVal = false;
                }
            }
            catch (Exception ex)
            {
                errormsg = ex.Message;
                retVal = false;
            }
            return retVal;
        }

        /// <summary>
        /// Runs on a pool thread after ScanAsync ends; handlers of ScanComplete run before the
        /// results are logged.
        /// </summary>
        private void ScannerCallback(IAsyncResult target)
        {
            if (target.IsCompleted)
            {
                // The null check skips raising when no handler is attached.
                if (ScanComplete != null)
                {
                    ScanComplete(this);
                }
            }
            // EndInvoke returns the ScanResults and is needed to finish the async call; an
            // exception thrown by ScanAsync outside its own try is rethrown here.
            WriteToLog(scanDele.EndInvoke(target));
        }
    }
}

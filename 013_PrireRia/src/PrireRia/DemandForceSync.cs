/*
 * Runs as a Windows service that polls on a timer, checks the license, runs a data scan when the
 * stored sync settings call for one, and checks once a day for an installer update. OnStart first
 * copies decrypted connection settings from a config.xml beside the executable into the per-user
 * registry key that Storage.GetSqlConnectionString reads, and then calls RunCheck directly. Each
 * RunCheck stops the shared Ticker, does its work synchronously and then restarts the timer, so
 * checks never overlap. The last-scan, last-update and last-license timestamps carry state from
 * one tick to the next.
 */
using System;
using System.IO;
using System.Net;
using System.Xml.Linq;
using System.Diagnostics;
using System.Data.SqlClient;
using System.ServiceProcess;
using otCryptoProvider;
using System.Linq;
using System.Reflection;
using System.Timers;
using Microsoft.Win32;
using System.ComponentModel;
using PrireRia.AutoUpdate;
using System.Data;

namespace PrireRia
{
    public class DemandForceSync : ServiceBase
    {
        /// <summary>
        /// The 50-second value is never used, because RunCheck sets the interval to 10 seconds
        /// before it first starts the timer.
        /// </summary>
        Timer Ticker = new Timer(50000);
        private Scanner otScanner;
        /// <summary>
        /// The 1990 start values mean the first RunCheck sees more than a minute since a scan, more
        /// than a day since an update check and more than an hour since a license check, so all
        /// three are due at once.
        /// </summary>
        private DateTime lastScan = new DateTime(1990, 1, 1);
        private DateTime lastUpdateCheck = new DateTime(1990, 1, 1);
        private DateTime lastLicenseCheck = new DateTime(1990, 1, 1);
        /// <summary>
        /// Set when a license check throws, so that exception is logged only once; the next
        /// successful check clears it and logs a recovery message.
        /// </summary>
        private bool threwNoUserException = false;

        public const string SERVICENAME = "PelriNor DemandForce Data Service";
        private bool configLoaded = false;

        private IContainer components;

        /// <summary>
        /// HasLicense compares these names exactly, including case and punctuation, against the
        /// company record, and any match stops the service.
        /// </summary>
        private string[] ExpiredNames = new string[]
        {
            "Northfield Tax Partners",
            "Example Bookkeeping, P.S",
            "Sample Accounting, CPA",
            "Riverbend Accounting Professionals",
            "Lakeside Tax",
            "Hilltop CPA",
            "Meadow Accounting & Tax, LLC",
            "Brookside Advisors, CPA, PA"
        };

        public DemandForceSync()
        {
            InitializeComponent();
            // Applies TLS 1.2 to every later HTTP request in the process, including the update
            // download.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            Ticker.Elapsed += Ticker_Elapsed;
            AppDomain.CurrentDomain.UnhandledException += CurrentDomain_UnhandledException;
        }

        protected override void OnStart(string[] args)
        {
            Scanner.WriteToLog("The PelriNor Data Service for DemandForce has Started.", EventLogEntryType.Information);
            DetectConfiguration();
            // The first check runs synchronously inside OnStart, and the timer only starts once
            // that check ends.
            RunCheck();
        }

        protected override void OnStop()
        {
            Ticker.Stop();
            Scanner.WriteToLog("The PelriNor Data Service for DemandForce has Stopped.", EventLogEntryType.Information);
        }

        private bool DetectConfiguration()
        {
            var output = false;

            // Looks for config.xml in the folder of the running assembly rather than the working
            // directory, which for a service is normally the system folder.
            var expectedFileLoc = new System.IO.FileInfo(Path.Combine(new System.IO.DirectoryInfo(new System.IO.FileInfo(Assembly.GetExecutingAssembly().Location).DirectoryName).FullName, "config.xml"));

            Scanner.WriteToLog(string.Format("Expected Config file location : {0}", expectedFileLoc.FullName), EventLogEntryType.Information);

            if (expectedFileLoc.Exists)
            {
                Scanner.WriteToLog("Config.xml file found... Attempting to load configuration settings...", EventLogEntryType.Information);
                try
                {
                    // The root element must be named Config; any other root leaves the registry
                    // untouched and the method returns false.
                    var config = XDocument.Load(expectedFileLoc.FullName).Element(XName.Get("Config"));
                    if (config != null)
                    {
                        Scanner.WriteToLog("Evaluating Configuration File...", EventLogEntryType.Information);

                        // Each element is optional and is decrypted before it is stored. A missing
                        // element keeps the value already in the registry, so a partial file
                        // updates only the settings it lists.
                        var srv = config.Element(XName.Get("Server"));
                        if (srv != null)
                            WriteToRegistry("SQLServer", otCipher.DecryptString(srv.Value));

                        var ins = config.Element(XName.Get("Instance"));
                        if (ins != null)
                            WriteToRegistry("Instance", otCipher.DecryptString(ins.Value));

                        var db = config.Element(XName.Get("Database"));
                        if (db != null)
                            WriteToRegistry("Database", otCipher.DecryptString(db.Value));

                        var un = config.Element(XName.Get("Username"));
                        if (un != null)
                            WriteToRegistry("SQLUser", otCipher.DecryptString(un.Value));

                        var pw = config.Element(XName.Get("Password"));
                        if (pw != null)
                            WriteToRegistry("SQLPass", otCipher.DecryptString(pw.Value));

                        // Reads the values back from the registry for the log. The user and
                        // password show Default when empty and are masked otherwise.
                        Scanner.WriteToLog(string.Format("New Configuration Loaded - Server: {0}, Instance: {1}, Database: {2}, User: {3}, Password: {4}",
                            GetRegistryValue("SQLServer"),
                            GetRegistryValue("Instance"),
                            GetRegistryValue("Database"),
                            GetRegistryValue("SQLUser") == "" ? "Default" : "*****",
                            GetRegistryValue("SQLPass") == "" ? "Default" : "*****"), EventLogEntryType.Information);
                        // Looking up the company name is a real database round trip, so a bad
                        // connection throws here and ends in the catch with output still false.
                        Scanner.WriteToLog(string.Format("Configuration for company '{0}' loaded successfully!",
                            LinqLayer.ScalarConnection.DLookup("fldCompanyName", "tblMyCompanyInfo", "fldCompanyID = 0")),EventLogEntryType.Information);
                        output = true;
                    }
                }
                catch (Exception ex)
                {
                    Scanner.WriteToLog(ex);
                }
            }

            return output;
        }

        private void Ticker_Elapsed(object sender, ElapsedEventArgs e)
        {
            RunCheck();
        }

        private void RunCheck()
        {
            // 10 × 1000 ms gives 10,000 ms, so after the first check the service polls every ten
            // seconds.
            Ticker.Interval = (10L * 1000L) * 1L;
            Ticker.Stop();

            SyncSettings.SyncResult syncResult;
            try
            {
                syncResult = Storage.GetSettings().SyncCheck();
            }
            catch
            {
                // Restarts polling before rethrowing, so a failed settings read does not end the
                // tick cycle.
                Ticker.Start();
                throw;
            }

            // HasLicense runs first on every tick. A scan then needs either a FullScan result or
            // more than one minute since the last scan, and the result must not be NoScan.
            // Example: an ordinary result 30 seconds after the last scan is skipped, while the
            // same result at 90 seconds runs.
            if (HasLicense() &&
                (syncResult == SyncSettings.SyncResult.FullScan || (DateTime.Now.Subtract(this.lastScan).TotalMinutes > 1)) 
                && syncResult != SyncSettings.SyncResult.NoScan)
            {
                Scanner.WriteToLog(string.Format("{0} started", syncResult), EventLogEntryType.Information);
                otScanner = new Scanner();
                // FullScan is a static flag on Scanner, so it must be set before DoScan reads it.
                Scanner.FullScan = (syncResult == SyncSettings.SyncResult.FullScan);
                this.otScanner.DoScan();
                // The time is taken after the scan ends, so the one-minute gap counts from when
                // the scan finished.
                lastScan = DateTime.Now;
                this.otScanner = null;
            }

            // Runs on every tick whether or not a scan ran, because the method applies its own
            // once-a-day check.
            this.AutoUpdateCheck();

            Ticker.Start();
        }

        private bool HasLicense()
        {
            var coName = LinqLayer.ScalarConnection.DLookup("fldCompanyName", "tblMyCompanyInfo", "fldCompanyID = 0").ToString();

            var returnValue = false;

            // After Shutdown asks the service to stop, the method still goes on to the license
            // check below.
            if (ExpiredNames.Contains(coName))
            {
                Scanner.WriteToLog("Your license to use this product is not valid. Please uninstall this software.", EventLogEntryType.Error);
                Shutdown();
            }

            try
            {
                // Resets Scanner's license state once an hour has passed since the last check that
                // returned, whether licensed or not. A check that throws leaves lastLicenseCheck
                // unchanged, so the next call resets again.
                if (DateTime.Now.Subtract(lastLicenseCheck).TotalHours >= 1)
                    Scanner.ResetLicenseState();

                if (Scanner.IsLicensed())
                {
                    lastLicenseCheck = DateTime.Now;
                    returnValue = true;
                    
                    if (threwNoUserException)
                    {
                        Scanner.WriteToLog("DemandForce UserName and Password have been detected, proceeding with Sync.", EventLogEntryType.Information);
                        threwNoUserException = false;
                    }
                    
                }
                else
                {
                    lastLicenseCheck = DateTime.Now;
                    Scanner.WriteToLog("The current license is not authorized for use of the DemandForce service.", EventLogEntryType.Error);
                }
            }
            catch (Exception ex)
            {
                // A failure that repeats on every 10-second tick is written to the log only once.
                if (!threwNoUserException)
                {
                    Scanner.WriteToLog(ex);
                    threwNoUserException = true;
                }
            }

            return returnValue;
        }

        private void AutoUpdateCheck()
        {
            // True when the last check was more than a day ago.
            if (lastUpdateCheck < DateTime.Now.AddDays(-1))
            {
                UpdateInfo info = null;
                try { info = Scanner.GetUpdate(); }
                catch (Exception ex) { Scanner.WriteToLog(ex); }

                if (info != null && Assembly.GetExecutingAssembly().GetName().Version < (new Version(info.Version)))
                {
                    try
                    {
                        Scanner.WriteToLog("Automatic Updates have detected a new version. Attempting to download.", EventLogEntryType.Information);
                        var client = new WebClient();
                        // WebClient overwrites any earlier update.msi left in the log folder.
                        var downloadedFile = new FileInfo(Path.Combine(Scanner.GetLogFileDirectory(), "update.msi"));

                        client.DownloadFile(info.DownloadUrl, downloadedFile.FullName);

                        Scanner.WriteToLog("File downloaded successfully. Attempting to install.", EventLogEntryType.Information);

                        // Runs msiexec from the system folder as a quiet install with no restart,
                        // and does not wait for it to finish.
                        Process.Start(new FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "msiexec.exe")).FullName,
                            string.Format("/qn /norestart /i \"{0}\"", downloadedFile.FullName));

                        Scanner.WriteToLog("Installation is proceeding. Shutting down the Service.",EventLogEntryType.Information);
                    }
                    catch (Exception ex)
                    {
                        Scanner.WriteToLog(("Automatic Update Routine encountered an error: " + ex.Message), EventLogEntryType.Error);
                        Scanner.WriteToLog(ex);
                    }
                }

                // Set even when the lookup or the download failed, so a failure is only retried
                // the next day.
                lastUpdateCheck = DateTime.Now;
            }
        }

        private bool ScanNow()
        {
            // IsNull turns a null flag into 0, so a null column reads as false.
            var output = Convert.ToBoolean(LinqLayer.ScalarConnection.DLookup("IsNull(DemandForceSyncNow,0)", "tblMyCompanyInfo2", "fldCompanyID = 0"));

            // Clearing the flag right after reading it means each scan request is acted on once.
            if (output)
                LinqLayer.ScalarConnection.RunSQL("UPDATE tblMyCompanyInfo2 SET DemandForceSyncNow = 0 WHERE fldCompanyID = 0");

            return output;
        }

        /// <summary>
        /// Swallows its own errors, so logging the exception or restarting the timer cannot raise a
        /// second unhandled exception.
        /// </summary>
        private void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            try
            {
                Scanner.WriteToLog((Exception)e.ExceptionObject);
                if (!Ticker.Enabled)
                    Ticker.Start();
            }
            catch (Exception) { }
        }

        private void WriteToRegistry(string valueName, object value)
        {
            var pelriNorKey = Registry.CurrentUser.CreateSubKey(@"Software\Dormetro\SecAttr");
            pelriNorKey.SetValue(valueName, value);

            pelriNorKey.Close();
        }

        string GetRegistryValue(string valueName)
        {
            var pelriNorKey = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr", false);
            var value = pelriNorKey.GetValue(valueName, "");

            return value.ToString();
        }

        private void Shutdown()
        {
            // The service is stopped by its registered name, which must match SERVICENAME and the
            // name the installer uses.
            using (var ctrl = new ServiceController(SERVICENAME))
            {
                ctrl.Stop();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new Container();
            this.ServiceName = SERVICENAME;
        }
    }
}

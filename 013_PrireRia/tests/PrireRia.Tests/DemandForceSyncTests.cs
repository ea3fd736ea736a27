using System;
using System.IO;
using System.Reflection;
using System.Timers;
using System.Xml.Linq;
using D3COMSvr;
using Microsoft.Win32;
using otCryptoProvider;
using Xunit;

namespace PrireRia.Tests
{
    /// <summary>
    /// The service's tick (RunCheck, what the ticker runs) behind the licence check, and its start-up
    /// configuration.
    /// </summary>
    [Collection("Service")]
    public class DemandForceSyncTests
    {
        private const string Refused = "The current license is not authorized for use of the DemandForce service.";
        private readonly ServiceFixture fixture;

        public DemandForceSyncTests(ServiceFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void TickDoesNotScanWhenTheLicenceServerRefuses()
        {
            fixture.SetCompany("Refused Company Ltd", new SyncSettings());
            int posted = DFBusinessLocation.Posted.Count;

            using (var service = new DemandForceSync())
            {
                ServiceFixture.Call(service, "RunCheck");
                ServiceFixture.Call(service, "OnStop");
            }

            Assert.Contains("GetRegistrationInfo: refused", fixture.VendorLog);
            Assert.Contains("GetLicenseForSku for 'Refused Company Ltd': refused", fixture.VendorLog);
            Assert.Contains(Refused, fixture.EventLog);
            Assert.DoesNotContain("Scan started", fixture.EventLog);
            Assert.Equal(posted, DFBusinessLocation.Posted.Count);
        }

        [Fact]
        public void ExpiredCompanyNameStopsTheServiceBeforeAnyLicenceRequest()
        {
            fixture.SetCompany("Hilltop CPA", new SyncSettings());
            int asked = fixture.VendorLog.Length;

            using (var service = new DemandForceSync())
            {
                // The service stops itself through ServiceController (under Mono: NotImplementedException).
                Assert.ThrowsAny<Exception>(() => ServiceFixture.Call(service, "RunCheck"));

                Assert.False(((Timer)typeof(DemandForceSync).GetField("Ticker", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(service)).Enabled);
            }
            Assert.Contains("Your license to use this product is not valid. Please uninstall this software.", fixture.EventLog);
            Assert.Equal(asked, fixture.VendorLog.Length);
        }

        [Fact]
        public void ATickWhoseSettingsReadFailsLeavesTheTickerRunning()
        {
            fixture.SetCompany("Unsettled Company", new SyncSettings());
            fixture.Run("UPDATE tblMyCompanyInfo2 SET DemandForceSettings = NULL WHERE fldCompanyID = 0");

            using (var service = new DemandForceSync())
            {
                Assert.ThrowsAny<Exception>(() => ServiceFixture.Call(service, "RunCheck"));

                Assert.True(((Timer)typeof(DemandForceSync).GetField("Ticker", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(service)).Enabled);
                ServiceFixture.Call(service, "OnStop");
            }
        }

        [Fact]
        public void ConfigXmlBesideTheProgramIsDecryptedIntoTheRegistry()
        {
            fixture.SetCompany("Config Company", new SyncSettings());
            var config = Path.Combine(Path.GetDirectoryName(typeof(DemandForceSync).Assembly.Location), "config.xml");
            string instance;
            using (var key = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr"))
                instance = (string)key.GetValue("Instance");
            new XElement("Config",
                new XElement("Server", otCipher.EncryptString("127.0.0.1")),
                new XElement("Instance", otCipher.EncryptString(instance)),
                new XElement("Database", otCipher.EncryptString("PelriNorPro")),
                new XElement("Username", otCipher.EncryptString("config-user")),
                new XElement("Password", otCipher.EncryptString("config-password"))).Save(config);
            try
            {
                using (var service = new DemandForceSync())
                    Assert.True((bool)ServiceFixture.Call(service, "DetectConfiguration"));

                using (var key = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr"))
                {
                    Assert.Equal("config-user", key.GetValue("SQLUser"));
                    Assert.Equal("config-password", key.GetValue("SQLPass"));
                }
                Assert.Contains(@"Server=127.0.0.1\" + instance + ";Initial Catalog=PelriNorPro;", Storage.GetSqlConnectionString());
                Assert.Contains("Configuration for company 'Config Company' loaded successfully!", fixture.EventLog);
            }
            finally
            {
                File.Delete(config);
            }
        }
    }
}

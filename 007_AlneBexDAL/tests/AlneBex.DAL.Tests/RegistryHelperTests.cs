using System;
using cytelor.ManagementContract;
using ServiceRegistryHelper;
using Xunit;

namespace AlneBex.DAL.Tests
{
    /// <summary>
    /// The company folders under Software\Dormetro\SecAttr that the service, the portal module and
    /// the data module read their SQL and portal settings from (Mono's registry gives folder names
    /// back in lower case).
    /// </summary>
    public class RegistryHelperTests
    {
        public RegistryHelperTests()
        {
            Assert.NotNull(TestEnvironment.Root);
        }

        [Fact]
        public void CompanyConfigRoundTrip()
        {
            RegistryHelper.UpdateOrAddConfig(new SQLConfig
            {
                Display = "RoundTrip", Server = "127.0.0.1", Instance = "TalsaLin,14330", Database = "Books",
                User = "clerk", Password = "s3cret", Endpoint = "http://127.0.0.1:9/",
            });
            try
            {
                Assert.Contains("RoundTrip", RegistryHelper.CompanyRegistryFolders(), StringComparer.OrdinalIgnoreCase);
                var config = RegistryHelper.CreateSQLConfigFromRegistry("RoundTrip");
                Assert.Equal(new[] { "RoundTrip", "127.0.0.1", "TalsaLin,14330", "Books", "clerk", "s3cret", "http://127.0.0.1:9/" },
                    new[] { config.Display, config.Server, config.Instance, config.Database, config.User, config.Password, config.Endpoint });
                var connection = config.SqlConnectionStringFromConfig();
                Assert.Equal(@"127.0.0.1\TalsaLin,14330", connection.DataSource);
                Assert.Equal("Books", connection.InitialCatalog);
                Assert.Equal("http://127.0.0.1:9/", RegistryHelper.GetPortal2EndPoint("RoundTrip"));

                var dump = RegistryHelper.GetConfigValues("RoundTrip");
                Assert.Contains("SQLServer = 127.0.0.1", dump);
                Assert.DoesNotContain("s3cret", dump);
            }
            finally
            {
                RegistryHelper.RemoveConfig("RoundTrip");
            }
            Assert.DoesNotContain("RoundTrip", RegistryHelper.CompanyRegistryFolders(), StringComparer.OrdinalIgnoreCase);
        }

        [Fact]
        public void EmptyFieldsAreNotStoredAndReadBackAsDefaultsOnlyWhenAsked()
        {
            RegistryHelper.UpdateOrAddConfig(new SQLConfig { Display = "Defaults", Server = "127.0.0.1", Password = "<default-sql-password>" });
            try
            {
                Assert.Equal(new[] { "127.0.0.1", "", "" }, new[] { RegistryHelper.CreateSQLConfigFromRegistry("Defaults").Server,
                    RegistryHelper.CreateSQLConfigFromRegistry("Defaults").Instance, RegistryHelper.CreateSQLConfigFromRegistry("Defaults").Password });
                var withDefaults = RegistryHelper.CreateSQLConfigFromRegistry("Defaults", true);
                Assert.Equal(new[] { "DORMETROSYSTEMS", "PelriNorPro", "sa" }, new[] { withDefaults.Instance, withDefaults.Database, withDefaults.User });
                Assert.Null(RegistryHelper.GetPortal2EndPoint("Defaults"));
                Assert.False(RegistryHelper.GetAllAPXRecurringPaymentSchedules("Defaults"));
            }
            finally
            {
                RegistryHelper.RemoveConfig("Defaults");
            }
        }
    }
}

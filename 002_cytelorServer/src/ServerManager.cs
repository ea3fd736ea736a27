using System;
using System.Data.SqlClient;
using System.Threading;

namespace cytelor.Server
{
    /// <summary>
    /// The child's server for one company: connects the company database for the portal endpoint
    /// and watches the program version recorded in the database. When the database is updated by
    /// a newer program version, the parent is notified so it can update this program.
    /// </summary>
    public class ServerManager : IDisposable
    {
        private static readonly TimeSpan VersionCheckInterval = TimeSpan.FromMinutes(1);

        private readonly string sqlConnectionString;
        private readonly string portalEndpoint;
        private SqlConnection connection;
        private Timer versionCheck;
        private string databaseVersion;

        public ServerManager(string sqlConnectionString, string portalEndpoint)
        {
            this.sqlConnectionString = sqlConnectionString;
            this.portalEndpoint = portalEndpoint;
        }

        /// <summary>
        /// Throws when the database cannot be reached, so the child reports a failed start.
        /// </summary>
        public void InitializeHub()
        {
            connection = new SqlConnection(sqlConnectionString);
            connection.Open();
            Program.LogMessage("Info", $"Connected to database {connection.Database} on {connection.DataSource} for portal {portalEndpoint}");
            versionCheck = new Timer(CheckDatabaseVersion, null, TimeSpan.Zero, VersionCheckInterval);
        }

        /// <summary>
        /// The first check only records the version; a later change is posted to the parent.
        /// </summary>
        private void CheckDatabaseVersion(object state)
        {
            try
            {
                string version;
                using (var command = new SqlCommand("SELECT TOP 1 fldProgramVersion FROM tblDBVersion ORDER BY fldVersionUpdateID DESC", connection))
                {
                    version = Convert.ToString(command.ExecuteScalar());
                }
                if (databaseVersion != null && version != databaseVersion)
                {
                    Program.LogMessage("Info", $"Database updated to version {version}");
                    Program.PostDatabaseUpdatedNotification(version);
                }
                databaseVersion = version;
            }
            catch (Exception ex)
            {
                Program.LogMessage("Error", "Database version check failed: " + ex.Message);
            }
        }

        public void Dispose()
        {
            versionCheck?.Dispose();
            connection?.Dispose();
        }
    }
}

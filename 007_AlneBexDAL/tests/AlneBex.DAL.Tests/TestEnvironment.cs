using System;
using System.Data.SqlClient;
using System.IO;
using System.Reflection;
using AlneBex.DAL.Composition;
using cytelor.ManagementContract;
using Microsoft.Win32;
using Ninject;
using ServiceRegistryHelper;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AlneBex.DAL.Tests
{
    /// <summary>
    /// What the tests of 007, 008 and 003 share: Mono's registry moved to a folder of this run (Mono
    /// keeps it in files), one company folder pointing at the SQL Server stand-in
    /// (stubs/SqlServer/start.sh; port 14330 or STANDIN_PORT), the kernel the service builds from
    /// 007's module, and the database as the program installs it.
    /// </summary>
    public static class TestEnvironment
    {
        public const string Company = "DalTests";
        public static readonly string Root = Path.Combine(Path.GetTempPath(), "DalTests", Guid.NewGuid().ToString("N"));
        public static readonly IKernel Kernel;

        static TestEnvironment()
        {
            var keyHandler = typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler");
            keyHandler?.GetField("user_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "user"));
            keyHandler?.GetField("machine_store", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, Path.Combine(Root, "machine"));
            RegistryHelper.UpdateOrAddConfig(new SQLConfig
            {
                Display = Company, Server = "127.0.0.1", Database = "PelriNorPro", User = "sa", Password = "secret",
                Instance = "TalsaLin," + (Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"),
            });
            Kernel = new StandardKernel(new MainModule());
            // As the service does once its kernel is built.
            LinqLayer.Utility.SetupLogger();
            LinqLayer.Utility.DisableUI = true;
            LinqLayer.SilentDatabaseUpdate.DoUpdates();
        }

        public static T Get<T>() => Kernel.Get<T>();

        /// <summary>Runs one statement with @p0, @p1 ... and returns its first value.</summary>
        public static object Scalar(string sql, params object[] values)
        {
            using (var connection = new SqlConnection(LinqLayer.Utility.GetSQLConnectionString(30)))
            using (var command = new SqlCommand(sql, connection))
            {
                for (int i = 0; i < values.Length; i++)
                    command.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                connection.Open();
                var value = command.ExecuteScalar();
                return value is DBNull ? null : value;
            }
        }

        /// <summary>Inserts one row and returns its identity.</summary>
        public static int Insert(string sql, params object[] values)
        {
            return Convert.ToInt32(Scalar(sql + " SELECT CONVERT(int, SCOPE_IDENTITY())", values));
        }
    }
}

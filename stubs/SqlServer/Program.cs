// SQL Server stand-in (not SQL Server): listens for TDS, the SQL Server wire protocol, on
// 127.0.0.1:<port> and runs each batch and sp_executesql call on a local MariaDB (database `dbo`),
// rewriting the T-SQL that MariaDB lacks (see TSqlRewriter). Start it with start.sh.
// Usage: mono SqlServer.exe <port> [MariaDB connection string]
// The MariaDB connection string may also come from STANDIN_MARIADB; STANDIN_LOG=1 logs every statement.
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using MySqlConnector;

namespace SqlServerStandIn
{
    internal static class Program
    {
        internal static bool LogAll = !string.IsNullOrEmpty(Environment.GetEnvironmentVariable("STANDIN_LOG"));
        private static readonly object logLock = new object();

        private static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 14330;
            string maria = args.Length > 1 ? args[1]
                : Environment.GetEnvironmentVariable("STANDIN_MARIADB") ?? "Server=127.0.0.1;Port=33060;User ID=root;Database=dbo";
            var builder = new MySqlConnectionStringBuilder(maria)
            {
                AllowUserVariables = true,
                ConvertZeroDateTime = true,
                IgnoreCommandTransaction = true,
            };
            if (string.IsNullOrEmpty(builder.Database)) builder.Database = "dbo";
            builder.Pooling = false;
            string connectionString = builder.ConnectionString;
            Prepare(builder);

            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Log("listening on 127.0.0.1," + port + ", MariaDB " + builder.Server + ":" + builder.Port + "/" + builder.Database);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                var thread = new Thread(() => new TdsSession(client, connectionString).Run()) { IsBackground = true };
                thread.Start();
            }
        }

        /// <summary>Creates the database and the part of SQL Server's catalog the programs read:
        /// sys.tables, sys.columns, sys.indexes, sysobjects and OBJECT_ID(). Object ids are CRC32 of the table name.</summary>
        private static void Prepare(MySqlConnectionStringBuilder builder)
        {
            string database = builder.Database;
            var server = new MySqlConnectionStringBuilder(builder.ConnectionString) { Database = "" };
            string schema = "TABLE_SCHEMA = '" + database + "'";
            string[] setup =
            {
                "CREATE DATABASE IF NOT EXISTS `" + database + "`",
                "CREATE DATABASE IF NOT EXISTS sys",
                // procedures and inline table-valued functions, kept as T-SQL (Routines.cs)
                "CREATE TABLE IF NOT EXISTS sys.tsql_routines (name VARCHAR(128) PRIMARY KEY, kind VARCHAR(2), params LONGTEXT, body LONGTEXT)",
                "CREATE OR REPLACE VIEW sys.tables AS SELECT CRC32(TABLE_NAME) AS object_id, TABLE_NAME AS name, CREATE_TIME AS create_date FROM information_schema.TABLES WHERE " + schema + " AND TABLE_TYPE = 'BASE TABLE'",
                "CREATE OR REPLACE VIEW sys.columns AS SELECT CRC32(TABLE_NAME) AS object_id, COLUMN_NAME AS name, ORDINAL_POSITION AS column_id, "
                    + "IF(EXTRA LIKE '%auto_increment%', 1, 0) AS is_identity, IF(IS_NULLABLE = 'YES', 1, 0) AS is_nullable, "
                    + "CASE WHEN DATA_TYPE IN ('varchar', 'char') THEN CHARACTER_MAXIMUM_LENGTH * 2 WHEN DATA_TYPE IN ('varbinary', 'binary') THEN CHARACTER_MAXIMUM_LENGTH "
                    + "WHEN DATA_TYPE IN ('longtext', 'mediumtext', 'text', 'longblob', 'mediumblob', 'blob') THEN -1 WHEN DATA_TYPE = 'int' THEN 4 WHEN DATA_TYPE = 'bigint' THEN 8 "
                    + "WHEN DATA_TYPE = 'smallint' THEN 2 WHEN DATA_TYPE IN ('tinyint', 'bit') THEN 1 WHEN DATA_TYPE IN ('datetime', 'double') THEN 8 WHEN DATA_TYPE = 'float' THEN 4 "
                    + "WHEN DATA_TYPE = 'uuid' THEN 16 WHEN DATA_TYPE = 'decimal' THEN IF(NUMERIC_PRECISION <= 9, 5, IF(NUMERIC_PRECISION <= 19, 9, 13)) ELSE NULL END AS max_length "
                    + "FROM information_schema.COLUMNS WHERE " + schema + " AND TABLE_NAME <> 'sysobjects'",
                "CREATE OR REPLACE VIEW sys.indexes AS SELECT DISTINCT CRC32(TABLE_NAME) AS object_id, INDEX_NAME AS name, IF(NON_UNIQUE = 0, 1, 0) AS is_unique FROM information_schema.STATISTICS WHERE " + schema,
                "CREATE OR REPLACE VIEW sys.sysobjects AS SELECT CRC32(TABLE_NAME) AS id, TABLE_NAME AS name, IF(TABLE_TYPE = 'VIEW', 'V', 'U') AS xtype FROM information_schema.TABLES WHERE " + schema
                    + " UNION ALL SELECT CRC32(ROUTINE_NAME), ROUTINE_NAME, IF(ROUTINE_TYPE = 'FUNCTION', 'FN', 'P') FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = '" + database + "' AND ROUTINE_NAME <> 'OBJECT_ID'"
                    + " UNION ALL SELECT CRC32(name), name, kind FROM sys.tsql_routines"
                    + " UNION ALL SELECT CRC32(TRIGGER_NAME), TRIGGER_NAME, 'TR' FROM information_schema.TRIGGERS WHERE TRIGGER_SCHEMA = '" + database + "' AND TRIGGER_NAME NOT LIKE '%\\_\\_%'",
                "CREATE OR REPLACE VIEW `" + database + "`.sysobjects AS SELECT * FROM sys.sysobjects",
                "CREATE OR REPLACE FUNCTION `" + database + "`.OBJECT_ID(objectName VARCHAR(400)) RETURNS BIGINT READS SQL DATA "
                    + "RETURN (SELECT id FROM sys.sysobjects WHERE name = REPLACE(REPLACE(SUBSTRING_INDEX(objectName, '.', -1), '[', ''), ']', '') LIMIT 1)",
            };
            for (int attempt = 1; ; attempt++)
            {
                try
                {
                    using (var db = new MySqlConnection(server.ConnectionString))
                    {
                        db.Open();
                        foreach (string sql in setup)
                            using (var cmd = new MySqlCommand(sql, db)) cmd.ExecuteNonQuery();
                    }
                    return;
                }
                catch (MySqlException e) when (attempt < 30 && e.ErrorCode == MySqlErrorCode.UnableToConnectToHost)
                {
                    Thread.Sleep(1000);
                }
            }
        }

        internal static void Log(string text)
        {
            lock (logLock) Console.Error.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") + " " + text);
        }
    }
}

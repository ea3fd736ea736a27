// SQL Server stand-in: what the T-SQL rewriter needs to know of the MariaDB database.
using System;
using System.Collections.Generic;
using MySqlConnector;

namespace SqlServerStandIn
{
    /// <summary>What the rewriter needs to know of the database: the tables' names as stored, by
    /// any case (MariaDB keeps the case of table names and matches it exactly; SQL Server matches
    /// them in any case), and the columns that hold text in every table that has them (so that
    /// "a + b" over them is a concatenation).</summary>
    internal sealed class Schema
    {
        private static readonly object gate = new object();
        private static Schema current;

        public readonly Dictionary<string, string> Tables = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public readonly HashSet<string> TextColumns = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        public readonly Dictionary<string, List<string>> Columns = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);
        public readonly Dictionary<string, Routine> Routines = new Dictionary<string, Routine>(StringComparer.OrdinalIgnoreCase);

        /// <summary>A procedure ("P") or inline table-valued function ("IF") kept as T-SQL (Routines.cs).</summary>
        public sealed class Routine
        {
            public string Kind;
            public List<TSqlRewriter.Parameter> Parameters;
            public string Body;
        }

        public static Schema Get(MySqlConnection db)
        {
            lock (gate)
            {
                if (current != null) return current;
                var schema = new Schema();
                var other = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                using (var cmd = new MySqlCommand("SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE()", db))
                using (var reader = cmd.ExecuteReader())
                    while (reader.Read()) schema.Tables[reader.GetString(0)] = reader.GetString(0);
                using (var cmd = new MySqlCommand("SELECT COLUMN_NAME, DATA_TYPE IN ('char', 'varchar', 'text', 'mediumtext', 'longtext', 'tinytext'), TABLE_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() ORDER BY TABLE_NAME, ORDINAL_POSITION", db))
                using (var reader = cmd.ExecuteReader())
                    while (reader.Read())
                    {
                        (reader.GetInt32(1) == 1 ? schema.TextColumns : other).Add(reader.GetString(0));
                        if (!schema.Columns.TryGetValue(reader.GetString(2), out List<string> columns)) schema.Columns[reader.GetString(2)] = columns = new List<string>();
                        columns.Add(reader.GetString(0));
                    }
                using (var cmd = new MySqlCommand("SELECT name, kind, params, body FROM sys.tsql_routines", db))
                using (var reader = cmd.ExecuteReader())
                    while (reader.Read())
                        schema.Routines[reader.GetString(0)] = new Routine { Kind = reader.GetString(1), Parameters = TSqlRewriter.Params(reader.GetString(2)), Body = reader.GetString(3) };
                schema.TextColumns.ExceptWith(other);
                return current = schema;
            }
        }

        public static void Changed()
        {
            lock (gate) current = null;
        }
    }
}

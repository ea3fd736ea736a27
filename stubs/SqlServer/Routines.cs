// SQL Server stand-in: the T-SQL routines the programs' scripts create and call. A procedure and an
// inline table-valued function are kept as their T-SQL text (sys.tsql_routines): EXEC runs the
// procedure's body with its arguments as parameters, and a call of the function in a FROM clause
// becomes its SELECT as a derived table. A scalar function and a trigger become MariaDB routines:
// their bodies (DECLARE, SET, IF/ELSE, WHILE, BEGIN/END, RETURN and plain statements) are rewritten
// to MariaDB's compound statements, a trigger once per event, with inserted/deleted as the row.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    internal static partial class TSqlRewriter
    {
        private static readonly HashSet<string> StatementWords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "BEGIN", "END", "ELSE", "SET", "IF", "WHILE", "RETURN", "DECLARE", "SELECT", "INSERT", "UPDATE", "DELETE", "BREAK", "EXEC", "EXECUTE", "TRUNCATE",
        };

        private static bool DefinesRoutine(List<Tok> t)
        {
            int i = 0;
            if (!IsWord(At(t, 0), "CREATE") && !IsWord(At(t, 0), "ALTER")) return false;
            i++;
            if (IsWord(At(t, i), "OR") && IsWord(At(t, i + 1), "ALTER")) i += 2;
            Tok kind = At(t, i);
            return IsWord(kind, "PROC") || IsWord(kind, "PROCEDURE") || IsWord(kind, "FUNCTION") || IsWord(kind, "TRIGGER");
        }

        private static Tok At(List<Tok> t, int i) => i >= 0 && i < t.Count ? t[i] : null;

        /// <summary>[dbo].[Name] or Name starting at i: the last part, i moved past it.</summary>
        private static string ObjectName(List<Tok> t, ref int i)
        {
            string name = t[i].Text;
            i++;
            while (IsOp(At(t, i), ".") && At(t, i + 1) != null)
            {
                name = t[i + 1].Text;
                i += 2;
            }
            return name;
        }

        private static Statement DefineRoutine(string sql, List<Tok> t, Schema schema)
        {
            int i = 1;
            if (IsWord(t[i], "OR")) i += 2;
            string kind = t[i++].Upper;
            string name = ObjectName(t, ref i);
            switch (kind)
            {
                case "PROC":
                case "PROCEDURE":
                {
                    int asAt = IndexOfWord(t, i, "AS");
                    if (asAt < 0) throw new FormatException("Incorrect syntax near '" + name + "': AS expected.");
                    string parameters = Text(sql, t, i, asAt).Trim();
                    if (parameters.StartsWith("(") && parameters.EndsWith(")")) parameters = parameters.Substring(1, parameters.Length - 2);
                    return StoreRoutine(name, "P", parameters, sql.Substring(t[asAt].Pos + 2));
                }
                case "FUNCTION":
                {
                    if (!IsOp(At(t, i), "(")) throw new FormatException("Incorrect syntax near '" + name + "': ( expected.");
                    int close = Closing(t, i);
                    string parameters = Text(sql, t, i + 1, close);
                    i = close + 1;
                    if (!IsWord(At(t, i), "RETURNS")) throw new FormatException("Incorrect syntax near '" + name + "': RETURNS expected.");
                    if (IsWord(At(t, i + 1), "TABLE"))
                    {
                        int ret = IndexOfWord(t, i, "RETURN");
                        if (ret < 0) throw new FormatException("Only inline table-valued functions (RETURNS TABLE AS RETURN (SELECT ...)) are supported by the stand-in.");
                        return StoreRoutine(name, "IF", parameters, sql.Substring(t[ret].Pos + 6));
                    }
                    return ScalarFunction(name, Params(parameters), t, i + 1, schema);
                }
                default:
                    return Trigger(name, t, i, schema);
            }
        }

        private static int IndexOfWord(List<Tok> t, int from, string word)
        {
            int depth = 0;
            for (int k = from; k < t.Count; k++)
            {
                if (IsOp(t[k], "(")) depth++;
                else if (IsOp(t[k], ")")) depth--;
                else if (depth == 0 && IsWord(t[k], word)) return k;
            }
            return -1;
        }

        private static int Closing(List<Tok> t, int open)
        {
            int depth = 0;
            for (int k = open; k < t.Count; k++)
            {
                if (IsOp(t[k], "(")) depth++;
                else if (IsOp(t[k], ")") && --depth == 0) return k;
            }
            throw new FormatException("Incorrect syntax: missing ')'.");
        }

        private static string Text(string sql, List<Tok> t, int from, int to) =>
            from >= to ? "" : sql.Substring(t[from].Pos, (to < t.Count ? t[to].Pos : sql.Length) - t[from].Pos);

        private static Statement StoreRoutine(string name, string kind, string parameters, string body)
        {
            var statement = new Statement
            {
                Sql = "REPLACE INTO sys.tsql_routines (name, kind, params, body) VALUES (?, ?, ?, ?)",
                Ddl = true,
            };
            statement.Values.AddRange(new object[] { name, kind, parameters.Trim(), body.Trim() });
            return statement;
        }

        internal sealed class Parameter
        {
            public string Name;        // with the @
            public List<Tok> Type;
            public List<Tok> Default;  // null: none
        }

        /// <summary>"@a int = 1, @b nvarchar(max) OUTPUT" -> the parameters.</summary>
        internal static List<Parameter> Params(string text)
        {
            var result = new List<Parameter>();
            List<Tok> t = Tokenize(text);
            var current = new List<Tok>();
            int depth = 0;
            foreach (Tok tok in t.Concat(new[] { new Tok { Kind = TokenKind.Op, Text = "," } }))
            {
                if (IsOp(tok, "(")) depth++;
                if (IsOp(tok, ")")) depth--;
                if (depth > 0 || !IsOp(tok, ","))
                {
                    current.Add(tok);
                    continue;
                }
                if (current.Count == 0) continue;
                int eq = current.FindIndex(x => IsOp(x, "="));
                var type = current.GetRange(1, (eq < 0 ? current.Count : eq) - 1)
                    .Where(x => !IsWord(x, "AS") && !IsWord(x, "OUTPUT") && !IsWord(x, "OUT") && !IsWord(x, "READONLY")).ToList();
                result.Add(new Parameter
                {
                    Name = current[0].Text,
                    Type = type,
                    Default = eq < 0 ? null : current.GetRange(eq + 1, current.Count - eq - 1).Where(x => !IsWord(x, "OUTPUT") && !IsWord(x, "OUT")).ToList(),
                });
                current = new List<Tok>();
            }
            return result;
        }

        /// <summary>A literal of an EXEC argument or parameter default: a number, a string or NULL.</summary>
        private static object Constant(List<Tok> value, IDictionary<string, object> parameters)
        {
            if (value.Count == 2 && IsOp(value[0], "-") && value[1].Kind == TokenKind.Num) return Negate(Constant(value.GetRange(1, 1), parameters));
            if (value.Count != 1) throw new FormatException("The stand-in takes only constants, parameters and NULL as procedure arguments.");
            Tok v = value[0];
            switch (v.Kind)
            {
                case TokenKind.Str: return v.Text;
                case TokenKind.Num:
                    if (int.TryParse(v.Text, NumberStyles.None, CultureInfo.InvariantCulture, out int n)) return n;
                    if (long.TryParse(v.Text, NumberStyles.None, CultureInfo.InvariantCulture, out long l)) return l;
                    return decimal.Parse(v.Text, NumberStyles.Float, CultureInfo.InvariantCulture);
                case TokenKind.Var:
                    if (parameters != null && parameters.TryGetValue(v.Text, out object p)) return p;
                    throw new FormatException("Must declare the scalar variable \"" + v.Text + "\".");
                case TokenKind.Word:
                    if (IsWord(v, "NULL") || IsWord(v, "DEFAULT")) return null;
                    break;
            }
            throw new FormatException("Incorrect syntax near '" + v.Text + "'.");
        }

        private static object Negate(object value) =>
            value is int i ? -i : value is long l ? -l : (object)(-(decimal)value);

        /// <summary>EXEC [@r =] proc [@p =] value, ...: the procedure's statements, its parameters bound.</summary>
        private static IEnumerable<Statement> Exec(List<Tok> t, IDictionary<string, object> parameters, Schema schema)
        {
            int i = 1;
            if (At(t, i)?.Kind == TokenKind.Var && IsOp(At(t, i + 1), "=")) i += 2; // the return status is always 0
            string name = ObjectName(t, ref i);
            if (!schema.Routines.TryGetValue(name, out Schema.Routine routine) || routine.Kind != "P")
                throw new FormatException("Could not find stored procedure '" + name + "'.");
            var args = new List<List<Tok>> { new List<Tok>() };
            int depth = 0;
            for (; i < t.Count; i++)
            {
                if (IsOp(t[i], "(")) depth++;
                if (IsOp(t[i], ")")) depth--;
                if (depth == 0 && IsOp(t[i], ",")) args.Add(new List<Tok>());
                else if (!IsWord(t[i], "OUTPUT") && !IsWord(t[i], "OUT")) args[args.Count - 1].Add(t[i]);
            }
            var values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            for (int k = 0; k < args.Count; k++)
            {
                List<Tok> arg = args[k];
                if (arg.Count == 0) continue;
                if (arg.Count > 2 && arg[0].Kind == TokenKind.Var && IsOp(arg[1], "="))
                    values[arg[0].Text] = Constant(arg.GetRange(2, arg.Count - 2), parameters);
                else if (k < routine.Parameters.Count)
                    values[routine.Parameters[k].Name] = Constant(arg, parameters);
            }
            return Call(routine, values, schema);
        }

        /// <summary>The statements of a stored procedure, its parameters bound to values by name.</summary>
        internal static List<Statement> Call(Schema.Routine routine, IDictionary<string, object> values, Schema schema)
        {
            var bound = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (Parameter p in routine.Parameters)
                bound[p.Name] = values.TryGetValue(p.Name, out object v) ? v : p.Default != null ? Constant(p.Default, null) : null;
            return Translate(routine.Body, bound, schema);
        }

        /// <summary>[dbo].[F](args) of an inline table-valued function -> (its SELECT, parameters replaced by the arguments).</summary>
        private static void InlineTableFunctions(List<Node> nodes, Schema schema)
        {
            for (int i = 0; i < nodes.Count; i++)
            {
                Node n = nodes[i];
                if (n.Kids != null)
                {
                    InlineTableFunctions(n.Kids, schema);
                    continue;
                }
                if (!IsName(n.Tok) || i + 1 >= nodes.Count || nodes[i + 1].Kids == null) continue;
                if (!schema.Routines.TryGetValue(n.Tok.Text, out Schema.Routine routine) || routine.Kind != "IF") continue;
                int start = i;
                if (i >= 2 && IsOp(nodes[i - 1].Tok, ".") && nodes[i - 2].Tok != null) start = i - 2;
                var args = new List<List<Node>> { new List<Node>() };
                foreach (Node a in nodes[i + 1].Kids)
                {
                    if (IsOp(a.Tok, ",")) args.Add(new List<Node>());
                    else args[args.Count - 1].Add(a);
                }
                var byName = new Dictionary<string, List<Node>>(StringComparer.OrdinalIgnoreCase);
                for (int k = 0; k < routine.Parameters.Count && k < args.Count; k++) byName[routine.Parameters[k].Name] = args[k];
                int pos = 0;
                List<Tok> body = Tokenize(routine.Body);
                List<Node> inlined = Parse(body, ref pos);
                Substitute(inlined, byName);
                InlineTableFunctions(inlined, schema);
                // the body is "(SELECT ...)": one group, which becomes the derived table
                Node table = inlined.Count == 1 && inlined[0].Kids != null ? inlined[0] : new Node { Kids = inlined };
                nodes.RemoveRange(start, i + 2 - start);
                nodes.Insert(start, table);
                i = start;
            }
        }

        private static void Substitute(List<Node> nodes, Dictionary<string, List<Node>> byName)
        {
            for (int i = 0; i < nodes.Count; i++)
            {
                if (nodes[i].Kids != null) Substitute(nodes[i].Kids, byName);
                else if (nodes[i].Tok.Kind == TokenKind.Var && byName.TryGetValue(nodes[i].Tok.Text, out List<Node> arg))
                    nodes[i] = new Node { Kids = arg };
            }
        }

        /// <summary>CREATE TABLE with a rowversion column: MariaDB triggers give it a new, rising value on
        /// every insert and update, as SQL Server does.</summary>
        private static string RowVersionTriggers(List<Node> nodes)
        {
            int group = nodes.FindIndex(n => n.Kids != null);
            if (group < 1 || nodes[group - 1].Tok == null) return "";
            string table = nodes[group - 1].Tok.Text;
            var sb = new StringBuilder();
            List<Node> kids = nodes[group].Kids;
            for (int k = 0; k + 1 < kids.Count; k++)
            {
                bool start = k == 0 || IsOp(kids[k - 1].Tok, ",");
                Tok type = kids[k + 1].Tok;
                if (!start || !IsName(kids[k].Tok) || !(IsWord(type, "ROWVERSION") || IsWord(type, "TIMESTAMP"))) continue;
                string column = kids[k].Tok.Text;
                foreach (string when in new[] { "INSERT", "UPDATE" })
                    sb.Append("; CREATE OR REPLACE TRIGGER `" + table + "__" + column + "_" + when.ToLowerInvariant() + "` BEFORE " + when + " ON `" + table
                        + "` FOR EACH ROW SET NEW.`" + column + "` = UNHEX(LPAD(HEX(UUID_SHORT()), 16, '0'))");
            }
            return sb.ToString();
        }

        // ---- scalar functions and triggers: MariaDB compound statements ----

        private sealed class Body
        {
            public readonly List<string> Declares = new List<string>();
            public readonly Dictionary<string, string> Locals = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            public Schema Schema;
            public string TriggerEvent;   // INSERT, UPDATE, DELETE in a trigger
            public string TriggerTable;
        }

        private static Statement ScalarFunction(string name, List<Parameter> parameters, List<Tok> t, int i, Schema schema)
        {
            var body = new Body { Schema = schema };
            foreach (Parameter p in parameters) body.Locals[p.Name] = "`" + p.Name.Substring(1) + "`";
            string returns = ColumnTypeOf(t.GetRange(i, Math.Min(8, t.Count - i)), out int typeLength);
            i += typeLength;
            if (IsWord(At(t, i), "WITH")) i += 2;
            if (IsWord(At(t, i), "AS")) i++;
            string code = Block(t, ref i, body);
            string sql = "CREATE OR REPLACE FUNCTION `" + name + "`(" + string.Join(", ", parameters.Select(p => body.Locals[p.Name] + " " + ColumnTypeOf(p.Type, out _)))
                + ") RETURNS " + returns + " DETERMINISTIC BEGIN " + string.Concat(body.Declares) + code + " END";
            return new Statement { Sql = sql, Ddl = true };
        }

        private static Statement Trigger(string name, List<Tok> t, int i, Schema schema)
        {
            if (!IsWord(At(t, i), "ON")) throw new FormatException("Incorrect syntax near '" + name + "': ON expected.");
            i++;
            string table = ObjectName(t, ref i);
            if (schema.Tables.TryGetValue(table, out string stored)) table = stored;
            if (IsWord(At(t, i), "AFTER") || IsWord(At(t, i), "FOR")) i++;
            else throw new FormatException("Only AFTER / FOR triggers are supported by the stand-in.");
            var events = new List<string>();
            while (i < t.Count && !IsWord(t[i], "AS"))
            {
                if (t[i].Kind == TokenKind.Word) events.Add(t[i].Upper);
                i++;
            }
            int bodyStart = i + 1;
            var sb = new StringBuilder();
            foreach (string when in events)
            {
                var body = new Body { Schema = schema, TriggerEvent = when, TriggerTable = table };
                int k = bodyStart;
                var code = new StringBuilder();
                while (k < t.Count) code.Append(Block(t, ref k, body));
                if (sb.Length > 0) sb.Append("; ");
                sb.Append("CREATE OR REPLACE TRIGGER `" + name + "_" + when.ToLowerInvariant() + "` AFTER " + when + " ON `" + table + "` FOR EACH ROW BEGIN "
                    + string.Concat(body.Declares) + code + " END");
            }
            return new Statement { Sql = sb.ToString(), Ddl = true };
        }

        /// <summary>A T-SQL type at the start of t as a MariaDB type of a routine parameter or result.</summary>
        private static string ColumnTypeOf(List<Tok> t, out int length)
        {
            length = t.Count > 1 && IsOp(t[1], "(") ? Closing(t, 1) + 1 : 1;
            string size = length > 1 ? string.Concat(t.GetRange(2, length - 3).Select(x => x.Text)) : null;
            switch (t[0].Upper)
            {
                case "NVARCHAR": case "VARCHAR": case "NCHAR": case "CHAR": case "SYSNAME":
                    return size == null || size.Equals("MAX", StringComparison.OrdinalIgnoreCase) ? "LONGTEXT" : "VARCHAR(" + size + ")";
                case "NTEXT": case "TEXT": case "XML": return "LONGTEXT";
                case "BIT": return "TINYINT";
                case "MONEY": return "DECIMAL(19,4)";
                case "FLOAT": return "DOUBLE";
                case "REAL": return "FLOAT";
                case "DATETIME": case "DATETIME2": case "SMALLDATETIME": return "DATETIME(3)";
                case "UNIQUEIDENTIFIER": return "UUID";
                case "VARBINARY": case "IMAGE": return "LONGBLOB";
                default: return t[0].Upper + (size != null ? "(" + size + ")" : "");
            }
        }

        /// <summary>One statement of a routine body at t[i] (a BEGIN ... END block counts as one), rewritten.</summary>
        private static string Block(List<Tok> t, ref int i, Body body)
        {
            Tok first = t[i];
            if (IsOp(first, ";")) { i++; return ""; }
            switch (first.Kind == TokenKind.Word ? first.Upper : "")
            {
                case "BEGIN":
                {
                    i++;
                    var sb = new StringBuilder("BEGIN ");
                    while (i < t.Count && !IsWord(t[i], "END")) sb.Append(Block(t, ref i, body));
                    i++;
                    return sb.Append("END; ").ToString();
                }
                case "WHILE":
                {
                    i++;
                    string condition = Expression(Until(t, ref i, false), body);
                    return "WHILE " + condition + " DO " + Block(t, ref i, body) + "END WHILE; ";
                }
                case "IF":
                {
                    i++;
                    string condition = Expression(Until(t, ref i, false), body);
                    string then = Block(t, ref i, body);
                    while (i < t.Count && IsOp(t[i], ";")) i++;
                    string otherwise = "";
                    if (i < t.Count && IsWord(t[i], "ELSE"))
                    {
                        i++;
                        otherwise = "ELSE " + Block(t, ref i, body);
                    }
                    return "IF " + condition + " THEN " + then + otherwise + "END IF; ";
                }
                case "RETURN":
                    i++;
                    return "RETURN " + Expression(Until(t, ref i, false), body) + "; ";
                case "DECLARE":
                {
                    i++;
                    List<Tok> declaration = Until(t, ref i, false);
                    var sb = new StringBuilder();
                    foreach (Parameter p in Params(string.Join(" ", declaration.Select(Source))))
                    {
                        string local = "`" + p.Name.Substring(1) + "`";
                        body.Locals[p.Name] = local;
                        body.Declares.Add("DECLARE " + local + " " + ColumnTypeOf(p.Type, out _) + "; ");
                        if (p.Default != null) sb.Append("SET " + local + " = " + Expression(p.Default, body) + "; ");
                    }
                    return sb.ToString();
                }
                case "SET":
                    if (At(t, i + 1)?.Kind != TokenKind.Var)
                    {
                        i++;
                        Until(t, ref i, false); // SET NOCOUNT ON and other options
                        return "";
                    }
                    break;
                case "BREAK":
                    throw new FormatException("BREAK is not supported by the stand-in.");
            }
            List<Tok> statement = Until(t, ref i, true);
            if (IsWord(statement[0], "SET"))
            {
                Tok v = statement[1];
                string target = body.Locals.TryGetValue(v.Text, out string local) ? local : v.Text;
                return "SET " + target + " = " + Expression(statement.GetRange(3, statement.Count - 3), body) + "; ";
            }
            Statement translated = TranslateStatement(RowTables(statement, body), null, body.Schema, null, body.Locals);
            if (translated.Sql == null) return "";
            return translated.Sql + "; ";
        }

        private static string Source(Tok t) =>
            t.Kind == TokenKind.Str ? "'" + t.Text.Replace("'", "''") + "'" : t.Kind == TokenKind.Ident ? "[" + t.Text + "]" : t.Text;

        /// <summary>The tokens of one statement (or, without <paramref name="statement"/>, of one condition or
        /// expression): up to the next word at depth 0 that starts a statement.</summary>
        private static List<Tok> Until(List<Tok> t, ref int i, bool statement)
        {
            var result = new List<Tok>();
            var topWords = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            int depth = 0, cases = 0;
            while (i < t.Count)
            {
                Tok x = t[i];
                if (depth == 0 && IsOp(x, ";")) { i++; break; }
                if (depth == 0 && x.Kind == TokenKind.Word && result.Count > 0 && cases == 0 && StatementWords.Contains(x.Text))
                {
                    bool always = IsWord(x, "END") || IsWord(x, "ELSE") || IsWord(x, "BEGIN") || IsWord(x, "IF") || IsWord(x, "WHILE")
                        || IsWord(x, "RETURN") || IsWord(x, "DECLARE") || IsWord(x, "BREAK");
                    if (always || !statement || StartsStatement(result, topWords, x)) break;
                }
                if (IsOp(x, "(")) depth++;
                else if (IsOp(x, ")")) depth--;
                else if (IsWord(x, "CASE")) cases++;
                else if (IsWord(x, "END") && cases > 0) cases--;
                if (depth == 0 && x.Kind == TokenKind.Word) topWords.Add(x.Text);
                result.Add(x);
                i++;
            }
            return result;
        }

        private static string Expression(List<Tok> tokens, Body body)
        {
            // translated as the expression of a SELECT, then the SELECT taken off again
            // (in parentheses, so that "@a = 1" stays a comparison)
            var select = new List<Tok> { new Tok { Kind = TokenKind.Word, Text = "SELECT" }, new Tok { Kind = TokenKind.Op, Text = "(" } };
            select.AddRange(RowTables(tokens, body));
            select.Add(new Tok { Kind = TokenKind.Op, Text = ")" });
            string sql = TranslateStatement(select, null, body.Schema, null, body.Locals).Sql;
            return sql.Substring("SELECT".Length).Trim();
        }

        /// <summary>In a trigger, inserted and deleted are the row before and after the change: a derived
        /// table of NEW.* / OLD.*, or no row when the event has none.</summary>
        private static List<Tok> RowTables(List<Tok> tokens, Body body)
        {
            if (body.TriggerEvent == null) return tokens;
            var result = new List<Tok>();
            for (int k = 0; k < tokens.Count; k++)
            {
                Tok x = tokens[k];
                bool tablePosition = k > 0 && (IsWord(tokens[k - 1], "FROM") || IsWord(tokens[k - 1], "JOIN"));
                if (!tablePosition || !(IsWord(x, "inserted") || IsWord(x, "deleted")))
                {
                    result.Add(x);
                    continue;
                }
                bool inserted = IsWord(x, "inserted");
                bool has = inserted ? body.TriggerEvent != "DELETE" : body.TriggerEvent != "INSERT";
                string row = inserted ? "NEW" : "OLD";
                body.Schema.Columns.TryGetValue(body.TriggerTable, out List<string> all);
                // only the columns the statement names (MariaDB does not take the whole row of a wide table here)
                var named = new HashSet<string>(tokens.Where(n => n.Kind == TokenKind.Word || n.Kind == TokenKind.Ident).Select(n => n.Text), StringComparer.OrdinalIgnoreCase);
                List<string> columns = (all ?? new List<string>()).Where(named.Contains).ToList();
                if (columns.Count == 0 && all != null) columns.Add(all[0]);
                string select = "(SELECT " + string.Join(", ", columns.Select(c => (has ? row + ".`" + c + "`" : "NULL") + " AS `" + c + "`"))
                    + (has ? ")" : " FROM DUAL WHERE 1 = 0)");
                result.AddRange(Tokenize(select));
                bool aliased = k + 1 < tokens.Count && (IsWord(tokens[k + 1], "AS") || (IsName(tokens[k + 1]) && !StatementWords.Contains(tokens[k + 1].Text)
                    && !new[] { "WHERE", "INNER", "LEFT", "RIGHT", "JOIN", "ON", "GROUP", "ORDER", "UNION", "CROSS", "FULL" }.Contains(tokens[k + 1].Upper)));
                if (!aliased)
                {
                    result.Add(new Tok { Kind = TokenKind.Word, Text = "AS" });
                    result.Add(new Tok { Kind = TokenKind.Ident, Text = x.Text });
                }
            }
            return result;
        }
    }
}

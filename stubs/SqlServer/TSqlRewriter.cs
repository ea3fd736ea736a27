// SQL Server stand-in: turns a T-SQL batch into MariaDB statements. It splits the batch into
// statements and rewrites only what MariaDB lacks or reads differently: [names], N'' and US date
// literals, TOP, string '+', GETDATE(), ISNULL, LEN, CHARINDEX, CONVERT/CAST types, DATEADD/DATEDIFF/
// DATEPART, SCOPE_IDENTITY()/@@IDENTITY, NEWID(), IIF, SET options, BEGIN/COMMIT/ROLLBACK TRAN,
// DECLARE @v, DECLARE @t TABLE (a temporary table), SELECT @v = ..., UPDATE ... FROM, table hints, PATINDEX,
// STUFF, DATENAME, ISNUMERIC, DBCC CHECKIDENT, OUTER APPLY (SELECT TOP (1) ...) and the basic T-SQL
// column types of CREATE/ALTER TABLE (rowversion too). Parameters (@name) become positional ? markers
// with their values. Procedures, functions and triggers: Routines.cs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    internal sealed class Statement
    {
        public string Sql;          // MariaDB text, null for a directive the stand-in keeps itself
        public string Directive;    // "NOCOUNT ON", "FMTONLY OFF", ... or "" for an ignored SET option
        public byte CurCmd;         // TDS DONE CurCmd: 0xC1 select, 0xC3 insert, 0xC4 delete, 0xC5 update
        public bool Discard;        // SELECT @v = ...: assigns variables, returns no rows in T-SQL
        public bool Ddl;            // CREATE/ALTER/DROP: the table names may have changed
        public List<object> Values = new List<object>();
    }

    internal static partial class TSqlRewriter
    {
        internal enum TokenKind { Word, Ident, Str, Num, Var, SysVar, Op }

        internal sealed class Tok
        {
            public TokenKind Kind;
            public string Text; // Word/Num/Op as written; Ident and Str unquoted; Var/SysVar with the @
            public int Pos;     // where it starts in the batch
            public string Upper => Text.ToUpperInvariant();
        }

        private sealed class Node
        {
            public Tok Tok;          // a token, or
            public List<Node> Kids;  // a parenthesised group
        }

        private const string IdentityExpression = "CAST(LAST_INSERT_ID() AS DECIMAL(38,0))";

        // Words that end an operand of '+' (and are never a function call when a group follows).
        private static readonly HashSet<string> Keywords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "AS", "ON", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER",
            "FULL", "CROSS", "GROUP", "ORDER", "BY", "HAVING", "UNION", "ALL", "DISTINCT", "INTO", "VALUES", "SET",
            "UPDATE", "DELETE", "INSERT", "IN", "IS", "LIKE", "BETWEEN", "EXISTS", "WHEN", "THEN", "ELSE", "END",
            "CASE", "ASC", "DESC", "TOP", "WITH", "COLLATE", "ESCAPE", "OVER", "PARTITION", "CREATE", "ALTER",
            "DROP", "TABLE", "INDEX", "ADD", "COLUMN", "CONSTRAINT", "PRIMARY", "KEY", "FOREIGN", "REFERENCES",
            "DEFAULT", "CHECK", "UNIQUE", "INCLUDE", "RETURN", "IF", "WHILE", "BEGIN", "COMMIT", "ROLLBACK", "DECLARE",
            "EXEC", "EXECUTE", "LIMIT", "OFFSET", "USING", "OUTPUT", "ROWS", "FETCH",
        };

        private static readonly HashSet<string> StringFunctions = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "LTRIM", "RTRIM", "TRIM", "UPPER", "LOWER", "LEFT", "RIGHT", "SUBSTRING", "REPLACE", "STR", "CHAR",
            "NCHAR", "SPACE", "REPLICATE", "CONCAT", "FORMAT", "STUFF", "REVERSE",
        };

        private static readonly HashSet<string> TableHints = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "NOLOCK", "READUNCOMMITTED", "READCOMMITTED", "ROWLOCK", "PAGLOCK", "TABLOCK", "TABLOCKX", "UPDLOCK",
            "HOLDLOCK", "XLOCK", "READPAST", "SERIALIZABLE", "REPEATABLEREAD", "NOWAIT",
        };

        /// <summary>Splits and rewrites a batch; parameters (may be null) are the sp_executesql values by name.</summary>
        public static List<Statement> Translate(string sql, IDictionary<string, object> parameters, Schema schema)
        {
            var statements = new List<Statement>();
            List<Tok> tokens = Tokenize(sql);
            // CREATE PROCEDURE / FUNCTION / TRIGGER take the whole batch (Routines.cs)
            if (DefinesRoutine(tokens))
            {
                statements.Add(DefineRoutine(sql, tokens, schema));
                return statements;
            }
            var tableVariables = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (List<Tok> part in Split(tokens))
            {
                if (IsWord(part[0], "EXEC") || IsWord(part[0], "EXECUTE"))
                {
                    statements.AddRange(Exec(part, parameters, schema));
                    continue;
                }
                statements.Add(TranslateStatement(part, parameters, schema, tableVariables, null));
            }
            return statements;
        }

        private static Statement TranslateStatement(List<Tok> part, IDictionary<string, object> parameters, Schema schema,
            HashSet<string> tableVariables, IDictionary<string, string> locals)
        {
            int pos = 0;
            List<Node> nodes = Parse(part, ref pos);
            if (pos < part.Count) throw new FormatException("Incorrect syntax near ')'.");
            InlineTableFunctions(nodes, schema);
            InlineOuterApply(nodes);
            FoldNames(nodes, schema.Tables);
            return new Translator(parameters, schema.TextColumns, tableVariables, locals, schema.Tables).Statement(nodes);
        }

        // ---- tokens ----

        private static List<Tok> Tokenize(string s)
        {
            var list = new List<Tok>();
            int i = 0;
            while (i < s.Length)
            {
                char c = s[i];
                char next = i + 1 < s.Length ? s[i + 1] : '\0';
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && next == '-')
                {
                    while (i < s.Length && s[i] != '\n') i++;
                    continue;
                }
                if (c == '/' && next == '*')
                {
                    int end = s.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    i = end < 0 ? s.Length : end + 2;
                    continue;
                }
                if ((c == 'N' || c == 'n') && next == '\'')
                {
                    i++;
                    c = '\'';
                }
                if (c == '\'' || c == '[' || c == '"' || c == '`')
                {
                    char close = c == '[' ? ']' : c;
                    var text = new StringBuilder();
                    int j = i + 1;
                    while (true)
                    {
                        if (j >= s.Length) throw new FormatException("Unclosed quotation mark after the character string '" + text + "'.");
                        if (s[j] == close)
                        {
                            if (j + 1 < s.Length && s[j + 1] == close) { text.Append(close); j += 2; continue; }
                            break;
                        }
                        text.Append(s[j++]);
                    }
                    list.Add(new Tok { Kind = c == '\'' ? TokenKind.Str : TokenKind.Ident, Text = text.ToString(), Pos = i });
                    i = j + 1;
                    continue;
                }
                if (c == '@')
                {
                    int j = i + 1;
                    if (j < s.Length && s[j] == '@') j++;
                    while (j < s.Length && IsWordChar(s[j])) j++;
                    list.Add(new Tok { Kind = s.Length > i + 1 && s[i + 1] == '@' ? TokenKind.SysVar : TokenKind.Var, Text = s.Substring(i, j - i), Pos = i });
                    i = j;
                    continue;
                }
                if (char.IsDigit(c) || (c == '.' && char.IsDigit(next)))
                {
                    int j = i;
                    if (c == '0' && (next == 'x' || next == 'X'))
                    {
                        j += 2;
                        while (j < s.Length && Uri.IsHexDigit(s[j])) j++;
                    }
                    else
                    {
                        while (j < s.Length && (char.IsDigit(s[j]) || s[j] == '.')) j++;
                        if (j < s.Length && (s[j] == 'e' || s[j] == 'E') && j + 1 < s.Length && (char.IsDigit(s[j + 1]) || s[j + 1] == '-' || s[j + 1] == '+'))
                        {
                            j += 2;
                            while (j < s.Length && char.IsDigit(s[j])) j++;
                        }
                    }
                    list.Add(new Tok { Kind = TokenKind.Num, Text = s.Substring(i, j - i), Pos = i });
                    i = j;
                    continue;
                }
                if (IsWordChar(c))
                {
                    int j = i;
                    while (j < s.Length && IsWordChar(s[j])) j++;
                    list.Add(new Tok { Kind = TokenKind.Word, Text = s.Substring(i, j - i), Pos = i });
                    i = j;
                    continue;
                }
                string two = s.Substring(i, Math.Min(2, s.Length - i));
                if (two == "<>" || two == "!=" || two == ">=" || two == "<=" || two == "!<" || two == "!>")
                {
                    list.Add(new Tok { Kind = TokenKind.Op, Text = two == "!<" ? ">=" : two == "!>" ? "<=" : two, Pos = i });
                    i += 2;
                    continue;
                }
                list.Add(new Tok { Kind = TokenKind.Op, Text = c.ToString(), Pos = i });
                i++;
            }
            return list;
        }

        private static bool IsWordChar(char c) => char.IsLetterOrDigit(c) || c == '_' || c == '#' || c == '$';

        private static bool IsOp(Tok t, string op) => t != null && t.Kind == TokenKind.Op && t.Text == op;

        private static bool IsWord(Tok t, string word) => t != null && t.Kind == TokenKind.Word && string.Equals(t.Text, word, StringComparison.OrdinalIgnoreCase);

        // ---- statements ----

        /// <summary>Splits at ';' and where a keyword at paren depth 0 starts a new statement
        /// (T-SQL needs no separator: "INSERT ... VALUES (...) SELECT SCOPE_IDENTITY()").</summary>
        private static List<List<Tok>> Split(List<Tok> tokens)
        {
            var result = new List<List<Tok>>();
            var current = new List<Tok>();
            var topWords = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            int depth = 0;
            foreach (Tok t in tokens)
            {
                if (IsOp(t, "(")) depth++;
                else if (IsOp(t, ")")) depth--;
                if (depth == 0 && IsOp(t, ";"))
                {
                    if (current.Count > 0) result.Add(current);
                    current = new List<Tok>();
                    topWords.Clear();
                    continue;
                }
                if (depth == 0 && t.Kind == TokenKind.Word && current.Count > 0 && StartsStatement(current, topWords, t))
                {
                    result.Add(current);
                    current = new List<Tok>();
                    topWords.Clear();
                }
                if (depth == 0 && t.Kind == TokenKind.Word) topWords.Add(t.Text);
                current.Add(t);
            }
            if (current.Count > 0) result.Add(current);
            return result;
        }

        private static bool StartsStatement(List<Tok> current, HashSet<string> topWords, Tok t)
        {
            string first = current[0].Kind == TokenKind.Word ? current[0].Upper : "";
            Tok prev = current[current.Count - 1];
            string p = prev.Kind == TokenKind.Word ? prev.Upper : prev.Text;
            switch (t.Upper)
            {
                case "SELECT":
                    if (p == "UNION" || p == "ALL" || p == "EXCEPT" || p == "INTERSECT" || p == "(") return false;
                    if (first == "INSERT") return topWords.Contains("VALUES") || topWords.Contains("SELECT");
                    if (first == "WITH" || first == "CREATE") return topWords.Contains("SELECT");
                    return first != "IF" && first != "WHILE";
                case "IF": case "WHILE":
                    return first != "DROP" && first != "CREATE" && first != "ALTER"; // DROP TABLE IF EXISTS
                case "INSERT": case "UPDATE": case "DELETE": case "MERGE": case "TRUNCATE": case "EXEC": case "EXECUTE":
                case "DECLARE": case "PRINT": case "BEGIN": case "COMMIT": case "ROLLBACK": case "SAVE": case "CREATE":
                case "USE": case "DBCC":
                    return p != "ON" && p != "FOR" && p != "OF" && p != "INSTEAD" && p != "AFTER" && p != "," && first != "GRANT";
                case "SET":
                    return first != "UPDATE" && first != "ALTER" && p != "DELETE" && p != "UPDATE";
                case "ALTER": case "DROP":
                    return first != "ALTER";
            }
            return false;
        }

        private static List<Node> Parse(List<Tok> tokens, ref int i)
        {
            var list = new List<Node>();
            while (i < tokens.Count)
            {
                Tok t = tokens[i];
                if (IsOp(t, ")")) return list;
                i++;
                if (IsOp(t, "("))
                {
                    list.Add(new Node { Kids = Parse(tokens, ref i) });
                    if (i >= tokens.Count) throw new FormatException("Incorrect syntax: missing ')'.");
                    i++;
                    continue;
                }
                list.Add(new Node { Tok = t });
            }
            return list;
        }

        /// <summary>OUTER APPLY (SELECT TOP (1) x AS [a], t.b ... FROM ... WHERE ...) AS [r], which MariaDB lacks
        /// (LINQ to SQL writes it for FirstOrDefault inside a projection): each r.a the statement reads becomes
        /// the scalar subquery (SELECT TOP (1) x FROM ... WHERE ...), NULL where no row matches, as the apply gives.</summary>
        private static void InlineOuterApply(List<Node> nodes)
        {
            foreach (Node n in nodes) if (n.Kids != null) InlineOuterApply(n.Kids);
            for (int i = 0; i + 3 < nodes.Count; i++)
            {
                if (!IsWord(nodes[i].Tok, "OUTER") || !IsWord(nodes[i + 1].Tok, "APPLY") || nodes[i + 2].Kids == null) continue;
                List<Node> sub = nodes[i + 2].Kids;
                int from = sub.FindIndex(n => IsWord(n.Tok, "FROM"));
                int end = IsWord(nodes[i + 3].Tok, "AS") ? i + 4 : i + 3;
                if (sub.Count < 4 || !IsWord(sub[0].Tok, "SELECT") || !IsWord(sub[1].Tok, "TOP") || sub[2].Kids == null
                    || from < 4 || end >= nodes.Count || !IsName(nodes[end].Tok)) continue;
                // the select list by column name: "expr AS [name]" or "[t].[name]"
                var columns = new Dictionary<string, List<Node>>(StringComparer.OrdinalIgnoreCase);
                var item = new List<Node>();
                for (int k = 3; k <= from; k++)
                {
                    if (k < from && !IsOp(sub[k].Tok, ",")) { item.Add(sub[k]); continue; }
                    int last = item.Count - 1;
                    if (last >= 0 && IsName(item[last].Tok))
                        columns[item[last].Tok.Text] = last >= 1 && IsWord(item[last - 1].Tok, "AS") ? item.GetRange(0, last - 1) : item;
                    item = new List<Node>();
                }
                string alias = nodes[end].Tok.Text;
                nodes.RemoveRange(i, end + 1 - i);
                ReplaceApplied(nodes, alias, columns, sub.GetRange(0, 3), sub.GetRange(from, sub.Count - from));
                i--;
            }
        }

        private static void ReplaceApplied(List<Node> nodes, string alias, Dictionary<string, List<Node>> columns, List<Node> top, List<Node> from)
        {
            for (int i = 0; i < nodes.Count; i++)
            {
                if (nodes[i].Kids != null) { ReplaceApplied(nodes[i].Kids, alias, columns, top, from); continue; }
                if (i + 2 >= nodes.Count || !IsName(nodes[i].Tok) || !string.Equals(nodes[i].Tok.Text, alias, StringComparison.OrdinalIgnoreCase)
                    || !IsOp(nodes[i + 1].Tok, ".") || nodes[i + 2].Tok == null || !columns.TryGetValue(nodes[i + 2].Tok.Text, out List<Node> expr)) continue;
                string name = nodes[i + 2].Tok.Text;
                var query = new List<Node>();
                query.AddRange(Clone(top));
                query.AddRange(Clone(expr));
                query.AddRange(Clone(from));
                nodes.RemoveRange(i, 3);
                nodes.Insert(i, new Node { Kids = query });
                // a whole item of a select list keeps its column name
                Tok next = i + 1 < nodes.Count ? nodes[i + 1].Tok : null;
                int clause = nodes.FindLastIndex(i, n => n.Tok != null && n.Tok.Kind == TokenKind.Word
                    && new[] { "SELECT", "FROM", "WHERE", "ORDER", "GROUP", "HAVING", "ON" }.Contains(n.Tok.Upper));
                if (clause >= 0 && nodes[clause].Tok.Upper == "SELECT" && (next == null || IsOp(next, ",") || IsWord(next, "FROM")))
                {
                    nodes.Insert(i + 1, new Node { Tok = new Tok { Kind = TokenKind.Word, Text = "AS" } });
                    nodes.Insert(i + 2, new Node { Tok = new Tok { Kind = TokenKind.Ident, Text = name } });
                }
            }
        }

        private static List<Node> Clone(List<Node> nodes) =>
            nodes.Select(n => n.Kids != null ? new Node { Kids = Clone(n.Kids) } : new Node { Tok = new Tok { Kind = n.Tok.Kind, Text = n.Tok.Text, Pos = n.Tok.Pos } }).ToList();

        /// <summary>Writes table names and aliases in one case: the stored case of the table, the case
        /// in which the statement defines the alias ("FROM tblProject P ... WHERE p.fldProjectID").</summary>
        private static void FoldNames(List<Node> nodes, IDictionary<string, string> tables)
        {
            var aliases = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            CollectAliases(nodes, tables, aliases);
            Rename(nodes, tables, aliases);
        }

        private static bool IsName(Tok t) => t != null && (t.Kind == TokenKind.Ident || (t.Kind == TokenKind.Word && !Keywords.Contains(t.Text)));

        private static void CollectAliases(List<Node> nodes, IDictionary<string, string> tables, Dictionary<string, string> aliases)
        {
            for (int i = 0; i < nodes.Count; i++)
            {
                Node n = nodes[i];
                if (n.Kids != null) CollectAliases(n.Kids, tables, aliases);
                if (n.Kids == null && !(IsName(n.Tok) && tables.ContainsKey(n.Tok.Text))) continue;
                int j = i + 1;
                if (j < nodes.Count && IsWord(nodes[j].Tok, "AS")) j++;
                if (j < nodes.Count && IsName(nodes[j].Tok) && !aliases.ContainsKey(nodes[j].Tok.Text) && !(j + 1 < nodes.Count && nodes[j + 1].Kids != null))
                    aliases[nodes[j].Tok.Text] = nodes[j].Tok.Text;
            }
        }

        private static void Rename(List<Node> nodes, IDictionary<string, string> tables, Dictionary<string, string> aliases)
        {
            foreach (Node n in nodes)
            {
                if (n.Kids != null) Rename(n.Kids, tables, aliases);
                else if (IsName(n.Tok))
                {
                    if (aliases.TryGetValue(n.Tok.Text, out string alias)) n.Tok.Text = alias;
                    else if (tables.TryGetValue(n.Tok.Text, out string table)) n.Tok.Text = table;
                }
            }
        }

        // ---- rewriting ----

        private enum PieceType { Term, Glue, Plus, Sep }

        private sealed class Piece
        {
            public PieceType Type;
            public string Text;
            public bool Stringy;
        }

        private sealed class Translator
        {
            private readonly IDictionary<string, object> parameters;
            private readonly HashSet<string> textColumns;
            private readonly HashSet<string> tableVariables;       // DECLARE @t TABLE: temporary tables of this batch
            private readonly IDictionary<string, string> locals;   // in a function body: @name -> MariaDB local
            private readonly IDictionary<string, string> tables;   // stored table names by any case
            private readonly List<object> found = new List<object>();
            private bool ddl;

            public Translator(IDictionary<string, object> parameters, HashSet<string> textColumns,
                HashSet<string> tableVariables = null, IDictionary<string, string> locals = null, IDictionary<string, string> tables = null)
            {
                this.tables = tables;
                this.parameters = parameters;
                this.textColumns = textColumns;
                this.tableVariables = tableVariables ?? new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                this.locals = locals;
            }

            public Statement Statement(List<Node> nodes)
            {
                string first = WordAt(nodes, 0), second = WordAt(nodes, 1);
                switch (first)
                {
                    case "SET":
                        if (second == "NOCOUNT" || second == "FMTONLY") return new Statement { Directive = second + " " + WordAt(nodes, 2) };
                        if (nodes.Count > 1 && nodes[1].Tok?.Kind == TokenKind.Var) break;
                        if (second == "TRANSACTION" && WordAt(nodes, 4) != "SNAPSHOT") break;
                        return new Statement { Directive = "" }; // ANSI_NULLS, IDENTITY_INSERT, XACT_ABORT, DATEFORMAT ...
                    case "BEGIN":
                        if (second == "TRAN" || second == "TRANSACTION") return Finish("START TRANSACTION", 0);
                        break;
                    case "COMMIT":
                        return Finish("COMMIT", 0);
                    case "DBCC":
                        // CHECKIDENT (table, RESEED, n): an emptied table counts from n again (MariaDB keeps the next
                        // value above the rows still there); other DBCC commands are not run
                        if (second == "CHECKIDENT" && nodes.Count > 2 && nodes[2].Kids != null)
                        {
                            List<List<Node>> args = SplitArgs(nodes[2].Kids);
                            if (args.Count == 3 && args[0].Count == 1 && args[2].Count == 1 && IsIdentOrWord(args[1][0].Tok, "RESEED"))
                            {
                                string table = args[0][0].Tok.Text;
                                table = table.Substring(table.LastIndexOf('.') + 1).Trim('[', ']');
                                if (tables != null && tables.TryGetValue(table, out string stored)) table = stored;
                                Statement reseed = Finish("ALTER TABLE `" + table + "` AUTO_INCREMENT = " + long.Parse(args[2][0].Tok.Text), 0);
                                reseed.Ddl = true;
                                return reseed;
                            }
                        }
                        return new Statement { Directive = "" };
                    case "ROLLBACK":
                        return Finish("ROLLBACK", 0);
                    case "DECLARE":
                        if (nodes.Count == 4 && nodes[1].Tok?.Kind == TokenKind.Var && IsWord(nodes[2].Tok, "TABLE") && nodes[3].Kids != null)
                        {
                            // a table variable: a temporary table of this connection, made anew by each batch
                            string name = "`" + nodes[1].Tok.Text + "`";
                            tableVariables.Add(nodes[1].Tok.Text);
                            ddl = true;
                            return Finish("DROP TEMPORARY TABLE IF EXISTS " + name + "; CREATE TEMPORARY TABLE " + name + " (" + Emit(nodes[3].Kids) + ")", 0);
                        }
                        return Finish(Declare(nodes), 0);
                    case "CREATE":
                        if (nodes.Any(n => IsWord(n.Tok, "STATISTICS"))) return new Statement { Directive = "" };
                        ddl = true;
                        break;
                    case "ALTER":
                        ddl = true;
                        break;
                    case "DROP":
                    case "TRUNCATE":
                        Statement drop = Finish(Emit(nodes), 0);
                        drop.Ddl = true;
                        return drop;
                    case "UPDATE":
                        nodes = UpdateFrom(nodes);
                        break;
                    case "INSERT":
                        for (int i = 0; i + 1 < nodes.Count; i++)
                        {
                            if (IsWord(nodes[i].Tok, "DEFAULT") && IsWord(nodes[i + 1].Tok, "VALUES"))
                            {
                                nodes[i] = new Node { Kids = new List<Node>() };
                                nodes[i + 1] = new Node { Tok = new Tok { Kind = TokenKind.Word, Text = "VALUES ()" } };
                            }
                        }
                        break;
                    case "SELECT":
                        // SELECT @v = expr  ->  SELECT @v := expr, rows not sent
                        bool assigns = false;
                        for (int i = 1; i + 1 < nodes.Count; i++)
                        {
                            if (nodes[i].Tok?.Kind == TokenKind.Var && !IsParameter(nodes[i].Tok.Text) && IsOp(nodes[i + 1].Tok, "=")
                                && (IsWord(nodes[i - 1].Tok, "SELECT") || IsOp(nodes[i - 1].Tok, ",")))
                            {
                                nodes[i + 1] = new Node { Tok = new Tok { Kind = TokenKind.Op, Text = ":=" } };
                                assigns = true;
                            }
                        }
                        if (assigns)
                        {
                            Statement assignment = Finish(Emit(nodes), 0);
                            assignment.Discard = true;
                            return assignment;
                        }
                        break;
                }
                string rowVersionTriggers = first == "CREATE" && second == "TABLE" ? RowVersionTriggers(nodes) : "";
                byte cmd = 0;
                switch (first)
                {
                    case "SELECT": case "WITH": cmd = 0xC1; break;
                    case "INSERT": cmd = 0xC3; break;
                    case "DELETE": cmd = 0xC4; break;
                    case "UPDATE": cmd = 0xC5; break;
                }
                Statement result = Finish(Emit(nodes) + rowVersionTriggers, cmd);
                result.Ddl = ddl;
                return result;
            }

            private Statement Finish(string text, byte cmd)
            {
                // Parameter markers were written as \u0001index\u0002 so that rewrites may reorder
                // arguments; now they become '?' in text order, with their values in the same order.
                var statement = new Statement { CurCmd = cmd };
                statement.Sql = Regex.Replace(text, "\u0001(\\d+)\u0002", match =>
                {
                    statement.Values.Add(found[int.Parse(match.Groups[1].Value)]);
                    return "?";
                });
                return statement;
            }

            private bool IsParameter(string name) => parameters != null && parameters.ContainsKey(name);

            private static string WordAt(List<Node> nodes, int i) =>
                i < nodes.Count && nodes[i].Tok != null && nodes[i].Tok.Kind == TokenKind.Word ? nodes[i].Tok.Upper : "";

            /// <summary>DECLARE @a int = 1, @b nvarchar(10)  ->  SET @a = 1, @b = CAST(NULL AS CHAR)</summary>
            private string Declare(List<Node> nodes)
            {
                var parts = new List<string>();
                foreach (List<Node> item in SplitArgs(nodes.GetRange(1, nodes.Count - 1)))
                {
                    if (item.Count == 0 || item[0].Tok?.Kind != TokenKind.Var) throw new FormatException("DECLARE of a table or cursor is not supported by the stand-in.");
                    int eq = item.FindIndex(n => IsOp(n.Tok, "="));
                    // a typed NULL: MariaDB would type a variable that starts as plain NULL as binary
                    List<Node> type = item.GetRange(1, (eq < 0 ? item.Count : eq) - 1);
                    if (type.Count > 0 && IsWord(type[0].Tok, "AS")) type.RemoveAt(0);
                    parts.Add(item[0].Tok.Text + " = " + (eq < 0 ? "CAST(NULL AS " + CastType(type) + ")" : Emit(item.GetRange(eq + 1, item.Count - eq - 1))));
                }
                return "SET " + string.Join(", ", parts);
            }

            /// <summary>UPDATE t SET a = x FROM t JOIN u ... WHERE ...  ->  UPDATE t JOIN u ... SET t.a = x WHERE ...</summary>
            private static List<Node> UpdateFrom(List<Node> nodes)
            {
                int set = nodes.FindIndex(n => IsWord(n.Tok, "SET"));
                int from = nodes.FindIndex(n => IsWord(n.Tok, "FROM"));
                if (set < 0 || from < set) return nodes;
                int where = nodes.FindIndex(from, n => IsWord(n.Tok, "WHERE"));
                if (where < 0) where = nodes.Count;
                List<Node> target = nodes.GetRange(1, set - 1);
                List<Node> sources = nodes.GetRange(from + 1, where - from - 1);
                string targetName = target.Count == 1 && target[0].Tok != null ? target[0].Tok.Text : null;
                bool targetInSources = targetName != null && sources.Any(n => n.Tok != null && (n.Tok.Kind == TokenKind.Word || n.Tok.Kind == TokenKind.Ident)
                    && string.Equals(n.Tok.Text, targetName, StringComparison.OrdinalIgnoreCase));
                var result = new List<Node> { nodes[0] };
                if (!targetInSources)
                {
                    result.AddRange(target);
                    result.Add(new Node { Tok = new Tok { Kind = TokenKind.Op, Text = "," } });
                }
                result.AddRange(sources);
                result.Add(nodes[set]);
                bool assignmentStart = true;
                for (int i = set + 1; i < from; i++)
                {
                    Node n = nodes[i];
                    // an unqualified column on the left of '=' is the target's
                    if (assignmentStart && targetName != null && n.Tok != null && (n.Tok.Kind == TokenKind.Word || n.Tok.Kind == TokenKind.Ident)
                        && i + 1 < from && IsOp(nodes[i + 1].Tok, "="))
                    {
                        result.Add(new Node { Tok = new Tok { Kind = TokenKind.Ident, Text = targetName } });
                        result.Add(new Node { Tok = new Tok { Kind = TokenKind.Op, Text = "." } });
                    }
                    assignmentStart = IsOp(n.Tok, ",");
                    result.Add(n);
                }
                result.AddRange(nodes.GetRange(where, nodes.Count - where));
                return result;
            }

            private string Emit(List<Node> nodes)
            {
                var pieces = new List<Piece>();
                string limit = null;
                for (int i = 0; i < nodes.Count; i++)
                {
                    Node n = nodes[i];
                    Node next = i + 1 < nodes.Count ? nodes[i + 1] : null;
                    if (n.Kids != null)
                    {
                        pieces.Add(new Piece { Type = PieceType.Term, Text = "(" + Emit(n.Kids) + ")", Stringy = IsStringy(n.Kids, 0) && n.Kids.Count <= 2 });
                        continue;
                    }
                    Tok t = n.Tok;
                    switch (t.Kind)
                    {
                        case TokenKind.Word:
                        {
                            string u = t.Upper;
                            if ((u == "SELECT" || u == "UPDATE" || u == "DELETE" || u == "DISTINCT") && IsWord(next?.Tok, "TOP"))
                            {
                                Node count = i + 2 < nodes.Count ? nodes[i + 2] : null;
                                if (count == null) throw new FormatException("Incorrect syntax near 'TOP'.");
                                limit = count.Kids != null ? Emit(count.Kids) : Leaf(count.Tok);
                                i += 2;
                                if (IsWord(At(nodes, i + 1), "PERCENT")) { i++; limit = null; }
                                if (IsWord(At(nodes, i + 1), "WITH") && IsWord(At(nodes, i + 2), "TIES")) i += 2;
                                pieces.Add(new Piece { Type = PieceType.Sep, Text = t.Text });
                                continue;
                            }
                            if (ddl)
                            {
                                if (u == "CLUSTERED" || u == "NONCLUSTERED") continue;
                                if ((u == "INCLUDE" || u == "WITH") && next?.Kids != null) { i++; continue; }
                                if ((u == "ON" || u == "TEXTIMAGE_ON") && IsIdentOrWord(next?.Tok, "PRIMARY")) { i++; continue; }
                                if (u == "IDENTITY") { pieces.Add(new Piece { Type = PieceType.Sep, Text = "AUTO_INCREMENT" }); if (next?.Kids != null) i++; continue; }
                                if (u == "ALTER" && IsWord(next?.Tok, "COLUMN") && i > 0) { pieces.Add(new Piece { Type = PieceType.Sep, Text = "MODIFY" }); continue; }
                                if (u == "DEFAULT" && next?.Tok?.Kind == TokenKind.Num && IsBinaryColumn(nodes, i))
                                {
                                    // SQL Server keeps an integer default of a binary column as its 4 bytes (0 -> 0x00000000)
                                    pieces.Add(new Piece { Type = PieceType.Sep, Text = "DEFAULT 0x" + unchecked((int)long.Parse(next.Tok.Text)).ToString("X8") });
                                    i++;
                                    continue;
                                }
                                string column = ColumnType(nodes, i);
                                if (column != null)
                                {
                                    pieces.Add(new Piece { Type = PieceType.Sep, Text = column });
                                    if (next?.Kids != null) i++;
                                    continue;
                                }
                            }
                            if (u == "WITH" && next?.Kids != null && next.Kids.Count > 0 && TableHints.Contains(next.Kids[0].Tok?.Text ?? ""))
                            {
                                i++;
                                continue;
                            }
                            if (next?.Kids != null && (!Keywords.Contains(u) || u == "LEFT" || u == "RIGHT"))
                            {
                                pieces.Add(Call(t.Text, u, next.Kids));
                                i++;
                                continue;
                            }
                            if (u == "CASE")
                            {
                                int end = FindEnd(nodes, i);
                                List<Node> inner = nodes.GetRange(i + 1, end - i - 1);
                                bool stringy = inner.Where((x, k) => k > 0 && (IsWord(inner[k - 1].Tok, "THEN") || IsWord(inner[k - 1].Tok, "ELSE")) && IsStringy(inner, k)).Any();
                                pieces.Add(new Piece { Type = PieceType.Term, Text = "CASE " + Emit(inner) + " END", Stringy = stringy });
                                i = end;
                                continue;
                            }
                            if (u == "OFFSET" && (IsWord(At(nodes, i + 2), "ROWS") || IsWord(At(nodes, i + 2), "ROW")))
                            {
                                // OFFSET n ROWS [FETCH NEXT m ROWS ONLY]  ->  LIMIT m OFFSET n
                                string offset = Emit(new List<Node> { nodes[i + 1] });
                                i += 2;
                                string fetch = "18446744073709551615";
                                if (IsWord(At(nodes, i + 1), "FETCH"))
                                {
                                    fetch = Emit(new List<Node> { nodes[i + 3] });
                                    i += 5;
                                }
                                pieces.Add(new Piece { Type = PieceType.Sep, Text = "LIMIT " + fetch + " OFFSET " + offset });
                                continue;
                            }
                            pieces.Add(new Piece { Type = Keywords.Contains(u) ? PieceType.Sep : PieceType.Term, Text = t.Text, Stringy = IsTextColumn(nodes, i) });
                            break;
                        }
                        case TokenKind.Ident:
                            if (ddl)
                            {
                                string column = ColumnType(nodes, i);
                                if (column != null)
                                {
                                    pieces.Add(new Piece { Type = PieceType.Sep, Text = column });
                                    if (next?.Kids != null) i++;
                                    break;
                                }
                            }
                            pieces.Add(new Piece { Type = PieceType.Term, Text = "`" + t.Text.Replace("`", "``") + "`", Stringy = IsTextColumn(nodes, i) });
                            break;
                        case TokenKind.Str:
                            pieces.Add(new Piece { Type = PieceType.Term, Text = Literal(t.Text), Stringy = true });
                            break;
                        case TokenKind.Num:
                            pieces.Add(new Piece { Type = PieceType.Term, Text = t.Text });
                            break;
                        case TokenKind.Var:
                        case TokenKind.SysVar:
                            pieces.Add(new Piece { Type = PieceType.Term, Text = Leaf(t), Stringy = IsParameter(t.Text) && parameters[t.Text] is string });
                            break;
                        default:
                            string op = t.Text;
                            PieceType type = op == "+" ? PieceType.Plus : op == "." || op == "*" || op == "/" || op == "%" ? PieceType.Glue : PieceType.Sep;
                            pieces.Add(new Piece { Type = type, Text = op });
                            break;
                    }
                }
                string text = Join(pieces);
                return limit == null ? text : text + " LIMIT " + limit;
            }

            private static Tok At(List<Node> nodes, int i) => i >= 0 && i < nodes.Count ? nodes[i].Tok : null;

            private static bool IsIdentOrWord(Tok t, string text) =>
                t != null && (t.Kind == TokenKind.Word || t.Kind == TokenKind.Ident) && string.Equals(t.Text, text, StringComparison.OrdinalIgnoreCase);

            private static bool IsDefinitionStart(List<Node> nodes, int nameIndex)
            {
                // a column name directly after '(' (start of the group), ',' or ADD / ALTER COLUMN
                Tok before = At(nodes, nameIndex - 1);
                return nameIndex == 0 || IsOp(before, ",") || IsWord(before, "ADD") || IsWord(before, "COLUMN");
            }

            private string Leaf(Tok t)
            {
                switch (t.Kind)
                {
                    case TokenKind.Var:
                        if (locals != null && locals.TryGetValue(t.Text, out string local)) return local;
                        if (tableVariables.Contains(t.Text)) return "`" + t.Text + "`";
                        if (!IsParameter(t.Text)) return t.Text;
                        found.Add(parameters[t.Text]);
                        string marker = "\u0001" + (found.Count - 1) + "\u0002";
                        // a real (float4) value compared with a FLOAT column must be a FLOAT too
                        return parameters[t.Text] is float ? "CAST(" + marker + " AS FLOAT)" : marker;
                    case TokenKind.SysVar:
                        switch (t.Upper)
                        {
                            case "@@IDENTITY": return IdentityExpression;
                            case "@@ROWCOUNT": return "ROW_COUNT()";
                            case "@@ERROR": return "0";
                            case "@@VERSION": return "VERSION()";
                            case "@@SPID": return "CONNECTION_ID()";
                        }
                        return t.Text;
                    case TokenKind.Str: return Literal(t.Text);
                    case TokenKind.Ident: return "`" + t.Text.Replace("`", "``") + "`";
                }
                return t.Text;
            }

            private static int FindEnd(List<Node> nodes, int caseIndex)
            {
                int depth = 0;
                for (int i = caseIndex; i < nodes.Count; i++)
                {
                    if (IsWord(nodes[i].Tok, "CASE")) depth++;
                    else if (IsWord(nodes[i].Tok, "END") && --depth == 0) return i;
                }
                throw new FormatException("Incorrect syntax: CASE without END.");
            }

            /// <summary>Joins pieces; a '+' chain with a string operand becomes CONCAT(...).</summary>
            private static string Join(List<Piece> pieces)
            {
                var sb = new StringBuilder();
                int i = 0;
                while (i < pieces.Count)
                {
                    if (pieces[i].Type != PieceType.Term && pieces[i].Type != PieceType.Glue)
                    {
                        Append(sb, pieces[i].Text);
                        i++;
                        continue;
                    }
                    var terms = new List<string>();
                    bool stringy = false;
                    while (true)
                    {
                        // a term: Term (Glue Term)*; it is a string when its first piece is, or when it
                        // is a qualified name (a.b.c) whose last part is
                        var term = new StringBuilder();
                        bool first = true, lastWasTerm = false, qualifiedName = true, lastStringy = false;
                        while (i < pieces.Count && (pieces[i].Type == PieceType.Glue || (pieces[i].Type == PieceType.Term && !lastWasTerm)))
                        {
                            string text = pieces[i].Text;
                            if (first) stringy |= pieces[i].Stringy;
                            if (pieces[i].Type == PieceType.Glue && text != ".") qualifiedName = false;
                            if (pieces[i].Type == PieceType.Term) lastStringy = pieces[i].Stringy;
                            if (text == "." || (term.Length > 0 && term[term.Length - 1] == '.')) term.Append(text);
                            else Append(term, text);
                            lastWasTerm = pieces[i].Type == PieceType.Term;
                            first = false;
                            i++;
                        }
                        if (qualifiedName && lastStringy) stringy = true;
                        terms.Add(term.ToString());
                        if (i + 1 < pieces.Count && pieces[i].Type == PieceType.Plus && (pieces[i + 1].Type == PieceType.Term || pieces[i + 1].Type == PieceType.Glue))
                        {
                            i++;
                            continue;
                        }
                        break;
                    }
                    Append(sb, terms.Count > 1 && stringy ? "CONCAT(" + string.Join(", ", terms) + ")" : string.Join(" + ", terms));
                }
                return sb.ToString();
            }

            private static void Append(StringBuilder sb, string text)
            {
                if (sb.Length > 0 && text != "," && text != ")") sb.Append(' ');
                sb.Append(text);
            }

            /// <summary>A name that is a text column, alone or as the last part of a qualified name.</summary>
            private bool IsTextColumn(List<Node> nodes, int i) =>
                textColumns.Contains(nodes[i].Tok.Text) && !IsOp(At(nodes, i + 1), ".") && (i + 1 >= nodes.Count || nodes[i + 1].Kids == null);

            private bool IsStringy(List<Node> nodes, int i)
            {
                if (i >= nodes.Count) return false;
                Tok t = nodes[i].Tok;
                if (t == null) return nodes[i].Kids.Count > 0 && IsStringy(nodes[i].Kids, 0);
                if (t.Kind == TokenKind.Str) return true;
                if (t.Kind == TokenKind.Var) return IsParameter(t.Text) && parameters[t.Text] is string;
                if ((t.Kind == TokenKind.Ident || t.Kind == TokenKind.Word) && (i + 1 >= nodes.Count || nodes[i + 1].Kids == null))
                {
                    int last = i;
                    while (last + 2 < nodes.Count && IsOp(nodes[last + 1].Tok, ".")) last += 2;
                    return nodes[last].Tok != null && IsTextColumn(nodes, last);
                }
                if (t.Kind != TokenKind.Word || i + 1 >= nodes.Count || nodes[i + 1].Kids == null) return false;
                string u = t.Upper;
                List<Node> kids = nodes[i + 1].Kids;
                if (StringFunctions.Contains(u)) return true;
                if (u == "ISNULL" || u == "COALESCE" || u == "NULLIF" || u == "IIF")
                    return SplitArgs(kids).Any(a => IsStringy(a, 0));
                if (u == "CONVERT") return IsCharType(SplitArgs(kids)[0]);
                if (u == "CAST")
                {
                    int at = kids.FindLastIndex(n => IsWord(n.Tok, "AS"));
                    return at >= 0 && IsCharType(kids.GetRange(at + 1, kids.Count - at - 1));
                }
                return false;
            }

            private static List<List<Node>> SplitArgs(List<Node> nodes)
            {
                var args = new List<List<Node>> { new List<Node>() };
                foreach (Node n in nodes)
                {
                    if (IsOp(n.Tok, ",")) args.Add(new List<Node>());
                    else args[args.Count - 1].Add(n);
                }
                return args;
            }

            private Piece Call(string name, string u, List<Node> kids)
            {
                List<List<Node>> args = SplitArgs(kids);
                string Arg(int k) => Emit(args[k]);
                string text;
                bool stringy = false;
                switch (u)
                {
                    case "GETDATE": case "SYSDATETIME": text = "NOW(3)"; break;
                    case "GETUTCDATE": case "SYSUTCDATETIME": text = "UTC_TIMESTAMP(3)"; break;
                    case "SCOPE_IDENTITY": text = IdentityExpression; break;
                    case "NEWID": text = "UUID()"; break;
                    case "ISNULL":
                        text = "IFNULL(" + Arg(0) + ", " + Arg(1) + ")";
                        stringy = IsStringy(args[0], 0) || IsStringy(args[1], 0);
                        break;
                    case "LEN": text = "CHAR_LENGTH(RTRIM(" + Arg(0) + "))"; break;
                    case "CHARINDEX": text = "LOCATE(" + string.Join(", ", args.Select(a => Emit(a))) + ")"; break;
                    case "IIF": text = "IF(" + Arg(0) + ", " + Arg(1) + ", " + Arg(2) + ")"; stringy = IsStringy(args[1], 0) || IsStringy(args[2], 0); break;
                    case "CONCAT": text = "CONCAT_WS(''" + string.Concat(args.Select(a => ", " + Emit(a))) + ")"; stringy = true; break;
                    case "COUNT_BIG": text = "COUNT(" + Emit(kids) + ")"; break;
                    case "OBJECT_ID": text = "OBJECT_ID(" + Arg(0) + ")"; break;
                    case "COLUMNPROPERTY":
                        // only as the programs use it, in a query over INFORMATION_SCHEMA.COLUMNS:
                        // COLUMNPROPERTY(OBJECT_ID(TABLE_NAME), COLUMN_NAME, 'IsIdentity')
                        if (args.Count != 3 || !Arg(1).Equals("COLUMN_NAME", StringComparison.OrdinalIgnoreCase) || !Arg(2).Equals("'IsIdentity'", StringComparison.OrdinalIgnoreCase))
                            throw new FormatException("COLUMNPROPERTY is supported by the stand-in only as COLUMNPROPERTY(OBJECT_ID(TABLE_NAME), COLUMN_NAME, 'IsIdentity').");
                        text = "IF(EXTRA LIKE '%auto_increment%', 1, 0)";
                        break;
                    case "REPLICATE": text = "REPEAT(" + Arg(0) + ", " + Arg(1) + ")"; stringy = true; break;
                    case "ISNUMERIC": text = "(CAST(" + Arg(0) + " AS CHAR) REGEXP '^[[:space:]]*[-+]?([0-9]+[.]?[0-9]*|[.][0-9]+)[[:space:]]*$')"; break;
                    case "STUFF": text = "INSERT(" + Arg(0) + ", " + Arg(1) + ", " + Arg(2) + ", " + Arg(3) + ")"; stringy = true; break;
                    case "PATINDEX":
                    {
                        // the LIKE pattern ('%[^0-9]%') as a regular expression ('[^0-9]')
                        string p = Arg(0);
                        text = "REGEXP_INSTR(" + Arg(1) + ", CONCAT(IF(LEFT(" + p + ", 1) = '%', '', '^'), REPLACE(REPLACE(TRIM(BOTH '%' FROM " + p
                            + "), '%', '.*'), '_', '.'), IF(RIGHT(" + p + ", 1) = '%', '', '$')))";
                        break;
                    }
                    case "DATENAME":
                    {
                        string part = DatePart(args[0]);
                        text = part == "MONTH" ? "MONTHNAME(" + Arg(1) + ")" : part == "WEEKDAY" ? "DAYNAME(" + Arg(1) + ")"
                            : "CAST(EXTRACT(" + part + " FROM " + Arg(1) + ") AS CHAR)";
                        stringy = true;
                        break;
                    }
                    case "CONVERT":
                        stringy = IsCharType(args[0]);
                        text = stringy && args.Count > 2 ? FormatDate(Arg(1), Arg(2)) : "CAST(" + Arg(1) + " AS " + CastType(args[0]) + ")";
                        break;
                    case "CAST":
                    {
                        int at = kids.FindLastIndex(n => IsWord(n.Tok, "AS"));
                        if (at < 0) throw new FormatException("Incorrect syntax near 'CAST'.");
                        List<Node> type = kids.GetRange(at + 1, kids.Count - at - 1);
                        stringy = IsCharType(type);
                        text = "CAST(" + Emit(kids.GetRange(0, at)) + " AS " + CastType(type) + ")";
                        break;
                    }
                    case "DATEADD":
                    {
                        string part = DatePart(args[0]);
                        text = part == "MILLISECOND" ? "TIMESTAMPADD(MICROSECOND, (" + Arg(1) + ") * 1000, " + Arg(2) + ")"
                            : "TIMESTAMPADD(" + part + ", " + Arg(1) + ", " + Arg(2) + ")";
                        break;
                    }
                    case "DATEDIFF":
                    {
                        string part = DatePart(args[0]);
                        // T-SQL counts boundaries crossed: for days that is MariaDB's DATEDIFF(end, start).
                        text = part == "DAY" ? "DATEDIFF(" + Arg(2) + ", " + Arg(1) + ")"
                            : part == "YEAR" ? "(YEAR(" + Arg(2) + ") - YEAR(" + Arg(1) + "))"
                            : part == "MONTH" ? "((YEAR(" + Arg(2) + ") * 12 + MONTH(" + Arg(2) + ")) - (YEAR(" + Arg(1) + ") * 12 + MONTH(" + Arg(1) + ")))"
                            : "TIMESTAMPDIFF(" + part + ", " + Arg(1) + ", " + Arg(2) + ")";
                        break;
                    }
                    case "DATEPART":
                    {
                        string part = DatePart(args[0]);
                        text = part == "WEEKDAY" ? "DAYOFWEEK(" + Arg(1) + ")" : part == "DAYOFYEAR" ? "DAYOFYEAR(" + Arg(1) + ")"
                            : part == "MILLISECOND" ? "FLOOR(MICROSECOND(" + Arg(1) + ") / 1000)"
                            : "EXTRACT(" + part + " FROM " + Arg(1) + ")";
                        break;
                    }
                    default:
                        text = name + "(" + Emit(kids) + ")";
                        stringy = StringFunctions.Contains(u);
                        break;
                }
                return new Piece { Type = PieceType.Term, Text = text, Stringy = stringy };
            }

            private static string DatePart(List<Node> part)
            {
                string p = part.Count == 1 && part[0].Tok != null ? part[0].Tok.Text.ToLowerInvariant() : "";
                switch (p)
                {
                    case "year": case "yy": case "yyyy": return "YEAR";
                    case "quarter": case "qq": case "q": return "QUARTER";
                    case "month": case "mm": case "m": return "MONTH";
                    case "dayofyear": case "dy": case "y": return "DAYOFYEAR";
                    case "day": case "dd": case "d": return "DAY";
                    case "week": case "wk": case "ww": return "WEEK";
                    case "weekday": case "dw": case "w": return "WEEKDAY";
                    case "hour": case "hh": return "HOUR";
                    case "minute": case "mi": case "n": return "MINUTE";
                    case "second": case "ss": case "s": return "SECOND";
                    case "millisecond": case "ms": return "MILLISECOND";
                }
                throw new FormatException("'" + p + "' is not a recognized datepart option.");
            }

            private static string FormatDate(string value, string style)
            {
                string format;
                switch (style.Trim())
                {
                    case "1": format = "%m/%d/%y"; break;
                    case "101": format = "%m/%d/%Y"; break;
                    case "103": format = "%d/%m/%Y"; break;
                    case "108": format = "%H:%i:%s"; break;
                    case "110": format = "%m-%d-%Y"; break;
                    case "112": format = "%Y%m%d"; break;
                    case "120": format = "%Y-%m-%d %H:%i:%s"; break;
                    case "121": format = "%Y-%m-%d %H:%i:%s.%f"; break;
                    case "23": format = "%Y-%m-%d"; break;
                    case "126": format = "%Y-%m-%dT%H:%i:%s.%f"; break;
                    default: throw new FormatException("CONVERT style " + style + " is not supported by the stand-in.");
                }
                return "DATE_FORMAT(" + value + ", '" + format + "')";
            }

            private static string TypeName(List<Node> type, out string size)
            {
                size = null;
                if (type.Count == 0 || type[0].Tok == null) return "";
                if (type.Count > 1 && type[1].Kids != null) size = string.Join("", type[1].Kids.Select(k => k.Tok?.Text ?? ""));
                return type[0].Tok.Upper;
            }

            private static bool IsCharType(List<Node> type)
            {
                switch (TypeName(type, out _))
                {
                    case "CHAR": case "NCHAR": case "VARCHAR": case "NVARCHAR": case "TEXT": case "NTEXT": case "SYSNAME": return true;
                }
                return false;
            }

            /// <summary>T-SQL type of CAST/CONVERT -> MariaDB CAST target.</summary>
            private static string CastType(List<Node> type)
            {
                string name = TypeName(type, out string size);
                bool numeric = size != null && size.All(char.IsDigit);
                switch (name)
                {
                    case "INT": case "INTEGER": case "SMALLINT": case "TINYINT": return "INT";
                    case "BIGINT": return "SIGNED";
                    case "BIT": return "UNSIGNED";
                    case "DECIMAL": case "NUMERIC": return "DECIMAL" + (size == null ? "(18,0)" : "(" + size + ")");
                    case "MONEY": return "DECIMAL(19,4)";
                    case "SMALLMONEY": return "DECIMAL(10,4)";
                    case "FLOAT": return "DOUBLE";
                    case "REAL": return "FLOAT";
                    case "DATETIME": case "DATETIME2": case "SMALLDATETIME": return "DATETIME(3)";
                    case "DATE": return "DATE";
                    case "TIME": return "TIME";
                    case "CHAR": case "NCHAR": case "VARCHAR": case "NVARCHAR": case "TEXT": case "NTEXT": case "SYSNAME":
                        return numeric ? "CHAR(" + size + ")" : "CHAR";
                    case "VARBINARY": case "BINARY": case "IMAGE": return numeric ? "BINARY(" + size + ")" : "BINARY";
                    case "UNIQUEIDENTIFIER": return "CHAR(36)";
                }
                throw new FormatException("Type " + name + " is not supported by the stand-in in CAST/CONVERT.");
            }

            /// <summary>In CREATE/ALTER TABLE: whether the column defined before nodes[i] has a binary type.</summary>
            private static bool IsBinaryColumn(List<Node> nodes, int i)
            {
                for (int k = i - 1; k >= 0 && !IsOp(nodes[k].Tok, ","); k--)
                    if (IsWord(nodes[k].Tok, "VARBINARY") || IsWord(nodes[k].Tok, "BINARY") || IsWord(nodes[k].Tok, "IMAGE")) return true;
                return false;
            }

            /// <summary>In CREATE/ALTER TABLE: the MariaDB column type for the T-SQL type at nodes[i], or null.</summary>
            private static string ColumnType(List<Node> nodes, int i)
            {
                Tok before = At(nodes, i - 1);
                if (before == null || !(before.Kind == TokenKind.Ident || (before.Kind == TokenKind.Word && !Keywords.Contains(before.Text)))) return null;
                if (!IsDefinitionStart(nodes, i - 1)) return null;
                string name = TypeName(nodes.GetRange(i, Math.Min(2, nodes.Count - i)), out string size);
                bool max = string.Equals(size, "MAX", StringComparison.OrdinalIgnoreCase);
                switch (name)
                {
                    case "NVARCHAR": case "VARCHAR": return max || size == null ? "LONGTEXT" : "VARCHAR(" + size + ")";
                    // CHAR(36) is reserved for uniqueidentifier: MySqlConnector reads it as a Guid
                    case "NCHAR": case "CHAR": return (size == "36" ? "VARCHAR(" : "CHAR(") + (size ?? "1") + ")";
                    case "NTEXT": case "TEXT": case "XML": return "LONGTEXT";
                    case "VARBINARY": return max || size == null ? "LONGBLOB" : "VARBINARY(" + size + ")";
                    case "IMAGE": return "LONGBLOB";
                    case "MONEY": return "DECIMAL(19,4)";
                    case "SMALLMONEY": return "DECIMAL(10,4)";
                    case "DATETIME": case "DATETIME2": case "SMALLDATETIME": return "DATETIME(3)";
                    case "UNIQUEIDENTIFIER": return "UUID";
                    case "ROWVERSION": case "TIMESTAMP": return "BINARY(8) DEFAULT 0x0000000000000000";
                    case "FLOAT": return "DOUBLE";
                    case "REAL": return "FLOAT";
                    case "BIT": return "BIT";
                    case "INT": case "BIGINT": case "SMALLINT": case "TINYINT": case "DATE": case "TIME": case "DECIMAL": case "NUMERIC":
                        return name + (size != null ? "(" + size + ")" : "");
                }
                return null;
            }

            private static readonly Regex UsDate = new Regex(
                @"^(\d{1,2})[/-](\d{1,2})[/-](\d{4})(?:[ T]+(\d{1,2}):(\d{2})(?::(\d{2})(?:\.(\d{1,7}))?)?\s*([AaPp][Mm])?)?$");

            /// <summary>A string literal; a US date ('1/31/2020', '01-31-2020 13:00:00', '1/31/2020 1:00:00 PM'),
            /// which SQL Server reads as a date, is written in the ISO form MariaDB reads.</summary>
            private static string Literal(string text)
            {
                Match m = UsDate.Match(text);
                if (m.Success)
                {
                    int hour = m.Groups[4].Success ? int.Parse(m.Groups[4].Value) : 0;
                    if (m.Groups[8].Success)
                    {
                        bool pm = char.ToUpperInvariant(m.Groups[8].Value[0]) == 'P';
                        hour = hour % 12 + (pm ? 12 : 0);
                    }
                    text = string.Format(CultureInfo.InvariantCulture, "{0}-{1:00}-{2:00} {3:00}:{4}:{5}{6}",
                        m.Groups[3].Value, int.Parse(m.Groups[1].Value), int.Parse(m.Groups[2].Value), hour,
                        m.Groups[5].Success ? m.Groups[5].Value : "00", m.Groups[6].Success ? m.Groups[6].Value : "00",
                        m.Groups[7].Success ? "." + m.Groups[7].Value : "");
                }
                return "'" + text.Replace("\\", "\\\\").Replace("'", "''") + "'"; // MariaDB reads \ as an escape
            }
        }
    }
}

// Part of the SQL Server stand-in (see Program.cs).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    /// <summary>
    /// Turns a T-SQL batch into PostgreSQL statements by general rules: [names] and "names" become
    /// quoted lower-case identifiers (the PostgreSQL schema's names are lower case), N'' strings plain
    /// strings, @@name the function sys.name(), TOP n a LIMIT n at the end of its SELECT, INSERT and
    /// DELETE get INTO and FROM, default as a function's argument NULL, a SQL Server type after AS its
    /// PostgreSQL type, and a batch is split into statements at semicolons and at a new line that
    /// starts with SELECT, INSERT, UPDATE or DELETE. @parameters stay as they are, in lower case.
    /// </summary>
    public static class TSql
    {
        static readonly Regex Tokens = new Regex(@"\s+|--[^\n]*|/\*.*?\*/|[Nn]?'(?:[^']|'')*'|\[(?:[^\]]|\]\])*\]|""(?:[^""]|"""")*""|@@?\w+|\d+(?:\.\d+)?(?:[eE][+-]?\d+)?|\w+|<>|!=|<=|>=|.", RegexOptions.Singleline);

        static readonly Dictionary<string, string> Types = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            ["bit"] = "boolean", ["tinyint"] = "smallint", ["float"] = "double precision", ["nvarchar"] = "varchar", ["nchar"] = "char",
            ["ntext"] = "text", ["datetime"] = "timestamp", ["datetime2"] = "timestamp", ["smalldatetime"] = "timestamp",
            ["uniqueidentifier"] = "uuid", ["varbinary"] = "bytea", ["binary"] = "bytea", ["image"] = "bytea", ["sql_variant"] = "text",
            ["sysname"] = "varchar(128)", ["money"] = "numeric(19,4)"
        };

        static readonly HashSet<string> StatementStarts = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "SELECT", "INSERT", "UPDATE", "DELETE" };
        static readonly HashSet<string> SetOperators = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "UNION", "ALL", "EXCEPT", "INTERSECT" };

        class Group
        {
            public bool IsValues;
            public string Limit;
        }

        /// <summary>
        /// The batch's statements in PostgreSQL; Names gets each name the batch writes, by its lower
        /// case, so that result columns can be named as the batch wrote them.
        /// </summary>
        public static List<string> Translate(string batch, IDictionary<string, string> Names)
        {
            var tokens = Tokens.Matches(batch).Cast<Match>().Select(m => m.Value).ToList();
            var statements = new List<string>();
            var sql = new StringBuilder();
            var groups = new Stack<Group>();
            groups.Push(new Group());
            string first = null, previous = null;
            var sawValues = false;

            void End()
            {
                if (groups.Peek().Limit != null) sql.Append(" LIMIT " + groups.Peek().Limit);
                if (first != null) statements.Add(sql.ToString().Trim());
                sql.Clear();
                groups.Clear();
                groups.Push(new Group());
                first = previous = null;
                sawValues = false;
            }
            int Next(int i)
            {
                do i++; while (i < tokens.Count && (char.IsWhiteSpace(tokens[i][0]) || tokens[i].StartsWith("--") || tokens[i].StartsWith("/*")));
                return i;
            }
            string At(int i) => i < tokens.Count ? tokens[i] : "";
            bool Is(string token, string word) => string.Equals(token, word, StringComparison.OrdinalIgnoreCase);
            void Name(string original)
            {
                var lower = original.ToLowerInvariant();
                if (!Names.ContainsKey(lower)) Names[lower] = original;
            }

            for (var i = 0; i < tokens.Count; i++)
            {
                var token = tokens[i];
                var c = token[0];
                if (char.IsWhiteSpace(c) || token.StartsWith("--") || token.StartsWith("/*"))
                {
                    sql.Append(token);
                    continue;
                }
                if (token == ";" && groups.Count == 1)
                {
                    End();
                    continue;
                }
                // A new statement starts only after a semicolon or at a line that begins with
                // SELECT, INSERT, UPDATE or DELETE. Two statements on one line without a semicolon
                // therefore go to PostgreSQL as one, whereas SQL Server separates them anyway.
                if (StatementStarts.Contains(token) && groups.Count == 1 && first != null && (i == 0 || tokens[i - 1].Contains('\n'))
                    && !SetOperators.Contains(previous) && !(Is(token, "SELECT") && Is(first, "INSERT") && !sawValues))
                {
                    End();
                }
                first = first ?? token;

                if (c == '[' || c == '"')
                {
                    var name = token.Substring(1, token.Length - 2).Replace(c == '[' ? "]]" : "\"\"", c == '[' ? "]" : "\"");
                    Name(name);
                    // Quoted names are lower-cased, so they match only lower-case PostgreSQL
                    // names, unlike SQL Server, which keeps a quoted name's case and compares
                    // names by the collation.
                    sql.Append('"').Append(name.ToLowerInvariant().Replace("\"", "\"\"")).Append('"');
                }
                else if ((c == 'N' || c == 'n') && token.Length > 1 && token[1] == '\'')
                {
                    sql.Append(token.Substring(1));
                }
                else if (token.StartsWith("@@"))
                {
                    sql.Append("sys.").Append(token.Substring(2).ToLowerInvariant()).Append("()");
                }
                else if (c == '@')
                {
                    Name(token.Substring(1));
                    sql.Append(token.ToLowerInvariant());
                }
                else if (token == "(")
                {
                    groups.Push(new Group { IsValues = Is(previous, "VALUES") });
                    sql.Append(token);
                }
                else if (token == ")" && groups.Count > 1)
                {
                    var group = groups.Pop();
                    if (group.Limit != null) sql.Append(" LIMIT " + group.Limit);
                    sql.Append(token);
                }
                else if (Is(token, "TOP") && (Is(previous, "SELECT") || Is(previous, "DISTINCT")))
                {
                    var j = Next(i);
                    if (At(j) == "(")
                    {
                        var depth = 0;
                        var limit = new StringBuilder();
                        for (; j < tokens.Count; j++)
                        {
                            depth += tokens[j] == "(" ? 1 : tokens[j] == ")" ? -1 : 0;
                            limit.Append(tokens[j]);
                            if (depth == 0) break;
                        }
                        groups.Peek().Limit = limit.ToString().ToLowerInvariant();
                    }
                    else
                    {
                        groups.Peek().Limit = At(j).ToLowerInvariant();
                    }
                    i = j;
                    continue;
                }
                else if (Is(token, "INSERT") || Is(token, "DELETE"))
                {
                    var follows = Is(token, "INSERT") ? "INTO" : "FROM";
                    sql.Append(token);
                    if (!Is(At(Next(i)), follows)) sql.Append(' ').Append(follows);
                }
                else if (Is(token, "DEFAULT") && groups.Count > 1 && !groups.Peek().IsValues)
                {
                    // DEFAULT as a function argument is sent as NULL, unlike SQL Server, which
                    // uses the parameter's declared default.
                    sql.Append("NULL");
                }
                else if (Is(previous, "AS") && Types.TryGetValue(token, out var type))
                {
                    sql.Append(type);
                    var j = Next(i);
                    if (At(j) == "(" && Is(At(Next(j)), "max")) i = Next(Next(j));
                }
                else
                {
                    if (char.IsLetter(c) || c == '_') Name(token);
                    sql.Append(token);
                }
                sawValues |= Is(token, "VALUES");
                previous = token;
            }
            End();
            return statements;
        }
    }
}

// Stand-in for Microsoft SQL Server: reads the T-SQL that the project sends, runs its control flow
// (IF/ELSE, BEGIN/END, DECLARE/SET, EXEC, RETURN, transactions, procedures) and hands each
// statement, translated, on to MariaDB through MySqlConnector.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using MySqlConnector;

namespace SqlServerStandIn
{
    internal enum K { Word, Ident, Str, Num, Var, Op }

    internal sealed class Tok
    {
        public K K;
        public string T;
        public int Pos;
        public string U => T.ToUpperInvariant();
        public bool Is(string word) => K == K.Word && string.Equals(T, word, StringComparison.OrdinalIgnoreCase);
        public bool IsOp(string op) => K == K.Op && T == op;
        public override string ToString() => T;
    }

    /// <summary>An error to report as an ERROR token.</summary>
    internal sealed class TsqlError : Exception
    {
        public readonly int Number;
        public readonly byte Class;
        public TsqlError(int number, string message, byte cls = 16) : base(message) { Number = number; Class = cls; }
    }

    internal abstract class Node { }
    internal sealed class Stmt : Node { public List<Tok> T; }
    internal sealed class IfNode : Node { public List<Tok> Cond; public Node Then, Else; public bool Loop; }
    internal sealed class Block : Node { public List<Node> Items = new List<Node>(); }

    internal static class Lexer
    {
        public static List<Tok> Scan(string s)
        {
            var r = new List<Tok>();
            int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; continue; }
                if (c == '/' && i + 1 < n && s[i + 1] == '*')
                {
                    int depth = 0;
                    do
                    {
                        if (s[i] == '/' && i + 1 < n && s[i + 1] == '*') { depth++; i += 2; }
                        else if (s[i] == '*' && i + 1 < n && s[i + 1] == '/') { depth--; i += 2; }
                        else i++;
                    } while (depth > 0 && i < n);
                    continue;
                }
                int start = i;
                if ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\'') { i++; c = '\''; }
                // A double-quoted name is always read as an identifier, as SQL Server does only
                // while QUOTED_IDENTIFIER is ON.
                if (c == '\'' || c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : c;
                    var sb = new StringBuilder();
                    i++;
                    while (i < n)
                    {
                        if (s[i] == close) { if (i + 1 < n && s[i + 1] == close) { sb.Append(close); i += 2; continue; } i++; break; }
                        sb.Append(s[i++]);
                    }
                    r.Add(new Tok { K = c == '\'' ? K.Str : K.Ident, T = sb.ToString(), Pos = start });
                    continue;
                }
                if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
                {
                    if (c == '0' && i + 1 < n && (s[i + 1] == 'x' || s[i + 1] == 'X')) { i += 2; while (i < n && Uri.IsHexDigit(s[i])) i++; }
                    else
                    {
                        while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                        if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || s[i + 1] == '-' || s[i + 1] == '+')) { i += 2; while (i < n && char.IsDigit(s[i])) i++; }
                    }
                    r.Add(new Tok { K = K.Num, T = s.Substring(start, i - start), Pos = start });
                    continue;
                }
                if (char.IsLetter(c) || c == '_' || c == '@' || c == '#')
                {
                    i++;
                    while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                    var w = s.Substring(start, i - start);
                    r.Add(new Tok { K = c == '@' ? K.Var : c == '#' ? K.Ident : K.Word, T = w, Pos = start });
                    continue;
                }
                string op = i + 1 < n ? s.Substring(i, 2) : null;
                if (op == "<=" || op == ">=" || op == "<>" || op == "!=" || op == "+=" || op == "-=" || op == "!<" || op == "!>") { r.Add(new Tok { K = K.Op, T = op, Pos = i }); i += 2; continue; }
                r.Add(new Tok { K = K.Op, T = c.ToString(), Pos = i });
                i++;
            }
            return r;
        }

        private static readonly HashSet<string> Starts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "DECLARE", "SET", "IF", "ELSE", "BEGIN", "END",
            "EXEC", "EXECUTE", "RETURN", "TRUNCATE", "DBCC", "USE", "PRINT", "WHILE", "COMMIT", "ROLLBACK", "SAVE", "RAISERROR",
            "THROW", "GRANT", "DENY", "REVOKE", "MERGE", "WAITFOR", "CHECKPOINT",
        };

        private static readonly HashSet<string> ObjectKinds = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "TABLE", "VIEW", "PROCEDURE", "PROC", "DATABASE", "INDEX", "FUNCTION", "TRIGGER", "SYNONYM", "TYPE", "USER", "LOGIN", "SCHEMA", "ROLE" };

        public static Block Parse(List<Tok> t)
        {
            var b = new Block();
            int i = 0;
            while (i < t.Count)
            {
                if (t[i].IsOp(";")) { i++; continue; }
                b.Items.Add(ParseOne(t, ref i));
            }
            return b;
        }

        private static Node ParseOne(List<Tok> t, ref int i)
        {
            while (i < t.Count && t[i].IsOp(";")) i++;
            if (i >= t.Count) return new Block();
            var f = t[i];
            if (f.Is("IF") || f.Is("WHILE"))
            {
                var node = new IfNode { Loop = f.Is("WHILE"), Cond = new List<Tok>() };
                i++;
                int depth = 0;
                while (i < t.Count)
                {
                    if (t[i].IsOp("(")) depth++;
                    else if (t[i].IsOp(")")) depth--;
                    else if (depth == 0 && t[i].K == K.Word && Starts.Contains(t[i].T)) break;
                    node.Cond.Add(t[i++]);
                }
                node.Then = ParseOne(t, ref i);
                int j = i;
                while (j < t.Count && t[j].IsOp(";")) j++;
                if (!node.Loop && j < t.Count && t[j].Is("ELSE")) { i = j + 1; node.Else = ParseOne(t, ref i); }
                return node;
            }
            if (f.Is("BEGIN") && !(i + 1 < t.Count && (t[i + 1].Is("TRAN") || t[i + 1].Is("TRANSACTION") || t[i + 1].Is("DISTRIBUTED"))))
            {
                var blk = new Block();
                i++;
                if (i < t.Count && t[i].Is("TRY")) i++;
                while (i < t.Count && !t[i].Is("END"))
                {
                    if (t[i].IsOp(";")) { i++; continue; }
                    blk.Items.Add(ParseOne(t, ref i));
                }
                i++;
                if (i < t.Count && t[i].Is("TRY"))
                {
                    // BEGIN TRY ... END TRY BEGIN CATCH ... END CATCH: the catch part is skipped.
                    i++;
                    // SQL Server runs the CATCH block when the TRY block raises an error above
                    // severity 10, but here the CATCH block never runs.
                    if (i + 1 < t.Count && t[i].Is("BEGIN") && t[i + 1].Is("CATCH"))
                    {
                        int d = 0;
                        for (i += 2; i < t.Count; i++)
                        {
                            if (t[i].Is("BEGIN") || t[i].Is("CASE")) d++;
                            else if (t[i].Is("END")) { if (d == 0) break; d--; }
                        }
                        i += 2;
                    }
                }
                return blk;
            }
            var st = new Stmt { T = new List<Tok> { f } };
            bool module = (f.Is("CREATE") || f.Is("ALTER")) && t.Skip(i + 1).Take(3).Any(x => x.Is("PROCEDURE") || x.Is("PROC") || x.Is("VIEW") || x.Is("FUNCTION") || x.Is("TRIGGER"));
            i++;
            int depth2 = 0, caseDepth = 0;
            bool sawValues = false, sawSet = false;
            while (i < t.Count)
            {
                var x = t[i];
                if (!module)
                {
                    if (x.IsOp("(")) depth2++;
                    else if (x.IsOp(")")) depth2--;
                    else if (depth2 == 0 && x.IsOp(";")) { i++; break; }
                    else if (depth2 == 0 && x.K == K.Word)
                    {
                        var prev = t[i - 1].K == K.Word ? t[i - 1].U : "";
                        var next = i + 1 < t.Count ? t[i + 1].U : "";
                        if (x.Is("CASE")) caseDepth++;
                        else if (x.Is("VALUES")) sawValues = true;
                        else if (x.Is("END")) { if (caseDepth == 0) break; caseDepth--; }
                        else if (x.Is("ELSE")) { if (caseDepth == 0) break; }
                        else if (Starts.Contains(x.T))
                        {
                            bool cont = (x.Is("SELECT") && (prev == "UNION" || prev == "ALL" || prev == "EXCEPT" || prev == "INTERSECT" || (f.Is("INSERT") && !sawValues)))
                                || (x.Is("SET") && f.Is("UPDATE") && !sawSet)
                                || ((x.Is("DELETE") || x.Is("UPDATE")) && prev == "ON")
                                || (x.Is("SET") && (prev == "DELETE" || prev == "UPDATE"))
                                || (x.Is("IF") && ObjectKinds.Contains(prev))
                                || ((x.Is("EXEC") || x.Is("EXECUTE")) && f.Is("INSERT") && !sawValues)
                                || (f.Is("ALTER") && x.Is("DROP") && !ObjectKinds.Contains(next))
                                || (f.Is("ALTER") && x.Is("ALTER") && next == "COLUMN");
                            if (x.Is("SET") && f.Is("UPDATE")) sawSet = true;
                            if (!cont) break;
                        }
                    }
                }
                st.T.Add(x);
                i++;
            }
            return st;
        }
    }
}

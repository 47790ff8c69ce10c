// Stand-in for Microsoft SQL Server: a small T-SQL reader (tokens, names, literals, simple
// expressions and conditions) for the statements the program sends.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace SqlStandIn
{
    enum Tk { Word, Name, Str, Num, Var, Punct, End }

    class Token
    {
        public Tk Kind; public string Text;
        public override string ToString() => Text;
    }

    /// <summary>An error the engine reports as SQL Server would: number, severity and text.</summary>
    class SqlError : Exception
    {
        public int Number; public byte Severity;
        public string Abort;  // "BACKUP DATABASE" etc.: error 3013 "... is terminating abnormally." follows
        public SqlError(int number, string text, byte severity = 16) : base(text) { Number = number; Severity = severity; }
    }

    static class Lexer
    {
        /// <summary>Splits text into tokens; [x] and "x" become Name, 'x' and N'x' Str, @x and @@x Var.</summary>
        public static List<Token> Tokens(string s)
        {
            var l = new List<Token>();
            int i = 0;
            while (i < s.Length)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < s.Length && s[i + 1] == '-') { while (i < s.Length && s[i] != '\n') i++; continue; }
                if (c == '[' || c == '"')
                {
                    i++;
                    l.Add(new Token { Kind = Tk.Name, Text = Quoted(s, ref i, c == '[' ? ']' : '"') });
                    continue;
                }
                if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < s.Length && s[i + 1] == '\''))
                {
                    if (c != '\'') i++;
                    i++;
                    l.Add(new Token { Kind = Tk.Str, Text = Quoted(s, ref i, '\'') });
                    continue;
                }
                if (char.IsDigit(c) || (c == '.' && i + 1 < s.Length && char.IsDigit(s[i + 1])))
                {
                    int st = i;
                    while (i < s.Length && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < s.Length && (s[i] == 'e' || s[i] == 'E')) { i++; if (i < s.Length && (s[i] == '+' || s[i] == '-')) i++; while (i < s.Length && char.IsDigit(s[i])) i++; }
                    l.Add(new Token { Kind = Tk.Num, Text = s.Substring(st, i - st) });
                    continue;
                }
                if (char.IsLetter(c) || c == '_' || c == '@' || c == '#')
                {
                    int st = i; i++;
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                    var t = s.Substring(st, i - st);
                    l.Add(new Token { Kind = c == '@' ? Tk.Var : Tk.Word, Text = t });
                    continue;
                }
                if ((c == '<' || c == '>' || c == '!') && i + 1 < s.Length && (s[i + 1] == '=' || s[i + 1] == '>'))
                { l.Add(new Token { Kind = Tk.Punct, Text = s.Substring(i, 2) }); i += 2; continue; }
                if (c == ':' && i + 1 < s.Length && s[i + 1] == ':') { l.Add(new Token { Kind = Tk.Punct, Text = "::" }); i += 2; continue; }
                l.Add(new Token { Kind = Tk.Punct, Text = c.ToString() }); i++;
            }
            l.Add(new Token { Kind = Tk.End, Text = "" });
            return l;
        }

        /// <summary>The text from i (past the opening quote) to the closing one, a doubled close standing for itself; i ends past it.</summary>
        static string Quoted(string s, ref int i, char close)
        {
            var sb = new StringBuilder();
            while (true)
            {
                if (i >= s.Length) throw new SqlError(105, "Unclosed quotation mark after the character string '" + sb + "'.", 15);
                if (s[i] == close) { if (i + 1 < s.Length && s[i + 1] == close) { sb.Append(close); i += 2; continue; } i++; return sb.ToString(); }
                sb.Append(s[i++]);
            }
        }

        /// <summary>Splits a batch into statements at line ends and semicolons outside quotes (one statement per line).</summary>
        public static List<string> Statements(string batch)
        {
            var res = new List<string>(); var sb = new StringBuilder();
            char q = '\0';
            for (int i = 0; i < batch.Length; i++)
            {
                char c = batch[i];
                if (q != '\0') { sb.Append(c); if (c == q) q = '\0'; continue; }
                if (c == '\'' || c == '[' || c == '"') { q = c == '[' ? ']' : c; sb.Append(c); continue; }
                if (c == '-' && i + 1 < batch.Length && batch[i + 1] == '-') { while (i + 1 < batch.Length && batch[i + 1] != '\n') i++; continue; }
                if (c == '\n' || c == '\r' || c == ';') { if (sb.ToString().Trim() != "") res.Add(sb.ToString().Trim()); sb.Clear(); continue; }
                sb.Append(c);
            }
            if (sb.ToString().Trim() != "") res.Add(sb.ToString().Trim());
            return res;
        }
    }

    /// <summary>A cursor over the tokens of one statement, with the batch's parameters.</summary>
    class Parser
    {
        readonly List<Token> t; int p;
        public readonly IDictionary<string, object> Params;
        public Parser(string stmt, IDictionary<string, object> pars) { t = Lexer.Tokens(stmt); Params = pars; }

        public Token Peek(int k = 0) => t[Math.Min(p + k, t.Count - 1)];
        public bool AtEnd => Peek().Kind == Tk.End;
        public Token Next() => t[Math.Min(p++, t.Count - 1)];
        public bool IsWord(string w, int k = 0) => Peek(k).Kind == Tk.Word && string.Equals(Peek(k).Text, w, StringComparison.OrdinalIgnoreCase);
        public bool IsPunct(string s, int k = 0) => Peek(k).Kind == Tk.Punct && Peek(k).Text == s;
        public bool Accept(string w) { if (IsWord(w)) { p++; return true; } return false; }
        public bool AcceptPunct(string s) { if (IsPunct(s)) { p++; return true; } return false; }
        public SqlError Syntax() => new SqlError(102, "Incorrect syntax near '" + (AtEnd ? "end of statement" : Peek().Text) + "'.", 15);
        public void Expect(string w) { if (!Accept(w)) throw Syntax(); }
        public void ExpectPunct(string s) { if (!AcceptPunct(s)) throw Syntax(); }
        public void ExpectEnd() { if (!AtEnd) throw Syntax(); }

        public object Var(string name)
        {
            if (name.StartsWith("@@"))
                switch (name.ToUpperInvariant())
                {
                    case "@@SERVERNAME": return Engine.Settings.ServerName;
                    case "@@VERSION": return Program.VersionText;
                    default: throw new SqlError(137, "Must declare the scalar variable \"" + name + "\".", 15);
                }
            foreach (var kv in Params) if (string.Equals(kv.Key, name, StringComparison.OrdinalIgnoreCase)) return kv.Value;
            throw new SqlError(137, "Must declare the scalar variable \"" + name + "\".", 15);
        }

        /// <summary>One identifier, [bracketed] name or string/parameter standing for a name.</summary>
        public string Ident()
        {
            var k = Next();
            if (k.Kind == Tk.Word || k.Kind == Tk.Name || k.Kind == Tk.Str) return k.Text;
            if (k.Kind == Tk.Var) return Convert.ToString(Var(k.Text));
            p--; throw Syntax();
        }

        /// <summary>A dotted name a.b.c (a..c too); the parts in order, empty where left out.</summary>
        public List<string> MultiName()
        {
            var parts = new List<string> { Ident() };
            while (IsPunct("."))
            {
                p++;
                if (IsPunct(".")) { parts.Add(""); continue; }
                parts.Add(Ident());
            }
            return parts;
        }

        /// <summary>A string literal or a parameter holding one.</summary>
        public string StrValue()
        {
            var k = Next();
            if (k.Kind == Tk.Str) return k.Text;
            if (k.Kind == Tk.Var) return Convert.ToString(Var(k.Text));
            p--; throw Syntax();
        }

        public double Number()
        {
            bool neg = AcceptPunct("-");
            var k = Next();
            if (k.Kind != Tk.Num) { p--; throw Syntax(); }
            var v = double.Parse(k.Text, CultureInfo.InvariantCulture);
            return neg ? -v : v;
        }

        // ---- expressions over a row (column name -> value) ----

        public delegate object Lookup(string column);

        /// <summary>Reads an expression into a function that evaluates it for a row.</summary>
        public string LastName;  // the column name when the last expression was a plain column

        public Func<Lookup, object> Expr()
        {
            LastName = null;
            var k = Next();
            switch (k.Kind)
            {
                case Tk.Str: { var v = k.Text; return r => v; }
                case Tk.Num: { var v = Literal(k.Text); return r => v; }
                case Tk.Var: { var v = Var(k.Text); return r => v; }
                case Tk.Punct:
                    if (k.Text == "-" && Peek().Kind == Tk.Num) { var v = Literal("-" + Next().Text); return r => v; }
                    if (k.Text == "(") { var e = Expr(); ExpectPunct(")"); return e; }
                    break;
                case Tk.Word:
                    if (k.Text.Equals("NULL", StringComparison.OrdinalIgnoreCase)) return r => null;
                    if (IsPunct("(")) { var f = Function(k.Text); LastName = null; return f; }
                    goto case Tk.Name;
                case Tk.Name:
                    {
                        var name = k.Text;
                        while (IsPunct(".")) { p++; name = Ident(); } // alias.column: the last part names the column
                        LastName = name;
                        return r => r(name);
                    }
            }
            p--; throw Syntax();
        }

        Func<Lookup, object> Function(string name)
        {
            ExpectPunct("(");
            var args = new List<Func<Lookup, object>>();
            if (!IsPunct(")")) do args.Add(Expr()); while (AcceptPunct(","));
            ExpectPunct(")");
            Func<Lookup, object> a0 = args.Count > 0 ? args[0] : (r => null);
            switch (name.ToUpperInvariant())
            {
                case "LOWER": return r => (a0(r) as string)?.ToLowerInvariant() ?? a0(r);
                case "UPPER": return r => (a0(r) as string)?.ToUpperInvariant() ?? a0(r);
                case "LTRIM": return r => (a0(r) as string)?.TrimStart(' ') ?? a0(r);
                case "RTRIM": return r => (a0(r) as string)?.TrimEnd(' ') ?? a0(r);
                case "QUOTENAME": return r => a0(r) == null ? null : "[" + Convert.ToString(a0(r)).Replace("]", "]]") + "]";
                case "DB_ID":
                    return r =>
                    {
                        var n = args.Count == 0 ? Engine.Current.Db : Convert.ToString(a0(r));
                        var d = Store.Find(n);
                        return d == null ? (object)null : d.Id;
                    };
                case "DB_NAME":
                    return r =>
                    {
                        if (args.Count == 0) return Engine.Current.Db;
                        var id = Convert.ToInt32(a0(r));
                        return Store.All().FirstOrDefault(d => d.Id == id)?.Name;
                    };
                case "SUSER_SNAME": return r => Engine.Current.User;
                default: throw new SqlError(195, "'" + name + "' is not a recognized built-in function name.", 15);
            }
        }

        public static object Literal(string num)
        {
            if (num.IndexOfAny(new[] { '.', 'e', 'E' }) >= 0) return double.Parse(num, CultureInfo.InvariantCulture);
            long l = long.Parse(num, CultureInfo.InvariantCulture);
            return l >= int.MinValue && l <= int.MaxValue ? (object)(int)l : l;
        }

        /// <summary>Reads a condition (comparisons, IS [NOT] NULL, AND, OR, NOT, parentheses).</summary>
        public Func<Lookup, bool> Cond()
        {
            var left = AndCond();
            while (Accept("OR")) { var a = left; var b = AndCond(); left = r => a(r) || b(r); }
            return left;
        }

        Func<Lookup, bool> AndCond()
        {
            var left = NotCond();
            while (Accept("AND")) { var a = left; var b = NotCond(); left = r => a(r) && b(r); }
            return left;
        }

        Func<Lookup, bool> NotCond()
        {
            if (Accept("NOT")) { var c = NotCond(); return r => !c(r); }
            if (IsPunct("("))
            {
                // a parenthesised condition, or an expression in parentheses compared further on
                int save = p;
                try { p++; var c = Cond(); ExpectPunct(")"); if (!IsComparison()) return c; }
                catch (SqlError) { }
                p = save;
            }
            var l = Expr();
            if (Accept("IS"))
            {
                bool not = Accept("NOT"); Expect("NULL");
                return r => (l(r) == null) != not;
            }
            if (!IsComparison()) throw Syntax();
            var op = Next().Text;
            var rr = Expr();
            return r => Compare(l(r), op, rr(r));
        }

        bool IsComparison() => Peek().Kind == Tk.Punct && new[] { "=", "<", ">", "<=", ">=", "<>", "!=" }.Contains(Peek().Text);

        static bool Compare(object a, string op, object b)
        {
            if (a == null || b == null) return false;
            int c;
            if (IsNumber(a) && IsNumber(b)) c = Convert.ToDouble(a).CompareTo(Convert.ToDouble(b));
            else if (IsNumber(a) || IsNumber(b))
            {
                double da, db;
                if (!double.TryParse(Convert.ToString(a, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out da) ||
                    !double.TryParse(Convert.ToString(b, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out db))
                    throw new SqlError(245, "Conversion failed when converting the value '" + (IsNumber(a) ? b : a) + "' to data type int.");
                c = da.CompareTo(db);
            }
            else c = string.Compare(Convert.ToString(a, CultureInfo.InvariantCulture).TrimEnd(' '), Convert.ToString(b, CultureInfo.InvariantCulture).TrimEnd(' '), StringComparison.OrdinalIgnoreCase);
            switch (op)
            {
                case "=": return c == 0;
                case "<": return c < 0;
                case ">": return c > 0;
                case "<=": return c <= 0;
                case ">=": return c >= 0;
                default: return c != 0;
            }
        }

        static bool IsNumber(object o) => o is int || o is long || o is double || o is float || o is decimal || o is short || o is byte;
    }
}

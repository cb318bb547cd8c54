// Stand-in for Microsoft SQL Server: reads T-SQL text into tokens and statements (batches, blocks,
// IF/ELSE, WHILE, TRY/CATCH) so the session can run them one by one.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace SqlServerStandIn
{
    public enum Tk { Ident, Var, String, Number, Hex, Op, LParen, RParen, Comma, Dot, Semi }

    public sealed class Token
    {
        public Tk Kind;
        public string Text;        // identifier name (unquoted), string value, operator...
        public bool Quoted;        // [x] or "x"
        public bool Unicode;       // N'...'
        public bool Raw;           // emit Text as it is (type names)
        public Token(Tk k, string t) { Kind = k; Text = t; }
        public string Upper => Kind == Tk.Ident && !Quoted ? Text.ToUpperInvariant() : null;
        public bool Is(string kw) => Kind == Tk.Ident && !Quoted && string.Equals(Text, kw, StringComparison.OrdinalIgnoreCase);
        public bool IsOp(string op) => Kind == Tk.Op && Text == op;
        public Token Clone() => (Token)MemberwiseClone();
        public override string ToString() => Kind == Tk.String ? "'" + Text.Replace("'", "''") + "'" : Kind == Tk.Ident && Quoted ? "[" + Text + "]" : Text;
        public static Token Id(string s, bool quoted = false) => new Token(Tk.Ident, s) { Quoted = quoted };
        public static Token Str(string s) => new Token(Tk.String, s);
        public static Token Op(string s) => new Token(Tk.Op, s);
    }

    public static class Lexer
    {
        public static List<Token> Lex(string sql)
        {
            var r = new List<Token>();
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char c = sql[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < n && sql[i + 1] == '-') { while (i < n && sql[i] != '\n') i++; continue; }
                if (c == '/' && i + 1 < n && sql[i + 1] == '*')
                {
                    int depth = 0;
                    do
                    {
                        if (sql[i] == '/' && i + 1 < n && sql[i + 1] == '*') { depth++; i += 2; }
                        else if (sql[i] == '*' && i + 1 < n && sql[i + 1] == '/') { depth--; i += 2; }
                        else i++;
                    } while (i < n && depth > 0);
                    // A block comment that is never closed is skipped to the end of the text here
                    // without any error, whereas SQL Server rejects it with error 113, missing end
                    // comment mark.
                    continue;
                }
                if ((c == 'N' || c == 'n') && i + 1 < n && sql[i + 1] == '\'')
                {
                    i++; var t = Token.Str(ReadQuoted(sql, ref i, '\'', '\'')); t.Unicode = true; r.Add(t); continue;
                }
                if (c == '\'') { r.Add(Token.Str(ReadQuoted(sql, ref i, '\'', '\''))); continue; }
                if (c == '[') { r.Add(Token.Id(ReadQuoted(sql, ref i, '[', ']'), true)); continue; }
                if (c == '"') { r.Add(Token.Id(ReadQuoted(sql, ref i, '"', '"'), true)); continue; }
                if (c == '0' && i + 1 < n && (sql[i + 1] == 'x' || sql[i + 1] == 'X'))
                {
                    int s = i; i += 2;
                    while (i < n && Uri.IsHexDigit(sql[i])) i++;
                    r.Add(new Token(Tk.Hex, sql.Substring(s + 2, i - s - 2)));
                    continue;
                }
                if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(sql[i + 1])))
                {
                    int s = i;
                    while (i < n && (char.IsDigit(sql[i]) || sql[i] == '.')) i++;
                    if (i < n && (sql[i] == 'e' || sql[i] == 'E') && i + 1 < n && (char.IsDigit(sql[i + 1]) || ((sql[i + 1] == '-' || sql[i + 1] == '+') && i + 2 < n && char.IsDigit(sql[i + 2]))))
                    {
                        i += 2; while (i < n && char.IsDigit(sql[i])) i++;
                    }
                    r.Add(new Token(Tk.Number, sql.Substring(s, i - s)));
                    continue;
                }
                if (c == '@' || c == '#' || char.IsLetter(c) || c == '_')
                {
                    int s = i; i++;
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '@' || sql[i] == '#' || sql[i] == '$')) i++;
                    string w = sql.Substring(s, i - s);
                    r.Add(new Token(c == '@' ? Tk.Var : Tk.Ident, w));
                    continue;
                }
                switch (c)
                {
                    case '(': r.Add(new Token(Tk.LParen, "(")); i++; continue;
                    case ')': r.Add(new Token(Tk.RParen, ")")); i++; continue;
                    case ',': r.Add(new Token(Tk.Comma, ",")); i++; continue;
                    case '.': r.Add(new Token(Tk.Dot, ".")); i++; continue;
                    case ';': r.Add(new Token(Tk.Semi, ";")); i++; continue;
                }
                string two = i + 1 < n ? sql.Substring(i, 2) : null;
                if (two != null && (two == "<>" || two == "!=" || two == "<=" || two == ">=" || two == "!<" || two == "!>" || two == "+=" || two == "-=" || two == "*=" || two == "/=" || two == "::" || two == "||"))
                {
                    r.Add(Token.Op(two)); i += 2; continue;
                }
                r.Add(Token.Op(c.ToString())); i++;
            }
            return r;
        }

        static string ReadQuoted(string sql, ref int i, char open, char close)
        {
            var sb = new StringBuilder();
            i++;
            while (i < sql.Length)
            {
                if (sql[i] == close)
                {
                    if (i + 1 < sql.Length && sql[i + 1] == close) { sb.Append(close); i += 2; continue; }
                    i++;
                    return sb.ToString();
                }
                sb.Append(sql[i++]);
            }
            throw new SqlError(105, $"Unclosed quotation mark after the character string '{sb}'.");
        }
    }

    public class SqlError : Exception
    {
        public int Number; public int Class;
        public SqlError(int number, string message, int cls = 16) : base(message) { Number = number; Class = cls; }
    }

    public abstract class Stmt { }
    public sealed class SimpleStmt : Stmt
    {
        public List<Token> T;
        public SimpleStmt(List<Token> t) { T = t; }
        public string Kw => T.Count > 0 ? T[0].Upper : null;
        public override string ToString() => string.Join(" ", T);
    }
    public sealed class BlockStmt : Stmt { public List<Stmt> Body = new List<Stmt>(); }
    public sealed class IfStmt : Stmt { public List<Token> Cond; public Stmt Then, Else; }
    public sealed class WhileStmt : Stmt { public List<Token> Cond; public Stmt Body; }
    public sealed class TryStmt : Stmt { public BlockStmt Try, Catch; }

    public sealed class Parser
    {
        static readonly HashSet<string> Starts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT","INSERT","UPDATE","DELETE","CREATE","ALTER","DROP","DECLARE","SET","IF","ELSE","BEGIN","END","WHILE",
            "EXEC","EXECUTE","USE","PRINT","RETURN","TRUNCATE","BACKUP","RESTORE","COMMIT","ROLLBACK","SAVE","GRANT","DENY",
            "REVOKE","RAISERROR","THROW","BREAK","CONTINUE","MERGE","DBCC","CHECKPOINT","WAITFOR","OPEN","CLOSE","FETCH","DEALLOCATE"
        };

        readonly List<Token> _t; int _p;
        public Parser(List<Token> t) { _t = t; }

        public static List<Stmt> Parse(string sql)
        {
            var p = new Parser(Lexer.Lex(sql));
            var list = new List<Stmt>();
            while (true)
            {
                p.SkipSemis();
                if (p._p >= p._t.Count) break;
                list.Add(p.Statement());
            }
            return list;
        }

        Token Peek(int k = 0) => _p + k < _t.Count ? _t[_p + k] : null;
        void SkipSemis() { while (_p < _t.Count && _t[_p].Kind == Tk.Semi) _p++; }

        Stmt Statement()
        {
            SkipSemis();
            var t = Peek();
            if (t == null) return new BlockStmt();
            if (t.Is("BEGIN"))
            {
                var nx = Peek(1);
                if (nx != null && (nx.Is("TRAN") || nx.Is("TRANSACTION") || nx.Is("DISTRIBUTED"))) return Simple();
                if (nx != null && nx.Is("TRY"))
                {
                    _p += 2;
                    var ts = new TryStmt { Try = Block("TRY") };
                    // A BEGIN TRY with no BEGIN CATCH right after it gets an empty catch block in
                    // this stub; SQL Server requires the CATCH block and raises a syntax error
                    // without it.
                    if (Peek() != null && Peek().Is("BEGIN") && Peek(1) != null && Peek(1).Is("CATCH")) { _p += 2; ts.Catch = Block("CATCH"); }
                    else ts.Catch = new BlockStmt();
                    return ts;
                }
                _p++;
                return Block(null);
            }
            if (t.Is("IF"))
            {
                _p++;
                var s = new IfStmt { Cond = Condition() };
                s.Then = Statement();
                SkipSemis();
                if (Peek() != null && Peek().Is("ELSE")) { _p++; s.Else = Statement(); }
                return s;
            }
            if (t.Is("WHILE"))
            {
                _p++;
                return new WhileStmt { Cond = Condition(), Body = Statement() };
            }
            return Simple();
        }

        BlockStmt Block(string endWord)
        {
            var b = new BlockStmt();
            while (true)
            {
                SkipSemis();
                var t = Peek();
                // Running out of tokens before END closes the block quietly here, where SQL Server
                // reports incorrect syntax for a BEGIN that lacks its END.
                if (t == null) return b;
                if (t.Is("END"))
                {
                    _p++;
                    // The TRY or CATCH word after END is optional in this stub, so a bare END also
                    // closes a BEGIN TRY or BEGIN CATCH block; SQL Server requires END TRY and END
                    // CATCH.
                    if (endWord != null && Peek() != null && Peek().Is(endWord)) _p++;
                    return b;
                }
                b.Body.Add(Statement());
            }
        }

        List<Token> Condition()
        {
            var r = new List<Token>();
            int depth = 0, cases = 0;
            while (_p < _t.Count)
            {
                var t = _t[_p];
                if (depth == 0 && cases == 0 && t.Kind == Tk.Ident && !t.Quoted && Starts.Contains(t.Text)) break;
                if (t.Kind == Tk.LParen) depth++;
                else if (t.Kind == Tk.RParen) depth--;
                else if (t.Is("CASE")) cases++;
                else if (t.Is("END") && cases > 0) cases--;
                r.Add(t); _p++;
            }
            return r;
        }

        SimpleStmt Simple()
        {
            var r = new List<Token>();
            var first = _t[_p];
            string k = first.Upper ?? "";
            r.Add(first); _p++;
            if (k == "CREATE" || k == "ALTER")
            {
                var w = Peek();
                if (w != null && (w.Is("PROCEDURE") || w.Is("PROC") || w.Is("VIEW") || w.Is("TRIGGER") || w.Is("FUNCTION")))
                {
                    while (_p < _t.Count) r.Add(_t[_p++]);
                    return new SimpleStmt(r);
                }
            }
            int depth = 0, cases = 0;
            bool seenBody = false, seenSet = false, seenTo = false, seenMain = false;
            if (k == "WITH") { }
            while (_p < _t.Count)
            {
                var t = _t[_p];
                if (depth == 0 && t.Kind == Tk.Semi) break;
                if (depth == 0 && cases == 0 && t.Kind == Tk.Ident && !t.Quoted && Starts.Contains(t.Text))
                {
                    string u = t.Upper;
                    var prev = r[r.Count - 1];
                    bool cont = false;
                    if (u == "SELECT" && (prev.Is("UNION") || prev.Is("ALL") || prev.Is("EXCEPT") || prev.Is("INTERSECT"))) cont = true;
                    else if (k == "INSERT" && !seenBody && (u == "SELECT" || u == "EXEC" || u == "EXECUTE")) { cont = true; seenBody = true; }
                    else if (k == "UPDATE" && u == "SET" && !seenSet) { cont = true; seenSet = true; }
                    else if (k == "WITH" && !seenMain && (u == "SELECT" || u == "INSERT" || u == "UPDATE" || u == "DELETE")) { cont = true; seenMain = true; k = u; }
                    else if (k == "ALTER" && (u == "SET" || u == "ROLLBACK" || u == "DROP" || u == "ALTER")) cont = true;
                    else if ((k == "GRANT" || k == "DENY" || k == "REVOKE") && !seenTo) cont = true;
                    else if (k == "DECLARE" && u == "SELECT" && prev.Is("FOR")) cont = true;
                    else if (k == "END" || k == "ELSE") cont = false;
                    if (!cont) break;
                }
                if (t.Kind == Tk.LParen) depth++;
                else if (t.Kind == Tk.RParen) depth--;
                else if (t.Is("CASE")) cases++;
                else if (t.Is("END") && cases > 0) cases--;
                else if (t.Is("TO") && depth == 0) seenTo = true;
                else if (k == "INSERT" && depth == 0 && (t.Is("VALUES") || t.Is("DEFAULT"))) seenBody = true;
                r.Add(t); _p++;
            }
            return new SimpleStmt(r);
        }
    }
}

// Stand-in for the DAO (Jet) library: helpers that turn the Jet SQL the program writes into
// SQLite SQL, map Jet column types to DAO types and convert values. Own code, written from
// the callers in the parts; the database file is an SQLite file.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace DAO
{
    internal static class Jet
    {
        static bool registered;

        internal static SqliteConnection Open(string path, bool readOnly)
        {
            if (!registered) { SqliteFunction.RegisterFunction(typeof(FixFunction)); registered = true; }
            // The program names its files with Windows paths; SQLite opens them itself, past Mono's path mapping.
            if (System.IO.Path.DirectorySeparatorChar == '/') path = path.Replace('\\', '/');
            var cn = new SqliteConnection("Data Source=" + path + ";Version=3" + (readOnly ? ";Read Only=True" : ""));
            cn.Open();
            return cn;
        }

        // Jet's Fix(): the integer part, towards zero.
        [SqliteFunction(Name = "FIX", Arguments = 1, FuncType = FunctionType.Scalar)]
        class FixFunction : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args[0] == null || args[0] is DBNull) return DBNull.Value;
                // Jet's Fix returns a value of its argument's numeric type, so Fix(2.5) on a
                // Double gives the Double 2. This function always returns a 64-bit integer.
                return (long)Math.Truncate(Convert.ToDouble(args[0], CultureInfo.InvariantCulture));
            }
        }

        /// <summary>
        /// SQLite's built-in upper and lower change only ASCII letters. Jet's UCase and LCase also
        /// change accented and other non-ASCII letters, so such letters keep their case after this
        /// translation.
        /// </summary>
        static readonly Dictionary<string, string> functions = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        { { "UCase", "upper" }, { "LCase", "lower" }, { "Len", "length" }, { "Mid", "substr" }, { "Chr", "char" }, { "Nz", "ifnull" } };

        static readonly Regex usDate = new Regex(@"^\s*(\d{1,2})/(\d{1,2})/(\d{4})(?:\s+(\d{1,2}):(\d{2})(?::(\d{2}))?)?\s*$");

        internal static string IsoDate(DateTime d) { return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture); }

        static string UsToIso(string s)
        {
            var m = usDate.Match(s);
            if (!m.Success) return null;
            int g(int i) => m.Groups[i].Success ? int.Parse(m.Groups[i].Value) : 0;
            return IsoDate(new DateTime(g(3), g(1), g(2), g(4), g(5), g(6)));
        }

        static string Quote(string s) { return "'" + s.Replace("'", "''") + "'"; }

        /// <summary>Jet SQL to SQLite SQL. Names in <paramref name="parameters"/> become @p0, @p1 ... by position.</summary>
        internal static string Translate(string sql, IList<string> parameters)
        {
            var sb = new StringBuilder();
            string lastWord = "";
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char c = sql[i];
                if (c == '\'' || c == '"')
                {
                    var lit = new StringBuilder();
                    int j = i + 1;
                    while (j < n)
                    {
                        if (sql[j] == c) { if (j + 1 < n && sql[j + 1] == c) { lit.Append(c); j += 2; continue; } break; }
                        lit.Append(sql[j]); j++;
                    }
                    string text = lit.ToString();
                    if (lastWord.Equals("LIKE", StringComparison.OrdinalIgnoreCase)) text = text.Replace('*', '%').Replace('?', '_');
                    else text = UsToIso(text) ?? text;
                    sb.Append(Quote(text));
                    i = j + 1; lastWord = "'"; continue;
                }
                if (c == '#')
                {
                    int j = sql.IndexOf('#', i + 1);
                    string iso = j > i ? UsToIso(sql.Substring(i + 1, j - i - 1)) : null;
                    if (iso != null) { sb.Append(Quote(iso)); i = j + 1; lastWord = "'"; continue; }
                }
                // Jet's & treats a Null operand as an empty string, so "a" & Null gives "a".
                // SQLite's || gives NULL when either side is NULL, so here a concatenation with a
                // Null field yields NULL.
                if (c == '&') { sb.Append(" || "); i++; lastWord = "&"; continue; }
                if (c == '[' || char.IsLetter(c) || c == '_')
                {
                    int j; string name;
                    if (c == '[') { j = sql.IndexOf(']', i); if (j < 0) j = n - 1; name = sql.Substring(i + 1, j - i - 1); j++; }
                    else { j = i; while (j < n && (char.IsLetterOrDigit(sql[j]) || sql[j] == '_')) j++; name = sql.Substring(i, j - i); }
                    string token = sql.Substring(i, j - i);
                    bool qualified = sb.Length > 0 && sb[sb.Length - 1] == '.';
                    int k = j; while (k < n && sql[k] == ' ') k++;
                    bool call = c != '[' && k < n && sql[k] == '(';
                    int p = parameters == null || qualified ? -1 : IndexOf(parameters, name);
                    if (p >= 0) token = "@p" + p;
                    else if (call && functions.ContainsKey(name)) token = functions[name];
                    else if (c != '[' && !qualified && name.Equals("True", StringComparison.OrdinalIgnoreCase)) token = "-1";
                    else if (c != '[' && !qualified && name.Equals("False", StringComparison.OrdinalIgnoreCase)) token = "0";
                    sb.Append(token); i = j; lastWord = name; continue;
                }
                if (!char.IsWhiteSpace(c)) lastWord = c.ToString();
                sb.Append(c); i++;
            }
            return RewriteUpdate(sb.ToString().Trim().TrimEnd(';'));
        }

        internal static int IndexOf(IList<string> names, string name)
        {
            for (int i = 0; i < names.Count; i++) if (string.Equals(names[i], name, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }

        // Position of a keyword at nesting depth 0, outside literals and brackets; -1 if none.
        static int FindTop(string s, string word, int start)
        {
            int depth = 0;
            for (int i = start; i < s.Length; i++)
            {
                char c = s[i];
                if (c == '\'') { i = s.IndexOf('\'', i + 1); if (i < 0) return -1; continue; }
                if (c == '[') { i = s.IndexOf(']', i); if (i < 0) return -1; continue; }
                if (c == '(') depth++; else if (c == ')') depth--;
                else if (depth == 0 && (i == 0 || !char.IsLetterOrDigit(s[i - 1])) && string.Compare(s, i, word, 0, word.Length, true) == 0
                         && (i + word.Length == s.Length || !char.IsLetterOrDigit(s[i + word.Length]))) return i;
            }
            return -1;
        }

        static List<string> SplitTop(string s)
        {
            var parts = new List<string>(); int start = 0, depth = 0;
            for (int i = 0; i < s.Length; i++)
            {
                char c = s[i];
                if (c == '\'') { i = s.IndexOf('\'', i + 1); if (i < 0) break; continue; }
                if (c == '[') { i = s.IndexOf(']', i); if (i < 0) break; continue; }
                if (c == '(') depth++; else if (c == ')') depth--;
                else if (c == ',' && depth == 0) { parts.Add(s.Substring(start, i - start)); start = i + 1; }
            }
            parts.Add(s.Substring(start));
            return parts;
        }

        static readonly Regex qualifiedLhs = new Regex(@"^\s*(?:\[[^\]]*\]|\w+)\.(?=\s*(?:\[[^\]]*\]|\w+)\s*=)");

        // Jet "UPDATE a INNER JOIN b ON x SET a.c = b.c WHERE w" becomes SQLite's
        // "UPDATE a SET c = b.c FROM b WHERE (x) AND (w)"; a SET target loses its table prefix.
        static string RewriteUpdate(string s)
        {
            if (!Regex.IsMatch(s, @"^UPDATE\s", RegexOptions.IgnoreCase)) return s;
            int set = FindTop(s, "SET", 0);
            if (set < 0) return s;
            int where = FindTop(s, "WHERE", set);
            string head = s.Substring(6, set - 6).Trim();
            string assignments = where < 0 ? s.Substring(set + 3) : s.Substring(set + 3, where - set - 3);
            string cond = where < 0 ? null : s.Substring(where + 5).Trim();
            var list = SplitTop(assignments);
            for (int i = 0; i < list.Count; i++) list[i] = qualifiedLhs.Replace(list[i], "").Trim();
            string from = null;
            int join = FindTop(head, "INNER", 0);
            if (join > 0)
            {
                string joined = head.Substring(join + 5).Trim();
                joined = Regex.Replace(joined, @"^JOIN\s+", "", RegexOptions.IgnoreCase);
                int on2 = FindTop(joined, "ON", 0);
                from = joined.Substring(0, on2).Trim();
                string onCond = joined.Substring(on2 + 2).Trim();
                cond = cond == null ? onCond : "(" + onCond + ") AND (" + cond + ")";
                head = head.Substring(0, join).Trim();
            }
            return "UPDATE " + head + " SET " + string.Join(", ", list) + (from != null ? " FROM " + from : "") + (cond != null ? " WHERE " + cond : "");
        }

        // Jet type name (as written in a table's declaration) to the DAO field type.
        internal static DataTypeEnum TypeOf(string declared)
        {
            string t = (declared ?? "").ToUpperInvariant();
            int paren = t.IndexOf('('); if (paren >= 0) t = t.Substring(0, paren);
            switch (t.Trim())
            {
                case "BIT": case "YESNO": case "LOGICAL": case "BOOLEAN": case "BOOL": return DataTypeEnum.dbBoolean;
                case "BYTE": case "TINYINT": return DataTypeEnum.dbByte;
                case "SHORT": case "SMALLINT": case "INTEGER2": return DataTypeEnum.dbInteger;
                case "INT": case "INTEGER": case "LONG": case "COUNTER": case "AUTOINCREMENT": case "INTEGER4": return DataTypeEnum.dbLong;
                case "CURRENCY": case "MONEY": return DataTypeEnum.dbCurrency;
                case "SINGLE": case "REAL": case "FLOAT4": return DataTypeEnum.dbSingle;
                case "DOUBLE": case "FLOAT": case "FLOAT8": case "NUMBER": case "NUMERIC": return DataTypeEnum.dbDouble;
                case "DATETIME": case "DATE": case "TIME": case "TIMESTAMP": return DataTypeEnum.dbDate;
                case "BINARY": case "VARBINARY": return DataTypeEnum.dbBinary;
                case "MEMO": case "LONGTEXT": case "LONGCHAR": case "NOTE": return DataTypeEnum.dbMemo;
                case "LONGBINARY": case "OLEOBJECT": case "IMAGE": case "GENERAL": case "BLOB": return DataTypeEnum.dbLongBinary;
                case "BIGINT": return DataTypeEnum.dbBigInt;
                case "CHAR": return DataTypeEnum.dbChar;
                default: return DataTypeEnum.dbText;
            }
        }

        internal static string TypeName(DataTypeEnum type, int size)
        {
            switch (type)
            {
                case DataTypeEnum.dbBoolean: return "BIT";
                case DataTypeEnum.dbByte: return "BYTE";
                case DataTypeEnum.dbInteger: return "SHORT";
                case DataTypeEnum.dbLong: return "LONG";
                case DataTypeEnum.dbCurrency: return "CURRENCY";
                case DataTypeEnum.dbSingle: return "SINGLE";
                case DataTypeEnum.dbDouble: return "DOUBLE";
                case DataTypeEnum.dbDate: return "DATETIME";
                case DataTypeEnum.dbBinary: return "BINARY";
                case DataTypeEnum.dbLongBinary: return "LONGBINARY";
                case DataTypeEnum.dbMemo: return "MEMO";
                case DataTypeEnum.dbBigInt: return "BIGINT";
                case DataTypeEnum.dbChar: return "CHAR(" + (size > 0 ? size : 255) + ")";
                default: return "TEXT(" + (size > 0 ? size : 255) + ")";
            }
        }

        // A value read from SQLite, given the DAO type of its field.
        internal static object FromDb(object v, DataTypeEnum type)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            var inv = CultureInfo.InvariantCulture;
            switch (type)
            {
                case DataTypeEnum.dbBoolean: return v is string ? bool.Parse((string)v) : Convert.ToInt64(v, inv) != 0;
                case DataTypeEnum.dbByte: return Convert.ToByte(v, inv);
                case DataTypeEnum.dbInteger: return Convert.ToInt16(v, inv);
                case DataTypeEnum.dbLong: return Convert.ToInt32(v, inv);
                case DataTypeEnum.dbBigInt: return Convert.ToInt64(v, inv);
                case DataTypeEnum.dbCurrency: return Convert.ToDecimal(v, inv);
                case DataTypeEnum.dbSingle: return Convert.ToSingle(v, inv);
                case DataTypeEnum.dbDouble: return Convert.ToDouble(v, inv);
                case DataTypeEnum.dbDate:
                    if (v is DateTime) return v;
                    if (v is string) { string s = (string)v; return UsToIso(s) != null ? DateTime.Parse(UsToIso(s), inv) : DateTime.Parse(s, inv); }
                    return DateTime.FromOADate(Convert.ToDouble(v, inv));
                case DataTypeEnum.dbBinary: case DataTypeEnum.dbLongBinary: return v is byte[] ? v : Encoding.UTF8.GetBytes(Convert.ToString(v, inv));
                default: return v is byte[] ? Encoding.UTF8.GetString((byte[])v) : Convert.ToString(v, inv);
            }
        }

        // A value to store: dates as ISO text, Yes/No as Jet's -1/0, enums as numbers.
        internal static object ToDb(object v, DataTypeEnum? type)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            if (v is Enum) v = Convert.ToInt64(v);
            if (type == DataTypeEnum.dbDate && v is string) v = FromDb(v, DataTypeEnum.dbDate);
            if (type == DataTypeEnum.dbBoolean && !(v is bool)) v = Convert.ToDouble(v, CultureInfo.InvariantCulture) != 0;
            if ((type == DataTypeEnum.dbText || type == DataTypeEnum.dbMemo || type == DataTypeEnum.dbChar) && !(v is string || v is byte[])) v = Convert.ToString(v, CultureInfo.InvariantCulture);
            if (v is DateTime) return IsoDate((DateTime)v);
            if (v is bool) return (bool)v ? -1L : 0L;
            if (v is float || v is decimal) return Convert.ToDouble(v);
            return v;
        }

        internal static SqliteCommand Command(SqliteConnection cn, string sql, IList<object> values)
        {
            var cmd = cn.CreateCommand();
            cmd.CommandText = sql;
            if (values != null)
                for (int i = 0; i < values.Count; i++) cmd.Parameters.Add(new SqliteParameter("@p" + i, ToDb(values[i], null)));
            return cmd;
        }
    }
}

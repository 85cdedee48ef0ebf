// Stand-in for the Jet OLE DB provider's SQL dialect: turns the Jet SQL the code sends into SQLite SQL,
// converts parameter values for SQLite, maps declared column types to the .NET types Jet returns, and
// registers the Jet functions the code's SQL calls (Val, Format, Now) as SQLite functions.
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    internal static class JetSql
    {
        /// <summary>How every DateTime is stored, so that SQLite compares them as text in date order.</summary>
        internal const string DateFormat = "yyyy-MM-dd HH:mm:ss";

        private const RegexOptions Options = RegexOptions.IgnoreCase | RegexOptions.Singleline;

        #region Translate

        /// <summary>
        /// Turns Jet SQL into SQLite SQL. The parameters it holds ("?" each, or "@name" once per distinct name,
        /// in order of appearance) become "@jetN"; parameterNames lists them in binding order.
        /// </summary>
        internal static string Translate(string sql, bool dbase, out List<string> parameterNames)
        {
            // String literals are set aside first, so that nothing below changes their text.
            var literals = new List<string>();
            Func<string, string> keep = text => { literals.Add(text); return "\u0001" + (literals.Count - 1) + "\u0001"; };
            string s = Regex.Replace(sql, "'(?:[^']|'')*'", m => keep(Regex.IsMatch(m.Value, @"^'\d{1,2}/\d{1,2}/\d{4}( \d{1,2}:\d{2}(:\d{2})?)?'$") ? "'" + DateTime.Parse(m.Value.Trim('\''), CultureInfo.CurrentCulture).ToString(DateFormat, CultureInfo.InvariantCulture) + "'" : m.Value));
            s = Regex.Replace(s, @"#([^#\r\n]+)#", m => keep("'" + DateTime.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture).ToString(DateFormat, CultureInfo.InvariantCulture) + "'"));

            // Concatenation: "&", and "+" next to a string literal.
            s = s.Replace("&", "||");
            s = Regex.Replace(s, "(\u0001\\d+\u0001)\\s*\\+", "$1 ||");
            s = Regex.Replace(s, "\\+(\\s*\u0001\\d+\u0001)", "||$1");

            s = Regex.Replace(s, @"@@IDENTITY", "last_insert_rowid()", Options);
            // Jet's True is -1 (SQLite's TRUE would be 1).
            s = Regex.Replace(s, @"\bTrue\b", "-1", Options);
            s = Regex.Replace(s, @"\bFalse\b", "0", Options);
            if (dbase) s = Regex.Replace(s, @"\b(\w+)\.dbf\b", "[$1]", Options);

            var names = new List<string>();
            s = Regex.Replace(s, @"\?|@(\w+)", m =>
            {
                int index = m.Value == "?" ? -1 : names.FindIndex(n => string.Equals(n, m.Value, StringComparison.OrdinalIgnoreCase));
                if (index < 0)
                {
                    names.Add(m.Value);
                    index = names.Count - 1;
                }
                return "@jet" + index;
            });
            parameterNames = names.Select((n, i) => "@jet" + i).ToList();

            // SELECT TOP n ... -> SELECT ... LIMIT n
            Match top = Regex.Match(s, @"^(\s*select\s+(?:distinct\s+)?)top\s+(\d+)\s", Options);
            if (top.Success)
                s = top.Groups[1].Value + " " + s.Substring(top.Length).TrimEnd().TrimEnd(';') + " LIMIT " + top.Groups[2].Value;

            s = TranslateDelete(s);
            s = TranslateUpdateJoin(s);

            return Regex.Replace(s, "\u0001(\\d+)\u0001", m => literals[int.Parse(m.Groups[1].Value)]);
        }

        /// <summary>DELETE * FROM t ... and DELETE x.* FROM a, b x WHERE ... (rows of one table of a join).</summary>
        private static string TranslateDelete(string s)
        {
            Match m = Regex.Match(s, @"^\s*delete\s+(?:\*|(\w+|\[[^\]]+\])\.\*)\s+from\s+(.*?)(?:\swhere\s(.*))?$", Options);
            if (!m.Success) return s;
            string from = m.Groups[2].Value, where = m.Groups[3].Success ? " WHERE " + m.Groups[3].Value : string.Empty;
            if (!m.Groups[1].Success) return "DELETE FROM " + from + where;
            string alias = m.Groups[1].Value;
            string table = from.Split(',').Select(t => t.Trim().Split((char[])null, StringSplitOptions.RemoveEmptyEntries))
                .Where(p => p.Length > 0 && string.Equals(p[p.Length - 1], alias, StringComparison.OrdinalIgnoreCase))
                .Select(p => p[0]).FirstOrDefault() ?? alias;
            return string.Format("DELETE FROM {0} WHERE rowid IN (SELECT {1}.rowid FROM {2}{3})", table, alias, from, where);
        }

        /// <summary>UPDATE a INNER JOIN (b INNER JOIN c ON ..) ON .. SET c.x = .. WHERE .. -> UPDATE c SET x = .. FROM a, b WHERE ..</summary>
        private static string TranslateUpdateJoin(string s)
        {
            Match m = Regex.Match(s, @"^\s*update\s+((?:(?!\sset\s).)*?\sjoin\s.*?)\sset\s(.*?)(?:\swhere\s(.*))?$", Options);
            if (!m.Success) return s;
            var tables = new List<string>();
            var conditions = new List<string>();
            string[] parts = Regex.Split(m.Groups[1].Value.Replace("(", " ").Replace(")", " "), @"\s(inner\s+join|on)\s", Options);
            for (int i = 0; i < parts.Length; i += 2)
                (i > 0 && Regex.IsMatch(parts[i - 1], "^on$", Options) ? conditions : tables).Add(parts[i].Trim());

            // The table updated is the one that qualifies the first column set.
            string[] sets = m.Groups[2].Value.Split(',');
            string target = Regex.Match(sets[0], @"^\s*(\[[^\]]+\]|\w+)\.").Groups[1].Value.Trim('[', ']');
            string targetTable = tables.First(t => string.Equals(t.Trim('[', ']'), target, StringComparison.OrdinalIgnoreCase));
            tables.Remove(targetTable);
            if (m.Groups[3].Success) conditions.Add(m.Groups[3].Value.Trim().TrimEnd(';'));
            return string.Format("UPDATE {0} SET {1} FROM {2} WHERE {3}", targetTable,
                string.Join(",", sets.Select(a => Regex.Replace(a, @"^\s*(\[[^\]]+\]|\w+)\.", " "))), string.Join(", ", tables),
                string.Join(" AND ", conditions.Select(c => "(" + c + ")")));
        }

        #endregion

        #region Values and types

        /// <summary>A parameter value as SQLite should hold it (True as -1, as Jet stores it).</summary>
        internal static object ToSqlite(object value)
        {
            if (value == null || value is DBNull) return DBNull.Value;
            if (value is DateTime) return ((DateTime)value).ToString(DateFormat, CultureInfo.InvariantCulture);
            if (value is bool) return (bool)value ? -1L : 0L;
            if (value is decimal) return (double)(decimal)value;
            if (value is Enum) return Convert.ToInt64(value);
            return value;
        }

        /// <summary>The .NET type Jet gives for a declared column type, or null for an expression column.</summary>
        internal static Type TypeOf(string declaredType)
        {
            string name = (declaredType ?? string.Empty).Split('(')[0].Trim().ToUpperInvariant();
            switch (name)
            {
                case "": return null;
                case "BIT": case "YESNO": case "BOOLEAN": case "LOGICAL": return typeof(bool);
                case "BYTE": return typeof(byte);
                case "SHORT": case "SMALLINT": return typeof(short);
                case "CURRENCY": case "MONEY": case "DECIMAL": case "NUMERIC": return typeof(decimal);
                case "DOUBLE": case "FLOAT": case "REAL": return typeof(double);
                case "SINGLE": return typeof(float);
                case "DATETIME": case "DATE": case "TIME": return typeof(DateTime);
            }
            if (name.Contains("INT") || name == "COUNTER" || name == "LONG" || name == "AUTOINCREMENT") return typeof(int);
            return name.Contains("CHAR") || name.Contains("TEXT") || name == "MEMO" || name == "STRING" ? typeof(string) : null;
        }

        #endregion
    }

    #region Jet functions

    internal static class JetFunctions
    {
        private static bool _registered;

        /// <summary>Registers the functions before the first connection opens (SQLite binds them on open).</summary>
        internal static void Register()
        {
            if (_registered) return;
            SqliteFunction.RegisterFunction(typeof(ValFunction));
            SqliteFunction.RegisterFunction(typeof(FormatFunction));
            SqliteFunction.RegisterFunction(typeof(NowFunction));
            _registered = true;
        }
    }

    /// <summary>Val(text): the number at the start of the text, 0 when there is none (Null for Null).</summary>
    [SqliteFunction(Name = "Val", Arguments = 1, FuncType = FunctionType.Scalar)]
    internal sealed class ValFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            if (args[0] == null || args[0] is DBNull) return DBNull.Value;
            string text = Convert.ToString(args[0], CultureInfo.InvariantCulture).Replace(" ", string.Empty);
            Match m = Regex.Match(text, @"^[+-]?(\d+\.?\d*|\.\d+)(E[+-]?\d+)?", RegexOptions.IgnoreCase);
            return m.Success ? double.Parse(m.Value, CultureInfo.InvariantCulture) : 0d;
        }
    }

    /// <summary>Format(value, format): dates with the Jet d/m/y/h/n/s codes ("mm" is the month unless after "h").</summary>
    [SqliteFunction(Name = "Format", Arguments = 2, FuncType = FunctionType.Scalar)]
    internal sealed class FormatFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            if (args[0] == null || args[0] is DBNull) return DBNull.Value;
            string format = Convert.ToString(args[1], CultureInfo.InvariantCulture);
            DateTime date;
            if (!DateTime.TryParse(Convert.ToString(args[0], CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
                return Convert.ToString(args[0], CultureInfo.InvariantCulture);
            bool afterHour = false;
            string net = Regex.Replace(format, "y+|d+|h+|n+|s+|m+", m =>
            {
                char code = char.ToLowerInvariant(m.Value[0]);
                string token = code == 'm' ? (afterHour ? m.Value.ToLowerInvariant() : m.Value.ToUpperInvariant())
                    : code == 'n' ? new string('m', m.Length) : code == 'h' ? m.Value.ToUpperInvariant() : m.Value.ToLowerInvariant();
                afterHour = code == 'h';
                return token;
            }, RegexOptions.IgnoreCase);
            return date.ToString(net, CultureInfo.InvariantCulture);
        }
    }

    /// <summary>Now(): the current date and time.</summary>
    [SqliteFunction(Name = "Now", Arguments = 0, FuncType = FunctionType.Scalar)]
    internal sealed class NowFunction : SqliteFunction
    {
        public override object Invoke(object[] args) { return DateTime.Now.ToString(JetSql.DateFormat, CultureInfo.InvariantCulture); }
    }

    #endregion
}

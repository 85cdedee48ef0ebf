// Stand-in for Microsoft SQL Server's query processor: loads the T-SQL scripts (tables, seed rows and stored
// procedures) into SQLite and runs the plain T-SQL of batches and procedure bodies there. The T-SQL it
// understands: SELECT/INSERT/UPDATE/DELETE (TOP n, ISNULL, LEN, GETDATE(), SCOPE_IDENTITY(), @@IDENTITY,
// @@ROWCOUNT, N'' literals, dbo. prefixes), DECLARE, SET @x = expr, SET NOCOUNT, RETURN [expr],
// IF cond statement [ELSE statement] (one statement each), RAISERROR('text', class, state), PRINT,
// BEGIN TRAN/COMMIT/ROLLBACK, CREATE TABLE and CREATE INDEX. Statements end with ';' and script batches with GO.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace SqlServer
{
    /// <summary>The SQL types the server sends in result sets and output parameters.</summary>
    internal enum ColumnKind { Int, BigInt, Bit, Float, DateTime, Decimal, NVarChar, VarBinary, Guid }

    /// <summary>A column of a result set, or the type of an output parameter.</summary>
    internal sealed class Column
    {
        public string Name;
        public ColumnKind Kind;
        public byte Scale;
        /// <summary>True when a value is too long for nvarchar(4000)/varbinary(8000): sent as (max).</summary>
        public bool IsMax;
    }

    /// <summary>One result set of a statement: its columns and rows.</summary>
    internal sealed class ResultSet
    {
        public Column[] Columns;
        public List<object[]> Rows = new List<object[]>();
    }

    /// <summary>An output parameter's value to send back in a RETURNVALUE token.</summary>
    internal sealed class OutputValue
    {
        public int Ordinal;
        public string Name;
        public Column Type;
        public object Value;
    }

    /// <summary>A parameter of an RPC request as the client sent it.</summary>
    internal sealed class RpcParameter
    {
        public string Name;
        public bool IsOutput;
        public bool UseDefault;
        public object Value;
    }

    /// <summary>What a batch or procedure produced: result sets and row counts in order, return status, outputs.</summary>
    internal sealed class Outcome
    {
        /// <summary>A ResultSet, or an int row count (-1 under SET NOCOUNT ON).</summary>
        public List<object> Items = new List<object>();
        public int ReturnStatus;
        public List<OutputValue> Outputs = new List<OutputValue>();
    }

    /// <summary>An error to send to the client as an ERROR token.</summary>
    internal sealed class SqlError : Exception
    {
        public readonly int Number;
        public readonly byte Class;

        public SqlError(int number, string message, byte errorClass = 16) : base(message)
        {
            Number = number;
            Class = errorClass;
        }
    }

    /// <summary>What the engine needs of a client connection: its SQLite connection and its transaction.</summary>
    internal interface ISqlSession
    {
        SqliteConnection Connection { get; }
        void BeginTransaction();
        void CommitTransaction();
        void RollbackTransaction();
    }

    /// <summary>GETDATE() for the SQL the procedures run.</summary>
    [SqliteFunction(Name = "GETDATE", Arguments = 0, FuncType = FunctionType.Scalar)]
    internal sealed class GetDateFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            // The time is returned as local time in text, in DateFormat, where SQL Server's
            // GETDATE() gives a datetime value, so comparisons with it are text comparisons that
            // order correctly only against dates stored in that same format.
            return DateTime.Now.ToString(SqlEngine.DateFormat, CultureInfo.InvariantCulture);
        }
    }

    internal sealed class SqlEngine
    {
        /// <summary>How dates are stored, so that SQLite compares them as text in date order.</summary>
        public const string DateFormat = "yyyy-MM-dd HH:mm:ss.fff";

        private const RegexOptions Options = RegexOptions.IgnoreCase | RegexOptions.Singleline;

        private sealed class Parameter
        {
            public string Name;
            public string Type;
            public bool HasDefault;
            public object Default;
            public bool IsOutput;
        }

        private sealed class Procedure
        {
            public string Name;
            public List<Parameter> Parameters = new List<Parameter>();
            public List<string> Statements;
        }

        /// <summary>Variables of one batch or procedure call.</summary>
        private sealed class Scope
        {
            public readonly Dictionary<string, object> Variables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            public bool NoCount;
            public int? Return;
            public Outcome Outcome;
        }

        private readonly Dictionary<string, Procedure> _procedures = new Dictionary<string, Procedure>(StringComparer.OrdinalIgnoreCase);
        private readonly List<string> _schemaBatches = new List<string>();

        static SqlEngine()
        {
            SqliteFunction.RegisterFunction(typeof(GetDateFunction));
        }

        /// <summary>Reads every *.sql file of the folder: procedures are kept, the other batches build a new database.</summary>
        public SqlEngine(string scriptFolder)
        {
            foreach (string file in Directory.GetFiles(scriptFolder, "*.sql").OrderBy(f => f, StringComparer.Ordinal))
            {
                foreach (string batch in Regex.Split(File.ReadAllText(file), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                {
                    string text = StripComments(batch).Trim();
                    if (text.Length == 0) continue;
                    if (Regex.IsMatch(text, @"^CREATE\s+PROC(EDURE)?\b", Options)) AddProcedure(text);
                    else _schemaBatches.Add(text);
                }
            }
        }

        #region Database

        /// <summary>Creates the tables and seed rows of the scripts in a new, empty database.</summary>
        public void CreateDatabase(ISqlSession session)
        {
            session.BeginTransaction();
            foreach (string batch in _schemaBatches)
                Run(session, new Scope { Outcome = new Outcome() }, SplitStatements(batch));
            session.CommitTransaction();
        }

        private static string TranslateCreateTable(string sql)
        {
            sql = Regex.Replace(sql, @"\b(big)?int\s+IDENTITY\s*(\(\s*\d+\s*,\s*\d+\s*\))?(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY(\s+(NON)?CLUSTERED)?", "INTEGER PRIMARY KEY AUTOINCREMENT", Options);
            sql = Regex.Replace(sql, @"\bn?varchar\s*\(\s*max\s*\)|\bn?text\b", "TEXT COLLATE NOCASE", Options);
            sql = Regex.Replace(sql, @"\bvarbinary\s*\(\s*max\s*\)|\bimage\b", "BLOB", Options);
            sql = Regex.Replace(sql, @"\b(n?varchar|n?char)\s*\(\s*\d+\s*\)", "$0 COLLATE NOCASE", Options);
            sql = Regex.Replace(sql, @"\s(NON)?CLUSTERED\b|\bON\s+\[?PRIMARY\]?|\bTEXTIMAGE_ON\s+\[?PRIMARY\]?", " ", Options);
            return sql;
        }

        #endregion

        #region Batches and procedures

        /// <summary>Runs a SQL batch.</summary>
        public void ExecuteBatch(ISqlSession session, string sql, Outcome outcome)
        {
            Run(session, new Scope { Outcome = outcome }, SplitStatements(StripComments(sql)));
        }

        /// <summary>Runs a stored procedure of the scripts, or sp_executesql, with the parameters of an RPC request.</summary>
        public void ExecuteProcedure(ISqlSession session, string name, List<RpcParameter> arguments, Outcome outcome)
        {
            name = Regex.Replace(name, @"^(\[?\w+\]?\.)*\[?|\]$", "");
            Procedure procedure;
            if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                // sp_executesql @stmt, @params (the declarations), then the values of those parameters
                procedure = new Procedure { Name = name, Statements = SplitStatements(StripComments(Convert.ToString(arguments[0].Value))) };
                AddParameters(procedure, arguments.Count > 1 ? Convert.ToString(arguments[1].Value) : "");
                arguments = arguments.Skip(2).ToList();
            }
            else if (!_procedures.TryGetValue(name, out procedure))
                throw new SqlError(2812, string.Format("Could not find stored procedure '{0}'.", name));

            var scope = new Scope { Outcome = outcome };
            var bound = new Dictionary<RpcParameter, Parameter>();
            for (int i = 0; i < arguments.Count; i++)
            {
                RpcParameter argument = arguments[i];
                Parameter parameter = string.IsNullOrEmpty(argument.Name)
                    ? procedure.Parameters.ElementAtOrDefault(i)
                    : procedure.Parameters.FirstOrDefault(p => p.Name.Equals(argument.Name.TrimStart('@'), StringComparison.OrdinalIgnoreCase));
                if (parameter == null)
                    throw new SqlError(8145, string.Format("{0} is not a parameter for procedure {1}.", argument.Name, procedure.Name));
                if (argument.UseDefault && !parameter.HasDefault)
                    throw new SqlError(201, string.Format("Procedure or function '{0}' expects parameter '@{1}', which was not supplied.", procedure.Name, parameter.Name));
                scope.Variables[parameter.Name] = argument.UseDefault ? parameter.Default : argument.Value;
                bound[argument] = parameter;
            }
            foreach (Parameter parameter in procedure.Parameters.Where(p => !scope.Variables.ContainsKey(p.Name)))
            {
                if (!parameter.HasDefault)
                    throw new SqlError(201, string.Format("Procedure or function '{0}' expects parameter '@{1}', which was not supplied.", procedure.Name, parameter.Name));
                scope.Variables[parameter.Name] = parameter.Default;
            }

            Run(session, scope, procedure.Statements);
            outcome.ReturnStatus = scope.Return ?? 0;
            for (int i = 0; i < arguments.Count; i++)
            {
                Parameter parameter = bound[arguments[i]];
                // A parameter the client marks as output but the procedure does not declare OUTPUT
                // gets no RETURNVALUE here, whereas SQL Server rejects such a call with an error.
                if (!arguments[i].IsOutput || !parameter.IsOutput) continue;
                outcome.Outputs.Add(new OutputValue
                {
                    Ordinal = i,
                    Name = arguments[i].Name,
                    Type = DeclaredColumn(parameter.Name, parameter.Type) ?? new Column { Kind = ColumnKind.NVarChar },
                    Value = scope.Variables[parameter.Name]
                });
            }
        }

        /// <summary>Parses CREATE PROCEDURE name @p type [= default] [OUTPUT], ... AS [BEGIN] body [END].</summary>
        private void AddProcedure(string text)
        {
            Match header = Regex.Match(text, @"^CREATE\s+PROC(EDURE)?\s+((\[?\w+\]?)\.)?\[?(?<name>\w+)\]?(?<parameters>.*?)\bAS\b(?<body>.*)$", Options);
            if (!header.Success) throw new InvalidDataException("Cannot read procedure: " + text);
            var procedure = new Procedure { Name = header.Groups["name"].Value };
            AddParameters(procedure, header.Groups["parameters"].Value);
            string body = header.Groups["body"].Value.Trim();
            Match block = Regex.Match(body, @"^BEGIN\b(?!\s+TRAN)(?<inner>.*)\bEND\s*;?$", Options);
            procedure.Statements = SplitStatements(block.Success ? block.Groups["inner"].Value : body);
            _procedures[procedure.Name] = procedure;
        }

        /// <summary>Reads parameter declarations: @p type [= default] [OUTPUT], ...</summary>
        private static void AddParameters(Procedure procedure, string declarations)
        {
            foreach (Match m in Regex.Matches(declarations,
                @"@(?<name>\w+)\s+(?<type>\w+(\s*\([^)]*\))?)(\s*=\s*(?<default>'(?:[^']|'')*'|[-\w.]+))?(?<output>\s+OUT(PUT)?\b)?", Options))
            {
                var parameter = new Parameter { Name = m.Groups["name"].Value, Type = m.Groups["type"].Value, IsOutput = m.Groups["output"].Success };
                if (m.Groups["default"].Success)
                {
                    parameter.HasDefault = true;
                    string value = m.Groups["default"].Value;
                    if (value.StartsWith("'")) parameter.Default = value.Substring(1, value.Length - 2).Replace("''", "'");
                    else if (!value.Equals("NULL", StringComparison.OrdinalIgnoreCase))
                        parameter.Default = value.Contains(".") ? (object)double.Parse(value, CultureInfo.InvariantCulture) : long.Parse(value, CultureInfo.InvariantCulture);
                }
                procedure.Parameters.Add(parameter);
            }
        }

        #endregion

        #region Statements

        private void Run(ISqlSession session, Scope scope, List<string> statements)
        {
            foreach (string statement in statements)
            {
                RunStatement(session, scope, statement);
                if (scope.Return.HasValue) return;
            }
        }

        private void RunStatement(ISqlSession session, Scope scope, string statement)
        {
            // In the branches below, a second DECLARE of the same name overwrites its value, where
            // SQL Server reports that the variable is already declared. PRINT and every SET option
            // other than NOCOUNT are dropped, so PRINT text never reaches the client as a message.
            // RAISERROR always throws, even with class 10 or lower, which SQL Server treats as an
            // informational message, and its state and any format arguments are ignored.
            statement = statement.Trim();
            Match m;
            if ((m = Regex.Match(statement, @"^IF\b(?<rest>.+)$", Options)).Success)
            {
                string rest = m.Groups["rest"].Value;
                int then = FindTopLevel(rest, @"\b(SELECT|INSERT|UPDATE|DELETE|SET|RETURN|RAISERROR|PRINT|DECLARE|BEGIN|COMMIT|ROLLBACK)\b", 1);
                if (then < 0) throw new SqlError(102, "Incorrect syntax near 'IF'.", 15);
                string action = rest.Substring(then);
                int otherwise = FindTopLevel(action, @"\bELSE\b", 0);
                bool condition = Convert.ToInt64(Scalar(session, scope, "SELECT CASE WHEN " + rest.Substring(0, then) + " THEN 1 ELSE 0 END")) == 1;
                if (condition) RunStatement(session, scope, otherwise < 0 ? action : action.Substring(0, otherwise));
                else if (otherwise >= 0) RunStatement(session, scope, action.Substring(otherwise + 4));
            }
            else if ((m = Regex.Match(statement, @"^DECLARE\s+@(?<name>\w+)\s+(AS\s+)?\w+(\s*\([^)]*\))?(\s*=\s*(?<value>.+))?$", Options)).Success)
                scope.Variables[m.Groups["name"].Value] = m.Groups["value"].Success ? Scalar(session, scope, "SELECT " + m.Groups["value"].Value) : null;
            else if ((m = Regex.Match(statement, @"^SET\s+@(?<name>\w+)\s*=\s*(?<value>.+)$", Options)).Success)
            {
                if (!scope.Variables.ContainsKey(m.Groups["name"].Value))
                    throw new SqlError(137, string.Format("Must declare the scalar variable \"@{0}\".", m.Groups["name"].Value), 15);
                scope.Variables[m.Groups["name"].Value] = Scalar(session, scope, "SELECT " + m.Groups["value"].Value);
            }
            else if ((m = Regex.Match(statement, @"^SET\s+NOCOUNT\s+(?<on>ON|OFF)$", Options)).Success)
                scope.NoCount = m.Groups["on"].Value.Equals("ON", StringComparison.OrdinalIgnoreCase);
            else if (Regex.IsMatch(statement, @"^(SET|PRINT)\b", Options))
                return;
            else if ((m = Regex.Match(statement, @"^RETURN\b(?<value>.*)$", Options)).Success)
                scope.Return = m.Groups["value"].Value.Trim().Length == 0 ? 0 : Convert.ToInt32(Scalar(session, scope, "SELECT " + m.Groups["value"].Value) ?? 0);
            else if ((m = Regex.Match(statement, @"^RAISERROR\s*\(\s*N?'(?<text>(?:[^']|'')*)'\s*,\s*(?<class>\d+)", Options)).Success)
                throw new SqlError(50000, m.Groups["text"].Value.Replace("''", "'"), byte.Parse(m.Groups["class"].Value));
            else if (Regex.IsMatch(statement, @"^BEGIN\s+TRAN(SACTION)?\b", Options))
                session.BeginTransaction();
            else if (Regex.IsMatch(statement, @"^COMMIT\b", Options))
                session.CommitTransaction();
            else if (Regex.IsMatch(statement, @"^ROLLBACK\b", Options))
                session.RollbackTransaction();
            else if (Regex.IsMatch(statement, @"^CREATE\s+TABLE\b", Options))
                Query(session, scope, TranslateCreateTable(Translate(statement)));
            else
                Query(session, scope, Translate(statement));
        }

        /// <summary>Turns T-SQL into SQLite SQL.</summary>
        private static string Translate(string sql)
        {
            sql = Regex.Replace(sql, @"\[?\bdbo\]?\.", "", Options);
            // Both SCOPE_IDENTITY() and @@IDENTITY become SQLite's last_insert_rowid() for the
            // connection, so the line SQL Server draws between the current scope and inserts made
            // by triggers is not kept here.
            sql = Regex.Replace(sql, @"\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", "last_insert_rowid()", Options);
            // changes() counts only the rows changed by the latest INSERT, UPDATE or DELETE,
            // whereas SQL Server's @@ROWCOUNT also counts the rows a SELECT returned and is reset
            // by most other statements.
            sql = Regex.Replace(sql, @"@@ROWCOUNT\b", "changes()", Options);
            sql = Regex.Replace(sql, @"\bISNULL\s*\(", "IFNULL(", Options);
            // SQLite's LENGTH counts trailing spaces, which SQL Server's LEN leaves out, so 'ab '
            // gives 3 here and 2 there.
            sql = Regex.Replace(sql, @"\bLEN\s*\(", "LENGTH(", Options);
            sql = Regex.Replace(sql, @"\bWITH\s*\(\s*NOLOCK\s*\)", "", Options);
            sql = Regex.Replace(sql, @"(?<![\w'])N'", "'", Options);
            // TOP is rewritten only at the very start of a SELECT, so a TOP inside a subquery,
            // UPDATE or DELETE reaches SQLite unchanged.
            Match top = Regex.Match(sql, @"^(?<select>SELECT\s+(DISTINCT\s+)?)TOP\s*\(?\s*(?<count>\d+)\s*\)?", Options);
            if (top.Success)
                sql = top.Groups["select"].Value + sql.Substring(top.Length) + " LIMIT " + top.Groups["count"].Value;
            return sql;
        }

        /// <summary>Runs one SQLite statement: a result set, or a row count.</summary>
        private void Query(ISqlSession session, Scope scope, string sql)
        {
            using (SqliteCommand command = Prepare(session, scope, sql))
            using (SqliteDataReader reader = command.ExecuteReader())
            {
                if (reader.FieldCount == 0)
                {
                    scope.Outcome.Items.Add(scope.NoCount ? -1 : Math.Max(reader.RecordsAffected, 0));
                    return;
                }
                var result = new ResultSet { Columns = new Column[reader.FieldCount] };
                while (reader.Read())
                {
                    var row = new object[reader.FieldCount];
                    for (int i = 0; i < row.Length; i++)
                    {
                        try { row[i] = reader.IsDBNull(i) ? null : reader.GetValue(i); }
                        catch (FormatException) { row[i] = null; }
                    }
                    result.Rows.Add(row);
                }
                for (int i = 0; i < result.Columns.Length; i++)
                    result.Columns[i] = ResultColumn(reader.GetName(i), reader.GetDataTypeName(i), result.Rows.Select(r => r[i]).ToList());
                foreach (object[] row in result.Rows)
                    for (int i = 0; i < row.Length; i++) row[i] = Coerce(row[i], result.Columns[i]);
                scope.Outcome.Items.Add(result);
                if (!scope.NoCount) scope.Outcome.Items.Add(result.Rows.Count);
            }
        }

        private object Scalar(ISqlSession session, Scope scope, string sql)
        {
            using (SqliteCommand command = Prepare(session, scope, Translate(sql)))
            {
                object value = command.ExecuteScalar();
                return value is DBNull ? null : value;
            }
        }

        /// <summary>Makes a command whose @variables (outside string literals) are SQLite parameters.</summary>
        private static SqliteCommand Prepare(ISqlSession session, Scope scope, string sql)
        {
            SqliteCommand command = session.Connection.CreateCommand();
            var text = new StringBuilder();
            bool quoted = false;
            for (int i = 0; i < sql.Length; i++)
            {
                char c = sql[i];
                if (c == '\'') quoted = !quoted;
                if (!quoted && c == '@' && i + 1 < sql.Length && (char.IsLetter(sql[i + 1]) || sql[i + 1] == '_') && (i == 0 || !IsWordChar(sql[i - 1])))
                {
                    int end = i + 1;
                    while (end < sql.Length && IsWordChar(sql[end])) end++;
                    string name = sql.Substring(i + 1, end - i - 1);
                    object value;
                    if (!scope.Variables.TryGetValue(name, out value))
                        throw new SqlError(137, string.Format("Must declare the scalar variable \"@{0}\".", name), 15);
                    string parameterName = "@v_" + name.ToLowerInvariant();
                    if (!command.Parameters.Contains(parameterName))
                        command.Parameters.Add(new SqliteParameter(parameterName, ToSqlite(value)));
                    text.Append(parameterName);
                    i = end - 1;
                    continue;
                }
                text.Append(c);
            }
            command.CommandText = text.ToString();
            return command;
        }

        #endregion

        #region Types

        /// <summary>A value as SQLite stores it: dates as sortable text, bits as 0/1.</summary>
        private static object ToSqlite(object value)
        {
            if (value == null) return DBNull.Value;
            if (value is bool) return (bool)value ? 1L : 0L;
            if (value is DateTime) return ((DateTime)value).ToString(DateFormat, CultureInfo.InvariantCulture);
            // A decimal is stored as a double, so it keeps only double precision rather than the
            // exact value SQL Server keeps; Coerce rounds it back to the column's scale when it is
            // read.
            if (value is decimal) return (double)(decimal)value;
            if (value is Guid) return value.ToString();
            return value;
        }

        /// <summary>The SQL type of a declared T-SQL or SQLite type name, or null when unknown.</summary>
        private static Column DeclaredColumn(string name, string declared)
        {
            Match m = Regex.Match(declared ?? "", @"^\s*(?<type>\w+)\s*(\(\s*(?<size>\w+)\s*(,\s*(?<scale>\d+))?\s*\))?", Options);
            var column = new Column { Name = name };
            switch (m.Groups["type"].Value.ToUpperInvariant())
            {
                // smallint and tinyint come back as Int here, where SQL Server sends them as their
                // own smaller types.
                case "INT": case "INTEGER": case "SMALLINT": case "TINYINT": column.Kind = ColumnKind.Int; break;
                case "BIGINT": column.Kind = ColumnKind.BigInt; break;
                case "BIT": case "BOOLEAN": column.Kind = ColumnKind.Bit; break;
                // real becomes Float, which is double precision, whereas SQL Server's real is
                // single precision.
                case "FLOAT": case "REAL": case "DOUBLE": column.Kind = ColumnKind.Float; break;
                // date and datetime2 get the same DateTime kind as datetime, where SQL Server
                // keeps them as distinct types.
                case "DATETIME": case "SMALLDATETIME": case "DATE": case "DATETIME2": column.Kind = ColumnKind.DateTime; break;
                case "UNIQUEIDENTIFIER": column.Kind = ColumnKind.Guid; break;
                case "VARBINARY": case "BINARY": case "IMAGE": case "BLOB": column.Kind = ColumnKind.VarBinary; break;
                case "CHAR": case "VARCHAR": case "NCHAR": case "NVARCHAR": case "TEXT": case "NTEXT": column.Kind = ColumnKind.NVarChar; break;
                case "DECIMAL": case "NUMERIC": case "MONEY": case "SMALLMONEY":
                    column.Kind = ColumnKind.Decimal;
                    // A decimal or numeric with no size at all gets scale 4 here, where SQL Server
                    // gives it scale 0, as decimal(18,0). A size without a scale, such as
                    // decimal(10), gives 0, and money or smallmoney gives 4, both as in SQL
                    // Server.
                    column.Scale = m.Groups["scale"].Success ? byte.Parse(m.Groups["scale"].Value) : (byte)(m.Groups["size"].Success ? 0 : 4);
                    break;
                default: return null;
            }
            return column;
        }

        /// <summary>The type of a result column: its declared type, else the type of its values.</summary>
        private static Column ResultColumn(string name, string declared, List<object> values)
        {
            Column column = DeclaredColumn(name, declared);
            object sample = values.FirstOrDefault(v => v != null);
            if (column == null)
            {
                column = new Column { Name = name, Kind = ColumnKind.NVarChar };
                if (sample is long || sample is int) column.Kind = ColumnKind.Int;
                else if (sample is double || sample is float) column.Kind = ColumnKind.Float;
                else if (sample is DateTime) column.Kind = ColumnKind.DateTime;
                else if (sample is bool) column.Kind = ColumnKind.Bit;
                else if (sample is decimal) { column.Kind = ColumnKind.Decimal; column.Scale = 4; }
                else if (sample is byte[]) column.Kind = ColumnKind.VarBinary;
                else if (sample is Guid) column.Kind = ColumnKind.Guid;
            }
            if (column.Kind == ColumnKind.Int && values.Any(v => (v is long || v is double) && Math.Abs(Convert.ToDouble(v)) > int.MaxValue))
                column.Kind = ColumnKind.BigInt;
            if (column.Kind == ColumnKind.VarBinary)
                column.IsMax = values.Any(v => v is byte[] && ((byte[])v).Length > 8000);
            else if (column.Kind == ColumnKind.NVarChar)
                column.IsMax = values.Any(v => v != null && Convert.ToString(v, CultureInfo.InvariantCulture).Length > 4000);
            return column;
        }

        /// <summary>A stored value as the .NET type of its SQL type.</summary>
        public static object Coerce(object value, Column column)
        {
            if (value == null || value is DBNull) return null;
            switch (column.Kind)
            {
                case ColumnKind.Int: return Convert.ToInt32(value, CultureInfo.InvariantCulture);
                case ColumnKind.BigInt: return Convert.ToInt64(value, CultureInfo.InvariantCulture);
                case ColumnKind.Bit: return value is string ? (object)((string)value != "0" && !((string)value).Equals("false", StringComparison.OrdinalIgnoreCase)) : Convert.ToBoolean(value, CultureInfo.InvariantCulture);
                case ColumnKind.Float: return Convert.ToDouble(value, CultureInfo.InvariantCulture);
                case ColumnKind.Decimal: return Math.Round(Convert.ToDecimal(value, CultureInfo.InvariantCulture), column.Scale);
                case ColumnKind.DateTime:
                    DateTime date;
                    if (value is DateTime) return value;
                    return DateTime.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, out date) ? (object)date : null;
                case ColumnKind.Guid: return value is Guid ? value : (value is byte[] ? new Guid((byte[])value) : new Guid(Convert.ToString(value)));
                case ColumnKind.VarBinary: return value as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture));
                default: return value is DateTime ? ((DateTime)value).ToString(DateFormat, CultureInfo.InvariantCulture) : Convert.ToString(value, CultureInfo.InvariantCulture);
            }
        }

        #endregion

        #region Text

        private static bool IsWordChar(char c)
        {
            return char.IsLetterOrDigit(c) || c == '_' || c == '@' || c == '#' || c == '$';
        }

        /// <summary>Removes -- and /* */ comments outside string literals.</summary>
        private static string StripComments(string sql)
        {
            return Regex.Replace(sql, @"('(?:[^']|'')*')|--[^\n]*|/\*.*?\*/", m => m.Groups[1].Success ? m.Value : " ", RegexOptions.Singleline);
        }

        /// <summary>Splits at ';' outside string literals and parentheses.</summary>
        private static List<string> SplitStatements(string sql)
        {
            var statements = new List<string>();
            int depth = 0, start = 0;
            bool quoted = false;
            for (int i = 0; i <= sql.Length; i++)
            {
                char c = i < sql.Length ? sql[i] : ';';
                if (c == '\'') quoted = !quoted;
                else if (!quoted && c == '(') depth++;
                else if (!quoted && c == ')') depth--;
                else if (!quoted && depth == 0 && c == ';')
                {
                    string statement = sql.Substring(start, i - start).Trim();
                    if (statement.Length > 0) statements.Add(statement);
                    start = i + 1;
                }
            }
            return statements;
        }

        /// <summary>The index of the first match of the pattern outside parentheses and literals, from a position on.</summary>
        private static int FindTopLevel(string sql, string pattern, int from)
        {
            int depth = 0;
            bool quoted = false;
            for (int i = 0; i < sql.Length; i++)
            {
                char c = sql[i];
                if (c == '\'') quoted = !quoted;
                else if (!quoted && c == '(') depth++;
                else if (!quoted && c == ')') depth--;
                else if (!quoted && depth == 0 && i >= from && (i == 0 || !IsWordChar(sql[i - 1])) && Regex.Match(sql.Substring(i), "^" + pattern, Options).Success)
                    return i;
            }
            return -1;
        }

        #endregion
    }
}

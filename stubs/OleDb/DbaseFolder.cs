// Stand-in for the Jet dBase ISAM ("Extended Properties=dBASE III"): every .dbf file of the Data Source
// folder is read (header, field descriptors, records; C/N/F/D/L fields) into an in-memory SQLite table
// named after the file, so that the SELECTs sent over the connection read it.
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    internal static class DbaseFolder
    {
        private static readonly Encoding _encoding = Encoding.GetEncoding(28591);

        /// <summary>
        /// Rows written to these tables stay in the in-memory database and never reach the .dbf
        /// files, unlike the dBase ISAM, which writes changes to the files.
        /// </summary>
        internal static void Load(SqliteConnection sqlite, string folder)
        {
            foreach (string file in Directory.GetFiles(folder).Where(f => string.Equals(Path.GetExtension(f), ".dbf", StringComparison.OrdinalIgnoreCase)))
                LoadTable(sqlite, file);
        }

        private static void LoadTable(SqliteConnection sqlite, string file)
        {
            byte[] data = File.ReadAllBytes(file);
            int recordCount = BitConverter.ToInt32(data, 4), headerLength = BitConverter.ToInt16(data, 8), recordLength = BitConverter.ToInt16(data, 10);

            // Field descriptors: 32 bytes each from offset 32 up to the 0x0D terminator.
            var fields = new List<Tuple<string, char, int, int>>();
            for (int offset = 32; offset + 32 <= headerLength && data[offset] != 0x0D; offset += 32)
            {
                string name = _encoding.GetString(data, offset, 11).Split('\0')[0].Trim();
                fields.Add(Tuple.Create(name, (char)data[offset + 11], (int)data[offset + 16], (int)data[offset + 17]));
            }

            string table = "[" + Path.GetFileNameWithoutExtension(file) + "]";
            string columns = string.Join(", ", fields.Select(f => "[" + f.Item1 + "] " + (f.Item2 == 'N' || f.Item2 == 'F' ? "DOUBLE" : f.Item2 == 'D' ? "DATETIME" : f.Item2 == 'L' ? "BIT" : "TEXT")));
            using (SqliteTransaction transaction = sqlite.BeginTransaction())
            using (var command = new SqliteCommand(string.Format("CREATE TABLE {0} ({1})", table, columns), sqlite, transaction))
            {
                command.ExecuteNonQuery();
                command.CommandText = string.Format("INSERT INTO {0} VALUES ({1})", table, string.Join(", ", fields.Select((f, i) => "@f" + i)));
                for (int record = 0, start = headerLength; record < recordCount && start + recordLength <= data.Length; record++, start += recordLength)
                {
                    if (data[start] == (byte)'*') continue;
                    command.Parameters.Clear();
                    int position = start + 1;
                    for (int i = 0; i < fields.Count; i++)
                    {
                        command.Parameters.Add(new SqliteParameter("@f" + i, FieldValue(fields[i].Item2, _encoding.GetString(data, position, fields[i].Item3))));
                        position += fields[i].Item3;
                    }
                    command.ExecuteNonQuery();
                }
                transaction.Commit();
            }
        }

        /// <summary>The value of one field's text as SQLite holds it (blank numbers, dates and logicals are null).</summary>
        private static object FieldValue(char type, string text)
        {
            string value = text.Trim();
            switch (type)
            {
                case 'N':
                case 'F':
                    double number;
                    return double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out number) ? (object)number : DBNull.Value;
                case 'D':
                    DateTime date;
                    return DateTime.TryParseExact(value, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out date)
                        ? (object)date.ToString(JetSql.DateFormat, CultureInfo.InvariantCulture) : DBNull.Value;
                case 'L':
                    return value.Length == 0 || value == "?" ? DBNull.Value : (object)("TtYy".IndexOf(value[0]) >= 0 ? 1L : 0L);
                default:
                    // Any other field type, memo included, keeps its raw record text here, so a
                    // memo gives its stored block number, where the dBase ISAM reads the memo's
                    // text from its .dbt file.
                    return text.TrimEnd(' ', '\0');
            }
        }
    }
}

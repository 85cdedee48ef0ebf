using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Text;
using Xunit;

namespace Obtaza.Tests.OleDb
{
    /// <summary>The Jet statements the code sends, run through the OleDb stand-in on a temporary SQLite file.</summary>
    public class JetSqlTests : IDisposable
    {
        private readonly string _file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".db");
        private readonly OleDbConnection _connection;

        public JetSqlTests()
        {
            File.WriteAllBytes(_file, new byte[0]);
            _connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + _file);
            _connection.Open();
            Execute("CREATE TABLE SysShop (ShopID INTEGER PRIMARY KEY AUTOINCREMENT, ShopCode TEXT(10), ShopName TEXT(50), SageDepartment TEXT(3))");
            Execute("CREATE TABLE RCPendingTransaction (PendingTransactionID INTEGER PRIMARY KEY AUTOINCREMENT, ShopID INTEGER, TransactionDate DATETIME, SalesNetValue CURRENCY, SageDepartment TEXT(3), IsValueModified BIT)");
            Execute("INSERT INTO SysShop (ShopCode, ShopName, SageDepartment) VALUES ('S1', 'North', 'D1')");
            Execute("INSERT INTO SysShop (ShopCode, ShopName, SageDepartment) VALUES ('S2', 'South', 'D2')");
            foreach (int shop in new[] { 1, 2 })
                foreach (DateTime day in new[] { new DateTime(2024, 3, 5), new DateTime(2024, 3, 6) })
                {
                    OleDbCommand insert = new OleDbCommand("INSERT INTO RCPendingTransaction (ShopID, TransactionDate, SalesNetValue, SageDepartment, IsValueModified) VALUES (?, ?, ?, '', ?)", _connection);
                    insert.Parameters.Add("?", OleDbType.Integer).Value = shop;
                    insert.Parameters.Add("?", OleDbType.Date).Value = day;
                    insert.Parameters.Add("?", OleDbType.Decimal).Value = 10.5m * shop;
                    insert.Parameters.Add("?", OleDbType.Boolean).Value = shop == 2;
                    insert.ExecuteNonQuery();
                }
        }

        public void Dispose()
        {
            _connection.Dispose();
            File.Delete(_file);
        }

        private int Execute(string sql) { return new OleDbCommand(sql, _connection).ExecuteNonQuery(); }

        private DataTable Fill(OleDbCommand command)
        {
            DataTable table = new DataTable();
            new OleDbDataAdapter(command).Fill(table);
            return table;
        }

        [Fact]
        public void IdentityIsTheLastInsertedKeyAsInt32()
        {
            OleDbCommand cmd = new OleDbCommand("INSERT INTO SysShop (ShopCode, ShopName) VALUES (?, ?)", _connection);
            cmd.Parameters.AddWithValue("?", "S3");
            cmd.Parameters.AddWithValue("?", "East");
            cmd.ExecuteNonQuery();
            cmd.CommandText = "SELECT @@IDENTITY;";
            Assert.Equal(3, (int)cmd.ExecuteScalar());
        }

        [Fact]
        public void DateLiteralsConcatenationFormatAndTypes()
        {
            DataTable table = Fill(new OleDbCommand("select\t(b.ShopID + Format(TransactionDate,'ddmmyyyy')) as TransactionID, FALSE as Posted, TransactionDate, '[' + b.ShopCode + '] ' + b.ShopName as Shop, a.SalesNetValue, a.IsValueModified " +
                "from RCPendingTransaction a, SysShop b where a.ShopID = b.ShopID and TransactionDate between #03/06/2024# and #2024-03-06# order by b.ShopCode", _connection));
            Assert.Equal(2, table.Rows.Count);
            Assert.Equal("[S2] South", table.Rows[1]["Shop"]);
            Assert.Equal(6032024 + 2, Convert.ToInt32(table.Rows[1]["TransactionID"]));
            Assert.Equal(new DateTime(2024, 3, 6), (DateTime)table.Rows[1]["TransactionDate"]);
            Assert.Equal(21m, (decimal)table.Rows[1]["SalesNetValue"]);
            Assert.True((bool)table.Rows[1]["IsValueModified"]);
        }

        [Fact]
        public void TopAndValRead()
        {
            Assert.Equal("S2", new OleDbCommand("select top 1 ShopCode from SysShop order by ShopID desc", _connection).ExecuteScalar());
            Assert.Equal(12d, new OleDbCommand("select Max(Val(c.ShopCode)) from (select '12a' as ShopCode) c", _connection).ExecuteScalar());
        }

        [Fact]
        public void NamedParametersBindByDistinctNameInOrder()
        {
            string sql = "select ShopID, count(ShopID) as [TranCount], {0} as Posted from [RCPendingTransaction] where TransactionDate between @TransactionDate1 and @TransactionDate2 group by ShopID";
            OleDbCommand command = new OleDbCommand(string.Format(sql, "false") + " union " + string.Format(sql, "true"), _connection);
            command.Parameters.Add(new OleDbParameter("TransactionDate1", new DateTime(2024, 3, 6)));
            command.Parameters.Add(new OleDbParameter("TransactionDate2", new DateTime(2024, 3, 31)));
            DataTable table = Fill(command);
            Assert.Equal(4, table.Rows.Count);
            Assert.All(table.Rows.Cast<DataRow>(), row => Assert.Equal(1, Convert.ToInt32(row["TranCount"])));
        }

        [Fact]
        public void UpdateInnerJoinSetsTheJoinedRows()
        {
            Execute("UPDATE SysShop INNER JOIN RCPendingTransaction ON SysShop.ShopID = RCPendingTransaction.ShopID SET RCPendingTransaction.SageDepartment = [SysShop].[SageDepartment] WHERE (((SysShop.ShopCode)<>'S1'));");
            Assert.Equal("D2", new OleDbCommand("select max(SageDepartment) from RCPendingTransaction", _connection).ExecuteScalar());
            Assert.Equal(2, (int)new OleDbCommand("select count(*) from RCPendingTransaction where SageDepartment = ''", _connection).ExecuteScalar());
        }

        [Fact]
        public void DeleteFromJoinRemovesOnlyTheNamedTablesRowsAndRollsBack()
        {
            OleDbTransaction transaction = _connection.BeginTransaction();
            string sql = "delete b.* from SysShop a, RCPendingTransaction b where\ta.ShopID = b.ShopID and a.ShopCode = 'S1'";
            Assert.Equal(2, new OleDbCommand(sql, _connection, transaction).ExecuteNonQuery());
            transaction.Rollback();
            Assert.Equal(4, (int)new OleDbCommand("select count (*) from RCPendingTransaction", _connection).ExecuteScalar());
            Assert.Equal(2, Execute(sql));
            Assert.Equal(2, (int)new OleDbCommand("select count(*) from SysShop", _connection).ExecuteScalar());
        }

        [Fact]
        public void DbaseFolderFilesAreTables()
        {
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            try
            {
                WriteDbf(Path.Combine(folder, "EnvTemp.dbf"), new[] { "ICACODE C 6 0", "ICAVAL N 8 2", "ICADATE D 8 0", "ICAOK L 1 0" },
                    new[] { " A1    00012.5020240315T", " B2    -0003.0020240316F", "*C3    00001.0020240317T" });
                using (OleDbConnection dbase = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + folder + ";Extended Properties=DBASE III"))
                {
                    dbase.Open();
                    DataTable table = new DataTable();
                    new OleDbDataAdapter(new OleDbCommand("select * from EnvTemp.dbf", dbase)).Fill(table);
                    Assert.Equal(2, table.Rows.Count);
                    Assert.Equal("A1", table.Rows[0]["ICACODE"]);
                    Assert.Equal(-3d, table.Rows[1]["ICAVAL"]);
                    Assert.Equal(new DateTime(2024, 3, 16), table.Rows[1]["ICADATE"]);
                    Assert.Equal(false, table.Rows[1]["ICAOK"]);
                }
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        /// <summary>Writes a dBase III file: fields as "NAME TYPE LENGTH DECIMALS", records as their fixed-width text.</summary>
        private static void WriteDbf(string path, string[] fields, string[] records)
        {
            using (BinaryWriter writer = new BinaryWriter(File.Create(path), Encoding.ASCII))
            {
                int recordLength = 1;
                foreach (string field in fields) recordLength += int.Parse(field.Split(' ')[2]);
                writer.Write((byte)3);
                writer.Write(new byte[] { 124, 3, 15 });
                writer.Write(records.Length);
                writer.Write((short)(32 + 32 * fields.Length + 1));
                writer.Write((short)recordLength);
                writer.Write(new byte[20]);
                foreach (string field in fields)
                {
                    string[] parts = field.Split(' ');
                    writer.Write(Encoding.ASCII.GetBytes(parts[0].PadRight(11, '\0')));
                    writer.Write((byte)parts[1][0]);
                    writer.Write(new byte[4]);
                    writer.Write(byte.Parse(parts[2]));
                    writer.Write(byte.Parse(parts[3]));
                    writer.Write(new byte[14]);
                }
                writer.Write((byte)0x0D);
                foreach (string record in records) writer.Write(Encoding.ASCII.GetBytes(record));
                writer.Write((byte)0x1A);
            }
        }
    }
}

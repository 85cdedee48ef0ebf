using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.DTS;
using Obtaza.Tests.Core;
using Xunit;
using RetailManager = Obtaza.PrideLia.Retail.ComponentManager;

namespace Obtaza.Tests.Retail
{
    /// <summary>
    /// The Retail settings the jobs need, saved through the module: one restaurant (Camden, Sage
    /// department 1), the folders, the EPoS customer CASH, till difference nominal 4900, split cash
    /// lodgements, and four links (food and drink sales, gross, to 4000/4010 at T1; cash to bank
    /// 1230; card to bank 1200).
    /// </summary>
    public abstract class RetailTestBase : CoreTestBase
    {
        protected readonly SysShop _shop;
        /// <summary>The 2nd and 3rd of last month: past, after the start date, early in the calendar.</summary>
        protected readonly DateTime _day1 = DateTime.Today.AddDays(1 - DateTime.Today.Day).AddMonths(-1).AddDays(1);
        protected readonly DateTime _day2 = DateTime.Today.AddDays(1 - DateTime.Today.Day).AddMonths(-1).AddDays(2);

        protected RetailTestBase()
        {
            RetailManager.RefreshSettings();
            _shop = Obtaza.PrideLia.ComponentManager.Shops.AddNew();
            _shop.ShopCode = "CAM01";
            _shop.ShopName = "Camden";
            _shop.SageDepartment = "1";
            _shop.McDVPNSetDefaults();
            _shop.McDVPNDataFolder = "McData";
            Assert.True(Obtaza.PrideLia.ComponentManager.Shops.UpdateAll(), _shop.ErrorMessage);

            RCParameter parameter = RetailManager.ParameterInfo;
            parameter.ImportPath = Folder("Imports");
            parameter.ExportPath = Folder("Exports");
            parameter.ArchivePath = Folder("Archive");
            parameter.LogPath = Folder("Logs");
            parameter.CustomerAccountNumber = "CASH";
            parameter.TillDifferenceNominal = "4900";
            parameter.NarrativePrefix = "EPOS";
            parameter.SplitCashLodgement = true;
            parameter.StartDate = DateTime.Today.AddDays(-90);
            parameter.McDVPNSetDefaults();
            parameter.McDVPNEnabled = true;
            parameter.McDVPNIPAddress = @"\\127.0.0.1\c$";
            parameter.Update();

            RCTransactionTypeLinks links = RetailManager.RCTransactionTypeLinks;
            AddLink(links, 1, "ICAB01", "ICAA01", "Food Sales", "4000", null);
            AddLink(links, 1, "ICAB02", "ICAA02", "Drink Sales", "4010", null);
            AddLink(links, 3, "ICAFNI", "", "Cash", null, "1230");
            AddLink(links, 3, "ICACSA", "", "Credit Card", null, "1200");
            Assert.True(links.UpdateAll(), string.Join(" ", links.Select(l => l.ErrorMessage)));
            RetailManager.RefreshSettings();
        }

        protected string Folder(string name)
        {
            return Directory.CreateDirectory(Path.Combine(_folder, name)).FullName;
        }

        protected static RCTransactionTypeLink AddLink(RCTransactionTypeLinks links, int type, string code, string taxCode, string description, string nominal, string bank)
        {
            RCTransactionTypeLink link = links.AddNew();
            link.TransactionTypeID = type;
            link.IntegrationCode = code;
            link.IntegrationCodeTax = taxCode;
            link.Description = description;
            link.SageNominalCode = nominal;
            link.SageTaxCode = nominal == null ? null : "1";
            link.BankAccountNumber = bank;
            link.IsGrossValue = true;
            return link;
        }

        /// <summary>
        /// Per day: food 120 gross (20 tax), drink -12 gross (-2 tax), cash 60, card 45; the cash
        /// sheet splits the cash into 40 and the given second amount (20 adds up).
        /// </summary>
        protected static string[] SalesLines(DateTime[] days)
        {
            return new[] { "ICADAY,ICAB01,ICAA01,ICAB02,ICAA02,ICAFNI,ICACSA" }
                .Concat(days.Select(d => d.ToString("yyyyMMdd") + ",120,20,-12,-2,60,45")).ToArray();
        }

        protected static string[] CashLines(DateTime[] days, int secondSplit)
        {
            List<string> lines = new List<string> { "DPTDAY,DPTCUR,DPTDPT,DPTAMT,DPTCOD,DPTBNO,DPTUSR" };
            foreach (DateTime d in days)
            {
                lines.Add(d.ToString("yyyyMMdd") + ",EUR,1,40,LOD,1001,ANNA");
                lines.Add(d.ToString("yyyyMMdd") + ",EUR,1," + secondSplit + ",LOD,1002,TOM");
            }
            return lines.ToArray();
        }

        /// <summary>
        /// The sales and cash sheets of the given days as CSV files in a folder of their own
        /// (named like the shop's files); returns the sales file.
        /// </summary>
        protected string WriteSalesFiles(DateTime[] days, int secondSplit)
        {
            string folder = Folder("Picked" + Guid.NewGuid().ToString("N"));
            File.WriteAllLines(Path.Combine(folder, "CSHDPTP0.csv"), CashLines(days, secondSplit));
            string sales = Path.Combine(folder, "CSHICAP0.csv");
            File.WriteAllLines(sales, SalesLines(days));
            return sales;
        }

        /// <summary>
        /// Imports the days by hand (Import File) for the shop, with no date range.
        /// </summary>
        protected SalesImportFileManager Import(DateTime[] days, int secondSplit)
        {
            SalesImportFileManager manager = AutoImport.CreateImportManager(WriteSalesFiles(days, secondSplit), _shop, DateTime.MinValue, DateTime.MinValue);
            manager.ReadFile();
            return manager;
        }

        /// <summary>A dBase III file of the CSV lines given: the first line names the fields, all C(12).</summary>
        protected static void WriteDbase(string path, string[] csvLines)
        {
            string[] fields = csvLines[0].Split(',');
            BinaryWriter writer = new BinaryWriter(File.Create(path), Encoding.ASCII);
            writer.Write(new byte[] { 3, 124, 1, 1 });
            writer.Write(csvLines.Length - 1);
            writer.Write((short)(32 + fields.Length * 32 + 1));
            writer.Write((short)(1 + fields.Length * 12));
            writer.Write(new byte[20]);
            foreach (string field in fields)
            {
                writer.Write(Encoding.ASCII.GetBytes(field.PadRight(11, '\0')));
                writer.Write((byte)'C');
                writer.Write(new byte[4]);
                writer.Write((byte)12);
                writer.Write(new byte[15]);
            }
            writer.Write((byte)0x0D);
            foreach (string line in csvLines.Skip(1))
                writer.Write(Encoding.ASCII.GetBytes(" " + string.Concat(line.Split(',').Select(v => v.PadRight(12)))));
            writer.Write((byte)0x1A);
            writer.Close();
        }
    }
}

// Stand-in for the Sage 50 Accounts shell: its main window, with a menu per module of the add-on.
using System;
using System.Windows.Forms;
using Obtaza.PrideLia;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.UI.Grids;
using SageL50Shell.Core;

namespace SageL50Shell
{
    public class MainForm : Form
    {
        private readonly MenuStrip _menu = new MenuStrip();

        public MainForm()
        {
            Text = string.Format("Sage 50 Accounts - {0} - {1}", Component.SageApplication.CompanyName, ComponentManager.APP_NAME);
            Width = 1024;
            Height = 700;
            IsMdiContainer = true;
            MainMenuStrip = _menu;

            ToolStripMenuItem file = AddMenu("&File");
            file.DropDownItems.Add("E&xit", null, (s, e) => Close());
            AddMenu("&Retail");
            AddMenu("Fra&nchise");
            AddMenu("Re&ports");
            AddMenu("&Tools");
            Controls.Add(_menu);

            AddEntry("Retail", "Settings", () => { var form = new Obtaza.PrideLia.Retail.UI.Forms.SettingForm(); form.InitializeControl(); form.ShowDialog(this); });
            AddEntry("Retail", "Automated Import", () =>
            {
                var form = new Obtaza.PrideLia.Retail.UI.Forms.AutoImportForm();
                form.InitializeForm();
                if (form.ShowDialog(this) == DialogResult.OK) Obtaza.PrideLia.Retail.DTS.AutoImport.StartDownaloadTherad();
            });
            AddEntry("Retail", "Import File", () => { var form = new Obtaza.PrideLia.Retail.UI.Forms.ImportFileForm(); form.InitializeForm(); form.ShowDialog(this); });
            AddEntry("Retail", "Transaction Enquiry", () => { var form = new Obtaza.PrideLia.Retail.UI.Forms.TransactionEnquiryForm(); form.InitializeForm(); form.ShowDialog(this); });
            AddEntry("Retail", "Pending Transactions Summary", () => { var form = new Obtaza.PrideLia.Retail.UI.Forms.TransactionSummaryForm(); form.InitializeForm(true, true); form.ShowDialog(this); });
            AddEntry("Retail", "Calendar Enquiry", () => { var form = new Obtaza.PrideLia.Retail.UI.Forms.CalendarEnquiryForm(); form.InitializeForm(); form.ShowDialog(this); });
            AddEntry("Retail", "View Pending Transactions", () => OpenRetailTransactions(Obtaza.PrideLia.UI.Forms.SageTransactionFormLayoutEnum.ViewPending));
            AddEntry("Retail", "Post Pending Transactions", () => OpenRetailTransactions(Obtaza.PrideLia.UI.Forms.SageTransactionFormLayoutEnum.PostPending));
            AddEntry("Retail", "View Posted Transactions", () => OpenRetailTransactions(Obtaza.PrideLia.UI.Forms.SageTransactionFormLayoutEnum.ViewPosted));

            AddEntry("Franchise", "Import File", Obtaza.PrideLia.Franchise.UI.ComponentManager.ImportFile);
            AddEntry("Franchise", "Mis-mapping", () => Obtaza.PrideLia.Franchise.UI.ComponentManager.ManageMissMapping());
            AddEntry("Franchise", "Settings", () => { var form = new Obtaza.PrideLia.Franchise.UI.Forms.SettingForm(); form.InitializeControl(); form.ShowDialog(this); });
            AddEntry("Franchise", "Supplier Invoices", () => { var form = new Obtaza.PrideLia.Franchise.UI.Forms.SupplierInvoiceListForm(); form.InitializeForm(false); form.ShowDialog(this); });
            AddEntry("Franchise", "Pending Supplier Invoices", () => { var form = new Obtaza.PrideLia.Franchise.UI.Forms.SupplierInvoiceListForm(); form.InitializeForm(true); form.ShowDialog(this); });
            AddEntry("Franchise", "Drill-down Enquiry", () => { var form = new Obtaza.PrideLia.Franchise.UI.Forms.DrillDownEnquiryForm(); form.InitializeForm(); form.ShowDialog(this); });
            AddEntry("Franchise", "View Pending", () => OpenFranchiseTransactions(Obtaza.PrideLia.UI.Forms.SageTransactionFormLayoutEnum.ViewPending));
            AddEntry("Franchise", "Post Pending", () => OpenFranchiseTransactions(Obtaza.PrideLia.UI.Forms.SageTransactionFormLayoutEnum.PostPending));
            AddEntry("Franchise", "View Posted", () => OpenFranchiseTransactions(Obtaza.PrideLia.UI.Forms.SageTransactionFormLayoutEnum.ViewPosted));

            AddEntry("Reports", "Profit && Loss Report Settings...", () => Obtaza.PrideLia.COVelmeria.Component.OpenReportSettingsForm(Obtaza.PrideLia.COVelmeria.ReportTypeEnum.ProfitAndLoss));
            AddEntry("Reports", "Balance Sheet Report Settings...", () => Obtaza.PrideLia.COVelmeria.Component.OpenReportSettingsForm(Obtaza.PrideLia.COVelmeria.ReportTypeEnum.BalanceSheet));
            AddEntry("Reports", "Profit && Loss Report", () => Obtaza.PrideLia.COVelmeria.Component.RunReport(Obtaza.PrideLia.COVelmeria.ReportTypeEnum.ProfitAndLoss));
            AddEntry("Reports", "Balance Sheet Report", () => Obtaza.PrideLia.COVelmeria.Component.RunReport(Obtaza.PrideLia.COVelmeria.ReportTypeEnum.BalanceSheet));
            AddEntry("Reports", "Standard Report Generator", Obtaza.PrideLia.COVelmeria.Component.RunEvdeViaReport);
            // The reports ask their host to start loading the Sage data.
            Obtaza.PrideLia.COVelmeria.Component.RequestServiceStart += (s, e) => Obtaza.PrideLia.COVelmeria.SageServiceSilent.StartLoadingTherad();

            AddEntry("Tools", "Send a Query to Support...", () => Obtaza.PrideLia.UI.ComponentManager.SendObtazaQuery());
            AddEntry("Tools", "Online Help", ComponentManager.OpenOnLineHelp);
            AddEntry("Tools", "Purged Transactions History", () =>
            {
                var grid = new PurgedTranHistoryGrid();
                grid.InitializeGrid();
                var history = new SysPurgedTranHistorys();
                history.Load();
                grid.RefreshGrid(history);
                ShowChild("Purged Transactions History", grid);
            });
            AddEntry("Tools", "Sage Nominal Codes", () =>
            {
                var grid = new SageNominalCodeGrid();
                grid.InitializeGrid();
                ShowChild("Sage Nominal Codes", grid);
            });
        }

        private ToolStripMenuItem AddMenu(string text)
        {
            var item = new ToolStripMenuItem(text);
            _menu.Items.Add(item);
            return item;
        }

        private void OpenFranchiseTransactions(Obtaza.PrideLia.UI.Forms.SageTransactionFormLayoutEnum layout)
        {
            var form = new Obtaza.PrideLia.Franchise.UI.Forms.SageTransactionForm();
            form.InitializeForm(layout);
            form.ShowDialog(this);
        }

        private void OpenRetailTransactions(Obtaza.PrideLia.UI.Forms.SageTransactionFormLayoutEnum layout)
        {
            var form = new Obtaza.PrideLia.Retail.UI.Forms.SageTransactionForm();
            form.InitializeForm(layout);
            form.ShowDialog(this);
        }

        /// <summary>Shows a control of the add-on in a window of its own inside the shell.</summary>
        private void ShowChild(string title, Control control)
        {
            Form child = new Form { Text = title, MdiParent = this, Width = 800, Height = 500 };
            control.Dock = DockStyle.Fill;
            child.Controls.Add(control);
            child.Show();
        }

        /// <summary>Adds an entry point of the add-on to a module's menu; an error is shown in the advanced error form.</summary>
        internal void AddEntry(string menu, string text, Action open)
        {
            foreach (ToolStripMenuItem item in _menu.Items)
                if (item.Text.Replace("&", "") == menu)
                    item.DropDownItems.Add(text, null, (s, e) =>
                    {
                        try { open(); }
                        catch (Exception ex)
                        {
                            var errorForm = new Obtaza.Windows.Forms.v2.Forms.AdvancedErrorDisplayForm();
                            errorForm.InitializeForm(ex, text);
                            errorForm.ShowDialog(this);
                        }
                    });
        }
    }
}

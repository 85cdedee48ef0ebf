/*
 * Shows transaction summary rows with net, tax and gross sales, lodgements and till difference,
 * totalled and grouped by restaurant. The first column shows a posted marker drawn by the nested
 * RecordPostediewer. Its IsPosted property receives each Posted cell value and switches between
 * the Sage icon and a blank one.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Drawing;
using Xceed.Grid;
using Xceed.Grid.Viewers;

using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.Retail.BusinessObjects;



namespace Obtaza.PrideLia.Retail.UI.Grids
{
    public class TransactionSummaryGrid : XGridBase
    {

        #region Public methods
        public void InitializeGrid()
        {
            IsReadOnly = true;
            GroupSummaryRow = true;
            InitializeGrid(TransactionManager.GetTransactionSummaryEmptyTable(), "Shop");
                       
            // The Posted column has an empty title and a width of 23, just room for the icon.
            ShowColumn("Posted", 0, "", 23);
            ShowColumn("Shop", 1, "Restaurant", 150);
            ShowColumn("TransactionDate", 2, "Date", 90);

            ShowColumn("SalesNetValue", 3, "Sales Net", 100).FormatSpecifier = "N2";
            ShowColumn("SalesTaxValue", 4, "Sales Tax", 100).FormatSpecifier = "N2";
            ShowColumn("SalesGrossValue", 5, "Sales Gross", 100).FormatSpecifier = "N2";
            ShowColumn("ReceiptValue", 6, "Lodgements", 100).FormatSpecifier = "N2";
            ShowColumn("TillDifference", 7, "Difference", 100).FormatSpecifier = "N2";
            
            InitializeSummaryRow("N2");
            FormatSummaryCell("SalesNetValue");
            FormatSummaryCell("SalesTaxValue");
            FormatSummaryCell("SalesGrossValue");
            FormatSummaryCell("ReceiptValue");
            FormatSummaryCell("TillDifference");

            // Each Posted cell value is passed to the viewer's IsPosted property, whose setter
            // redraws the icon.
            Columns["Posted"].CellViewerManager = new CellViewerManager(new RecordPostediewer(), "IsPosted");
                                              
            GroupBy("Shop");  
            InitializeBaseContextMenu();
        }

        public void RefreshGrid(DataTable dataSource)
        {
            base.RefreshGrid(dataSource, "TransactionID");
        }

        #endregion

     
        #region RecordPostediewer
        public class RecordPostediewer : PictureBox
        {
            /// <summary>
            /// Changed only through IsPosted, so the image follows the last value given.
            /// </summary>
            bool _isPosted;
            public bool IsPosted
            {
                get { return _isPosted; }
                set
                {
                    _isPosted = value;
                    RefreshIcon();
                }
            }

            public RecordPostediewer()
            {
                SizeMode = PictureBoxSizeMode.Zoom;
            }

            private void RefreshIcon()
            {
                // An exception while loading the icon is swallowed, and the previous image stays.
                try
                {
                    if (_isPosted)
                    {
                        Image = Icons.Sage.ToBitmap();
                    }
                    else
                    {
                        Image = Icons.BlankIcon.ToBitmap();
                    }
                }
                catch (Exception)
                {
                }
            }


        }
        #endregion


    }
}

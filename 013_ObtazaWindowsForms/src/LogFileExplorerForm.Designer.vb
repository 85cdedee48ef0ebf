<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogFileExplorerForm
    Inherits Obtaza.Windows.Forms.BaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogFileExplorerForm))
        Me.celldataRowTemplate1CustomerAccountNumber = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1ItemCode = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1ItemDescription = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1SellingPrice = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1IsRegularSale = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1AgreedQuantity = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1LastOrderQuantity = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1RowDeleted = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1TotalGrossValue = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1TotalNetValue = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1TotalTaxValue = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1CustomerAccountID = New Xceed.Grid.DataCell
        Me.celldataRowTemplate1StockItemID = New Xceed.Grid.DataCell
        Me.cellColumnManagerRow2CustomerAccountNumber = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2ItemCode = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2ItemDescription = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2SellingPrice = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2IsRegularSale = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2AgreedQuantity = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2LastOrderQuantity = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2RowDeleted = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2TotalGrossValue = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2TotalNetValue = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2TotalTaxValue = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2CustomerAccountID = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow2StockItemID = New Xceed.Grid.ColumnManagerCell
        Me.cellxgridStockItemInsertionRowCustomerAccountNumber = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowItemCode = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowItemDescription = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowSellingPrice = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowIsRegularSale = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowAgreedQuantity = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowLastOrderQuantity = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowRowDeleted = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowTotalGrossValue = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowTotalNetValue = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowTotalTaxValue = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowCustomerAccountID = New Xceed.Grid.InsertionCell
        Me.cellxgridStockItemInsertionRowStockItemID = New Xceed.Grid.InsertionCell
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.CutToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.CopyToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.PasteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl
        Me.xgridFiles = New Obtaza.Windows.Forms.XGrid.XGridControl
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        CType(Me.xgridFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'celldataRowTemplate1CustomerAccountNumber
        '
        '
        'celldataRowTemplate1ItemCode
        '
        '
        'celldataRowTemplate1ItemDescription
        '
        '
        'celldataRowTemplate1SellingPrice
        '
        '
        'celldataRowTemplate1IsRegularSale
        '
        '
        'celldataRowTemplate1AgreedQuantity
        '
        '
        'celldataRowTemplate1LastOrderQuantity
        '
        '
        'celldataRowTemplate1RowDeleted
        '
        '
        'celldataRowTemplate1TotalGrossValue
        '
        '
        'celldataRowTemplate1TotalNetValue
        '
        '
        'celldataRowTemplate1TotalTaxValue
        '
        '
        'celldataRowTemplate1CustomerAccountID
        '
        '
        'celldataRowTemplate1StockItemID
        '
        '
        'cellColumnManagerRow2CustomerAccountNumber
        '
        '
        'cellColumnManagerRow2ItemCode
        '
        '
        'cellColumnManagerRow2ItemDescription
        '
        '
        'cellColumnManagerRow2SellingPrice
        '
        '
        'cellColumnManagerRow2IsRegularSale
        '
        '
        'cellColumnManagerRow2AgreedQuantity
        '
        '
        'cellColumnManagerRow2LastOrderQuantity
        '
        '
        'cellColumnManagerRow2RowDeleted
        '
        '
        'cellColumnManagerRow2TotalGrossValue
        '
        '
        'cellColumnManagerRow2TotalNetValue
        '
        '
        'cellColumnManagerRow2TotalTaxValue
        '
        '
        'cellColumnManagerRow2CustomerAccountID
        '
        '
        'cellColumnManagerRow2StockItemID
        '
        '
        'cellxgridStockItemInsertionRowCustomerAccountNumber
        '
        '
        'cellxgridStockItemInsertionRowItemCode
        '
        '
        'cellxgridStockItemInsertionRowItemDescription
        '
        '
        'cellxgridStockItemInsertionRowSellingPrice
        '
        '
        'cellxgridStockItemInsertionRowIsRegularSale
        '
        '
        'cellxgridStockItemInsertionRowAgreedQuantity
        '
        '
        'cellxgridStockItemInsertionRowLastOrderQuantity
        '
        '
        'cellxgridStockItemInsertionRowRowDeleted
        '
        '
        'cellxgridStockItemInsertionRowTotalGrossValue
        '
        '
        'cellxgridStockItemInsertionRowTotalNetValue
        '
        '
        'cellxgridStockItemInsertionRowTotalTaxValue
        '
        '
        'cellxgridStockItemInsertionRowCustomerAccountID
        '
        '
        'cellxgridStockItemInsertionRowStockItemID
        '
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.OpenToolStripButton, Me.SaveToolStripButton, Me.PrintToolStripButton, Me.toolStripSeparator, Me.CutToolStripButton, Me.CopyToolStripButton, Me.PasteToolStripButton, Me.toolStripSeparator1, Me.HelpToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1071, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'NewToolStripButton
        '
        Me.NewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewToolStripButton.Image = CType(resources.GetObject("NewToolStripButton.Image"), System.Drawing.Image)
        Me.NewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolStripButton.Name = "NewToolStripButton"
        Me.NewToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.NewToolStripButton.Text = "&New"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Image = CType(resources.GetObject("OpenToolStripButton.Image"), System.Drawing.Image)
        Me.OpenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        Me.OpenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.OpenToolStripButton.Text = "&Open"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Image = CType(resources.GetObject("SaveToolStripButton.Image"), System.Drawing.Image)
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.SaveToolStripButton.Text = "&Save"
        '
        'PrintToolStripButton
        '
        Me.PrintToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintToolStripButton.Image = CType(resources.GetObject("PrintToolStripButton.Image"), System.Drawing.Image)
        Me.PrintToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintToolStripButton.Name = "PrintToolStripButton"
        Me.PrintToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PrintToolStripButton.Text = "&Print"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'CutToolStripButton
        '
        Me.CutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CutToolStripButton.Image = CType(resources.GetObject("CutToolStripButton.Image"), System.Drawing.Image)
        Me.CutToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CutToolStripButton.Name = "CutToolStripButton"
        Me.CutToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.CutToolStripButton.Text = "C&ut"
        '
        'CopyToolStripButton
        '
        Me.CopyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CopyToolStripButton.Image = CType(resources.GetObject("CopyToolStripButton.Image"), System.Drawing.Image)
        Me.CopyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyToolStripButton.Name = "CopyToolStripButton"
        Me.CopyToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.CopyToolStripButton.Text = "&Copy"
        '
        'PasteToolStripButton
        '
        Me.PasteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PasteToolStripButton.Image = CType(resources.GetObject("PasteToolStripButton.Image"), System.Drawing.Image)
        Me.PasteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PasteToolStripButton.Name = "PasteToolStripButton"
        Me.PasteToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PasteToolStripButton.Text = "&Paste"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'HelpToolStripButton
        '
        Me.HelpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpToolStripButton.Image = CType(resources.GetObject("HelpToolStripButton.Image"), System.Drawing.Image)
        Me.HelpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        Me.HelpToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.HelpToolStripButton.Text = "He&lp"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 464)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1071, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        '
        'SplitContainerControl1.Panel1
        '
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.xgridFiles)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        '
        'SplitContainerControl1.Panel2
        '
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.WebBrowser1)
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(1071, 439)
        Me.SplitContainerControl1.SplitterPosition = 321
        Me.SplitContainerControl1.TabIndex = 2
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'xgridFiles
        '
        Me.xgridFiles.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.xgridFiles.DataRowTemplate = Me.dataRowTemplate1
        Me.xgridFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgridFiles.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xgridFiles.InsertionRow = Nothing
        Me.xgridFiles.Location = New System.Drawing.Point(0, 0)
        Me.xgridFiles.Name = "xgridFiles"
        Me.xgridFiles.ReadOnly = True
        Me.xgridFiles.RowSelectorPane.Visible = False
        Me.xgridFiles.Size = New System.Drawing.Size(321, 439)
        Me.xgridFiles.TabIndex = 0
        '
        'dataRowTemplate1
        '
        '
        'ColumnManagerRow1
        '
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(744, 439)
        Me.WebBrowser1.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "outlook_folder.ico")
        Me.ImageList1.Images.SetKeyName(1, "folder_open.ico")
        Me.ImageList1.Images.SetKeyName(2, "110.ico")
        Me.ImageList1.Images.SetKeyName(3, "IR FTP.ico")
        '
        'LogFileExplorerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1071, 486)
        Me.Controls.Add(Me.SplitContainerControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "LogFileExplorerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Log file explorer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.xgridFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents celldataRowTemplate1CustomerAccountNumber As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1ItemCode As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1ItemDescription As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1SellingPrice As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1IsRegularSale As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1AgreedQuantity As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1LastOrderQuantity As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1RowDeleted As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1TotalGrossValue As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1TotalNetValue As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1TotalTaxValue As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow2CustomerAccountNumber As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2ItemCode As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2ItemDescription As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2SellingPrice As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2IsRegularSale As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2AgreedQuantity As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2LastOrderQuantity As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2RowDeleted As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2TotalGrossValue As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2TotalNetValue As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2TotalTaxValue As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellxgridStockItemInsertionRowCustomerAccountNumber As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowItemCode As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowItemDescription As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowSellingPrice As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowIsRegularSale As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowAgreedQuantity As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowLastOrderQuantity As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowRowDeleted As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowTotalGrossValue As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowTotalNetValue As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowTotalTaxValue As Xceed.Grid.InsertionCell
    Friend WithEvents celldataRowTemplate1CustomerAccountID As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1StockItemID As Xceed.Grid.DataCell
    Friend WithEvents cellColumnManagerRow2CustomerAccountID As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow2StockItemID As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellxgridStockItemInsertionRowCustomerAccountID As Xceed.Grid.InsertionCell
    Friend WithEvents cellxgridStockItemInsertionRowStockItemID As Xceed.Grid.InsertionCell
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents NewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CopyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PasteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents xgridFiles As Obtaza.Windows.Forms.XGrid.XGridControl
    Friend WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Friend WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
End Class

' Shows any bound data source in a read-only grid, with a print preview and an Excel export on top
' of it. InitializeForm binds the source and stores it in _dataSource, which SetColumnState then
' reads to hide columns marked with the hidden-column or primary-key attributes. DataTable and
' DataView sources skip that step. The form title gains a row count after binding. The toolbar
' handlers then act on the same grid.
Imports Obtaza.Windows.Forms.XGrid.XGridControl
Imports Obtaza.Windows.Forms.XGrid
Imports Xceed.Grid.Reporting
Imports System.Drawing.Printing
Public Class DataViewerForm

    ''' <summary>
    ''' Kept so SetColumnState can enumerate the same object the grid is bound to.
    ''' </summary>
    Private _dataSource As Object


    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub InitializeForm(ByRef dataSource As Object)
        Me.InitializeGrid(dataSource)
    End Sub

    Public ReadOnly Property XGridControl() As XGridControl
        Get
            Return xgrid
        End Get
    End Property


    Private Sub InitializeGrid(ByRef dataSource As Object)
        _dataSource = dataSource
        ' BeginInit and EndInit group the binding and style changes into one initialisation pass.
        With xgrid
            .BeginInit()
            .AutoCreateColumns = True
            .SetDataBinding(dataSource, "")
            .ApplyVisualStyleSheet1()
            .ReadOnly = True
            .EndInit()
        End With

        ' By default, just hide all DB related columns
        If Not (TypeOf dataSource Is DataTable _
            OrElse TypeOf dataSource Is DataView) Then
            ' Errors here are ignored, so a source that is not enumerable, or a column lookup that
            ' fails, leaves every column visible.
            Try
                Me.SetColumnState()
            Catch ex As Exception
                ' Just ignore...
            End Try
        End If

        ' Appends the count to the current title; for example, "Orders" with 3 rows becomes
        ' "Orders: [3] entries".
        Me.Text = String.Format("{0}: [{1}] entries", Me.Text, Me.xgrid.DataRows.Count)
    End Sub

    Private Sub SetColumnState()
        For Each item In CType(_dataSource, System.Collections.IEnumerable)
            For Each prop As Reflection.PropertyInfo In item.GetType.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                Dim attributes() As Object
                attributes = prop.GetCustomAttributes(GetType(CodeBase.Attributes.HiddenColumnAttribute), True)

                ' The primary-key attribute is checked only when no hidden-column attribute is
                ' found; either one hides the column.
                If attributes.Length = 0 Then
                    attributes = prop.GetCustomAttributes(GetType(CodeBase.Attributes.PrimaryKeyAttribute), True)
                End If

                If attributes.Length <> 0 Then
                    Me.xgrid.GetColumn(prop.Name).Visible = False
                End If

            Next
            ' Only the first item's type is examined; an empty source hides nothing.
            Exit For
        Next
    End Sub

    Private Sub toolPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolPreview.Click
        Try
            CursorBusy()
            Dim report As New Report(xgrid)
            Dim pv As Font
            Dim ps As PrinterSettings

            pv = New Font("Arial", 9)
            xgrid.ReportStyle.Font = pv
            ' The column header row is repeated at the top of every printed page.
            ColumnManagerRow1.ReportStyle.RepeatOnEachPage = True
            ColumnManagerRow1.ReportStyle.BackColor = Color.DarkGray
            ColumnManagerRow1.ReportStyle.ForeColor = Color.White
            ColumnManagerRow1.ReportStyle.Font = New Font("Verdana", 10.0!, FontStyle.Bold)
            ColumnManagerRow1.ReportStyle.WordWrap = True
            ColumnManagerRow1.ReportStyle.RowHeightExpansion = RowHeightExpansion.ToFitExpandedContent
            ColumnManagerRow1.ReportStyle.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center
            ColumnManagerRow1.ReportStyle.VerticalAlignment = Xceed.Grid.VerticalAlignment.Center

            report.ReportStyleSheet.PageHeader.BottomBorder.Thickness = ReportLineThickness.Medium
            report.ReportStyleSheet.PageHeader.BottomMargin = 5
            report.ReportStyleSheet.PageHeader.Font = New Font(xgrid.ReportStyle.Font.FontFamily, 12, FontStyle.Bold)
            report.ReportStyleSheet.PageHeader.LeftElement.TextFormat = "%Title%"

            ' The page number is padded to three digits, so page 7 prints as "007".
            report.ReportStyleSheet.PageHeader.RightElement.TextFormat = "Page : %Page format=000%" + System.Environment.NewLine + "Date : %DateTime format=g%"

            ps = New PrinterSettings
            ' Landscape gives wide grids more room across the page.
            ps.DefaultPageSettings.Landscape = True
            report.PrintPreview(ps)
        Catch ex As Exception
            HandleError(ex)
        Finally
            ' The cursor is reset even when the preview fails.
            CursorDefault()
        End Try
    End Sub

    Private Sub toolExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolExport.Click
        Try
            CursorBusy()
            ' The file is written to the application's own directory.
            xgrid.ExportToExcel(My.Application.Info.DirectoryPath)
        Catch ex As Exception
            HandleError(ex)
        Finally
            CursorDefault()
        End Try
    End Sub

End Class

''' <summary>
''' Writes a grid to an Excel (XML spreadsheet) file.
''' </summary>
Public Class XLExporter

    Private _grid As XGrid.XGridControl

    Public Sub New(ByVal grid As XGrid.XGridControl)
        _grid = grid
    End Sub

    ''' <summary>
    ''' Writes the grid, with its column titles, to the file.
    ''' </summary>
    Public Sub Export(ByVal fileName As String)
        Dim exporter As New Xceed.Grid.Exporting.ExcelExporter()
        exporter.IncludeColumnHeaders = True
        exporter.Export(_grid, fileName)
    End Sub

End Class

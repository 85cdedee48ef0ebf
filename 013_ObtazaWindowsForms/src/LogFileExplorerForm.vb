' Lists the .xml files of a log directory in a grid sorted on creation time and shows the selected
' file in an embedded browser. InitializeForm must run first, because both the grid setup and
' PreviewFile read the stored path.
Imports System.IO

Public Class LogFileExplorerForm
    Private _logPath As String

    Public Function InitializeForm(ByVal logPath As String) As Boolean
        MyBase.InitializeForm(False)
        ' The path is stored before InitializeGridControl runs, because that method builds its
        ' DirectoryInfo from it.
        _logPath = logPath
        InitializeGridControl()
        Return True
    End Function

    Private Sub InitializeGridControl()
        Dim directoryInfo As DirectoryInfo
        directoryInfo = New DirectoryInfo(_logPath)

        ' A missing directory throws here, so InitializeForm never reaches Return True.
        If Not (directoryInfo.Exists) Then
            Throw New Exception(String.Format("Directory specified for log path '{0}' does not exists", _logPath))
        End If

        ' Only top-level *.xml files are listed; if there are none, the first-row selection below
        ' is skipped.
        xgridFiles.DataSource = directoryInfo.GetFiles("*.xml")
        xgridFiles.HideAllColumns()
        xgridFiles.ApplyVisualStyleSheetMMS()
        xgridFiles.ShowColumn("Name", 0, "Name", 250)
        xgridFiles.ShowColumn("CreationTime", 1, "Date", 120).FormatSpecifier = "dd/MM/yy HH:mm"
        xgridFiles.SortedColumns.Add(xgridFiles.GetColumn("CreationTime"), False)

        ' The handler is attached before the first row is selected, so that selection can reach
        ' PreviewFile.
        AddHandler xgridFiles.CurrentRowChanged, AddressOf PreviewFile

        If xgridFiles.DataRows.Count > 0 Then xgridFiles.CurrentRow = xgridFiles.DataRows(0)
    End Sub

    Private Sub PreviewFile(ByVal sender As Object, ByVal e As EventArgs)
        Dim path As String
        Try
            CursorBusy()
            If xgridFiles.IsCurrentRowDataRow() Then
                path = Obtaza.CodeBase.MyFile.Join(_logPath, xgridFiles.GetCellValueAsString("Name", xgridFiles.CurrentRow))
                WebBrowser1.Navigate(path)
            End If
        Catch ex As Exception
            ' Errors are reported instead of leaving the event handler, and Finally restores the
            ' cursor either way.
            HandleError(ex)
        Finally
            CursorDefault()
        End Try
    End Sub
End Class

Namespace WindowsForms

    ''' <summary>
    ''' Shares the WindowsForms collection so xUnit runs these form tests one at a time rather than
    ''' in parallel with the other form tests.
    ''' </summary>
    <Collection("WindowsForms")>
    Public Class LogFileExplorerFormTests

        <Fact>
        Public Sub ListsTheXmlLogsNewestFirstAndShowsTheChosenOne()
            Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Directory.CreateDirectory(folder)
            File.WriteAllText(Path.Combine(folder, "old.xml"), "<log/>")
            ' Waits over a second so the two logs get distinct write times and newest-first order
            ' cannot tie.
            Threading.Thread.Sleep(1100)
            File.WriteAllText(Path.Combine(folder, "new.xml"), "<log/>")
            ' A non-XML file that the grid must leave out.
            File.WriteAllText(Path.Combine(folder, "notes.txt"), "not a log")

            Dim form As New Obtaza.Windows.Forms.LogFileExplorerForm
            Using driver As New FormDriver(form)
                form.InitializeForm(folder)
                Dim grid = driver.Find(Of Obtaza.Windows.Forms.XGrid.XGridControl)("xgridFiles")

                Assert.Equal({"new.xml", "old.xml"}, grid.DataRows.Select(Function(r) CStr(r.Cells("Name").Value)).ToArray())
                ' Choosing a log previews it; Mono has no browser engine, so its page stays blank here.
                grid.CurrentRow = grid.DataRows(1)
                Assert.Equal("old.xml", grid.GetCellValueAsString("Name", grid.CurrentRow))
                ' The driver's timer closes and counts any modal dialog, so zero means no message
                ' box appeared.
                Assert.Equal(0, driver.MessageBoxes)
            End Using
            Directory.Delete(folder, True)
        End Sub

    End Class

End Namespace

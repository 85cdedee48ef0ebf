Namespace WindowsForms

    <Collection("WindowsForms")>
    Public Class DataViewerFormTests

        Public Class Sale
            Public Property Shop As String
            Public Property Amount As Decimal
        End Class

        <Fact>
        Public Sub ShowsTheListAndExportsIt()
            Dim sales As New List(Of Sale) From {New Sale With {.Shop = "Leeds", .Amount = 12.5D}, New Sale With {.Shop = "York", .Amount = 7D}}
            Dim form As New Obtaza.Windows.Forms.DataViewerForm
            form.InitializeForm(sales)
            Using driver As New FormDriver(form)
                ' The title reports the number of entries in the list given, two here.
                Assert.Equal("Data Viewer: [2] entries", form.Text)
                ' Grid cells are found by the property name of the listed objects.
                Assert.Equal("York", form.XGridControl.DataRows(1).Cells("Shop").Value)

                Dim folder As String = Path.GetDirectoryName(form.GetType().Assembly.Location)
                ' Export writes an xgrid_*.xml file into the assembly's folder, so the count
                ' before and after shows that exactly one file was added.
                Dim before As Integer = Directory.GetFiles(folder, "xgrid_*.xml").Length
                driver.Find(Of System.Windows.Forms.ToolStrip)("ToolStrip1").Items("toolExport").PerformClick()
                ' The newest file by write time is taken as the export, then checked for the data
                ' and deleted.
                Dim exported As String = Directory.GetFiles(folder, "xgrid_*.xml").OrderBy(Function(f) File.GetLastWriteTime(f)).Last()
                Assert.Equal(before + 1, Directory.GetFiles(folder, "xgrid_*.xml").Length)
                Assert.Contains("York", File.ReadAllText(exported))
                File.Delete(exported)
            End Using
        End Sub

    End Class

End Namespace

Namespace WindowsForms

    <Collection("WindowsForms")>
    Public Class AddressInputFormTests

        <Fact>
        Public Sub SaveReturnsTheAddressTyped()
            Dim form As New Obtaza.Windows.Forms.AddressInputForm
            form.InitializeForm()
            ' The address is typed in Edit mode, unlike the Add mode the example uses.
            form.FormMode = Obtaza.Windows.Forms.FormDisplayMode.Edit
            Using driver As New FormDriver(form)
                driver.Find(Of System.Windows.Forms.TextBox)("txtLine1").Text = "1 High Street"
                driver.Find(Of System.Windows.Forms.TextBox)("txtLine4").Text = "Leeds"
                driver.Find(Of System.Windows.Forms.TextBox)("txtCounty").Text = "West Yorkshire"
                ' Save closes the form with OK after one message box, and the typed lines stay
                ' readable as properties.
                driver.Find(Of Obtaza.Windows.Forms.Button)("btnSave").PerformClick()

                Assert.Equal(System.Windows.Forms.DialogResult.OK, form.DialogResult)
                Assert.Equal(1, driver.MessageBoxes)
                Assert.Equal("1 High Street", form.AddressLine1)
                Assert.Equal("Leeds", form.AddressLine4)
                Assert.Equal("West Yorkshire", form.County)
            End Using
        End Sub

    End Class

End Namespace

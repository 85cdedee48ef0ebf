Namespace WindowsForms

    <Collection("WindowsForms")>
    Public Class BaseFormTests

        ''' <summary>A form of the program that meets an error; it keeps the entry it is given to save.</summary>
        Private Class FailingForm
            Inherits Obtaza.Windows.Forms.BaseForm

            Public Entry As Obtaza.Diagnostics.SysEventEntry

            Public Sub Fail()
                Try
                    Throw New InvalidOperationException("The shop file is locked.")
                Catch ex As Exception
                    HandleError(ex)
                End Try
            End Sub

            Protected Overrides Sub OnCreateEventEntry(ByVal entryInfo As Obtaza.Diagnostics.SysEventEntry)
                Entry = entryInfo
            End Sub
        End Class

        <Fact>
        Public Sub HandleErrorShowsTheErrorAndRecordsIt()
            Dim form As New FailingForm
            Using driver As New FormDriver(form)
                form.Fail()

                Assert.Equal(1, driver.MessageBoxes)
                Assert.Equal("The shop file is locked.", form.Entry.Description)
                Assert.Equal(Obtaza.Diagnostics.EventEntryType.Error, form.Entry.EventType)
                Assert.Contains("Fail", form.Entry.TechnicalInfo)
                Assert.NotEmpty(form.Entry.ScreenState)
            End Using
        End Sub

    End Class

End Namespace

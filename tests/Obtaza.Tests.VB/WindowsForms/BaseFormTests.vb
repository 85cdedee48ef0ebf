Imports System.Data.SqlClient

Namespace WindowsForms

    <Collection("WindowsForms")>
    Public Class BaseFormTests

        ''' <summary>A form of the program that meets an error.</summary>
        Private Class FailingForm
            Inherits Obtaza.Windows.Forms.BaseForm

            ''' <summary>
            ''' The exception is thrown and caught here, so HandleError gets a stack trace naming
            ''' Fail, which the TechnicalInfo assertion looks for.
            ''' </summary>
            Public Sub Fail(ByVal message As String)
                Try
                    Throw New InvalidOperationException(message)
                Catch ex As Exception
                    HandleError(ex)
                End Try
            End Sub
        End Class

        <Fact>
        Public Sub HandleErrorShowsTheErrorAndWritesItToSysEventEntry()
            ' Connect also sets EventManager.DataServer, where HandleError writes the entry read
            ' back below.
            Security.SecurityDatabase.Connect()
            ' The Guid makes the description unique, so the query finds only this entry.
            Dim message As String = "The shop file is locked " & Guid.NewGuid().ToString("N")
            Dim form As New FailingForm
            Using driver As New FormDriver(form)
                form.Fail(message)

                Assert.Equal(1, driver.MessageBoxes)
            End Using

            Dim server As Obtaza.Data.Core.ServerConnection = Obtaza.Diagnostics.EventManager.DataServer
            Dim cmd As New SqlCommand("SELECT EventType, TechnicalInfo, ScreenState FROM SysEventEntry WHERE Description = @Description", server.ActiveConnection, server.ActiveTransaction)
            cmd.Parameters.AddWithValue("Description", message)
            Using reader As SqlDataReader = cmd.ExecuteReader()
                Assert.True(reader.Read())
                Assert.Equal(CInt(Obtaza.Diagnostics.EventEntryType.Error), reader.GetInt32(0))
                Assert.Contains("Fail", reader.GetString(1))
                ' By default the entry carries a screen image in ScreenState.
                Assert.NotEmpty(CType(reader(2), Byte()))
            End Using

            ' With screen capture switched off, the entry is written without a screen image.
            Dim plainMessage As String = "The shop file is locked " & Guid.NewGuid().ToString("N")
            Dim plainForm As New FailingForm With {.EnableScreenCaptureForEventEntry = False}
            Using driver As New FormDriver(plainForm)
                plainForm.Fail(plainMessage)
            End Using
            ' The same command is run again with only the parameter value changed.
            cmd.Parameters("Description").Value = plainMessage
            Using reader As SqlDataReader = cmd.ExecuteReader()
                Assert.True(reader.Read())
                Assert.True(reader.IsDBNull(2))
            End Using
        End Sub

    End Class

End Namespace

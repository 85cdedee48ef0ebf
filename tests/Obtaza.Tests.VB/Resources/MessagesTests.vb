Imports Obtaza.Resources.v2

Namespace Resources

    Public Class MessagesTests

        <Fact>
        Public Sub FolderValidationError_NamesTheFolderAndTheCause()
            Dim text As String = Messages.ErrorMsg_FolderValidationError("C:\Logs", New IOException("Access denied"))

            Assert.Contains("C:\Logs", text)
            Assert.EndsWith("Access denied", text)
            Assert.Contains(Environment.NewLine & Environment.NewLine & "Folder Specified:", text)
        End Sub

    End Class

End Namespace

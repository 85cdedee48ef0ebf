''' <summary>
''' The standard message dialogs of the library: information, error and confirmation boxes
''' captioned with the product name.
''' </summary>
Public NotInheritable Class MyMessageBox

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Caption of every box: the product name, or the assembly name when that is blank.
    ''' </summary>
    Private Shared ReadOnly Property Caption() As String
        Get
            If My.Application.Info.ProductName.Trim() = String.Empty Then Return My.Application.Info.AssemblyName
            Return My.Application.Info.ProductName
        End Get
    End Property

    ''' <summary>
    ''' Shows an information message.
    ''' </summary>
    Public Shared Sub Show(ByVal message As String)
        MessageBox.Show(message, Caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Shows an error message.
    ''' </summary>
    Public Shared Sub ErrorBox(ByVal message As String)
        MessageBox.Show(message, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Asks the user a Yes/No question; True when the answer is Yes.
    ''' </summary>
    Public Shared Function IsConfirmed(ByVal message As String) As Boolean
        Return MessageBox.Show(message, Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes
    End Function

    ''' <summary>
    ''' Asks whether the user really wants to cancel and lose the changes; True when Yes.
    ''' </summary>
    Public Shared Function ConfirmCancel() As Boolean
        Return IsConfirmed("Are you sure you wish to cancel and lose all your changes?")
    End Function

    ''' <summary>
    ''' Tells the user that the save went through.
    ''' </summary>
    Public Shared Sub SaveCompleted()
        Show("Save was successfully completed.")
    End Sub

End Class

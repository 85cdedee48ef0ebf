' Drop-down list filled by Databind with the users from SysUsers.Load, showing DisplayName and
' yielding SysUserId.
Option Strict On
Option Explicit On 
Public Class UserComboBox
    Inherits ComboBox


    Public Sub Databind()
        Dim userList As New SysUsers
        userList.Load()

        DataSource = userList
        DisplayMember = "DisplayName"
        ValueMember = "SysUserId"
    End Sub

    Public Sub New()

        DropDownStyle = ComboBoxStyle.DropDownList

    End Sub

End Class

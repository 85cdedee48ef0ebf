Imports Obtaza.Security.Views

''' <summary>
''' A role that users are given; it carries the menu rights of its members.
''' </summary>
Public Class SysRole
    Inherits PersistentSysRole

#Region " Functions "

    ''' <summary>
    ''' The menu groups this role may use, with their menu texts.
    ''' </summary>
    Public Function MenuGroups() As RoleMenuGroupViews
        Dim returnValue As New RoleMenuGroupViews
        returnValue.Load(SysRoleID)
        Return returnValue
    End Function

#End Region

End Class

Imports Obtaza.Security.Views

''' <summary>
''' One menu group that a role may use.
''' </summary>
Public Class RoleMenuGroup
    Inherits PersistentSysRoleMenuGroup

#Region " Functions "

    ''' <summary>
    ''' The items of this group that the role may use, with their menu texts.
    ''' </summary>
    Public Function MenuGroupItems() As RoleMenuGroupItemViews
        Dim returnValue As New RoleMenuGroupItemViews
        returnValue.Load(SysRoleId, SysMenuGroupNo)
        Return returnValue
    End Function

#End Region

End Class

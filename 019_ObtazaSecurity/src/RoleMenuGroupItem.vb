''' <summary>
''' One menu item of a group that a role may use.
''' </summary>
Public Class RoleMenuGroupItem
    Inherits PersistentSysRoleMenuGroupItem
End Class

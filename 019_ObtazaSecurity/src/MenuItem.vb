''' <summary>
''' One item of a menu group.
''' </summary>
Public Class MenuItem
    Inherits PersistentSysMenuGroupItem
End Class

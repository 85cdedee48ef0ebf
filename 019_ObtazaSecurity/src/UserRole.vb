Imports Obtaza.Data.Core

''' <summary>
''' Adds nothing to PersistentSysUserRole, so all its behavior comes from that base class.
''' </summary>
Public Class UserRole
    Inherits PersistentSysUserRole
End Class

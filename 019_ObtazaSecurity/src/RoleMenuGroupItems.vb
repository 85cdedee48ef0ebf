' Collection of role menu items whose AddNewCore returns each new item already marked Added, so
' saving it inserts a row.
Option Strict On
Option Explicit On
Imports Obtaza.Data.Core

''' <summary>
''' Menu items assigned to roles, always working through Application.DataServer.
''' </summary>
Public Class RoleMenuGroupItems
    Inherits PersistentSysRoleMenuGroupItemCollection(Of RoleMenuGroupItem)

#Region " Constructors "

    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub

#End Region

#Region " Overrides "
    Protected Overrides Function AddNewCore() As Object
        Dim newObject As RoleMenuGroupItem = CType(MyBase.AddNewCore(), RoleMenuGroupItem)
        ' Set after the base creates the item, so whatever row state the base gave it is replaced
        ' with Added.
        newObject.RowState = DataRowState.Added
        Return newObject
    End Function
#End Region

End Class

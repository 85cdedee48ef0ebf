Imports Obtaza.Data.Core

''' <summary>
''' A menu group of the program, such as a top-level menu.
''' </summary>
Public Class MenuGroup
    Inherits PersistentSysMenuGroup

#Region " Functions "

    ''' <summary>
    ''' The items of this group in menu order.
    ''' </summary>
    Public Function MenuItems() As List(Of MenuItem)
        Dim allItems As New PersistentSysMenuGroupItemCollection(Of MenuItem)(Application.DataServer)
        allItems.Load()
        Return allItems.Where(Function(item) item.SysMenuGroupNo = SysMenuGroupNo).OrderBy(Function(item) item.OrderNo).ToList()
    End Function

#End Region

End Class

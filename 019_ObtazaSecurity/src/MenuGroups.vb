Option Strict On
Option Explicit On
Imports Obtaza.Data.Core

''' <summary>
''' Every menu group of the program, bound to Application.DataServer.
''' </summary>
Public Class MenuGroups
    Inherits PersistentSysMenuGroupCollection(Of MenuGroup)

#Region " Constructors "

    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub

#End Region

End Class

Option Strict On
Option Explicit On
Imports Obtaza.Data.Core

''' <summary>
''' Logins, bound to Application.DataServer.
''' </summary>
Public Class SysLogins
    Inherits PersistentSysLoginCollection(Of SysLogin)

#Region " Constructors "

    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub

#End Region

#Region " Overrides "
    Protected Overrides Function AddNewCore() As Object
        Dim newObject As SysLogin = CType(MyBase.AddNewCore(), SysLogin)
        ' New items are marked Added so that saving them inserts rows.
        newObject.RowState = DataRowState.Added
        Return newObject
    End Function
#End Region

End Class

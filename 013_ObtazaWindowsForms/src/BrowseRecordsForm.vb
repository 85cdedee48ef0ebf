#Region " Namespaces "


#End Region

''' <summary>
''' Derived windows form that provides the standard presentation
''' mechanism for browsing all records within a particular table.
''' </summary>
''' <remarks>
''' Provides ability to add / update and delete records.
''' </remarks>
Partial Public Class BrowseRecordsForm


#Region " Form initialization "

    ''' <summary>
    ''' Opens as a fixed dialog in View mode. The OkCancel panel keeps its buttons visible,
    ''' since only SaveCancelClose panels change with mode.
    ''' </summary>
    Public Sub InitializeForm()
        MyBase.InitializeForm(True)
        'Set the form mode
        FormMode = FormDisplayMode.View
    End Sub

#End Region

End Class

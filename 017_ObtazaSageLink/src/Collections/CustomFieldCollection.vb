Namespace Collections
    Public Class CustomFieldCollection
        Inherits Global.System.Collections.Generic.List(Of ObjectStore.CustomField)

        ''' <summary>
        ''' Matches ignoring surrounding spaces and case and returns the first match. It returns
        ''' Nothing rather than throwing when no field matches.
        ''' </summary>
        Default Overloads ReadOnly Property Item(ByVal fieldName As String) As ObjectStore.CustomField
            Get
                For Each cf As Obtaza.SageLink.ObjectStore.CustomField In Me
                    If cf.FieldName.Trim.ToLower = fieldName.Trim.ToLower Then
                        Return cf
                    End If
                Next
                Return Nothing
            End Get
        End Property
    End Class
End Namespace

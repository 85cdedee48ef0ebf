''' <summary>
''' Two Sage helper operations, typed loosely as Object: validating a nominal specification and
''' looking up a tax code.
''' </summary>
Public Interface IMySage
    Sub ValidateNominalSpecification(ByVal nominalSpecification As Object)
    Function GetTaxCode(ByVal code As String) As Object
End Interface

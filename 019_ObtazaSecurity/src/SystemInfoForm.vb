''' <summary>
''' Declares the class with an empty body, defining no members here.
''' </summary>
Public Class SystemInfoForm

End Class

''' <summary>
''' The state a form shows its data in; BaseForm.FormMode runs the matching hook.
''' </summary>
Public Enum FormDisplayMode
    View
    Add
    Edit
    [ReadOnly]
    ViewOnly
End Enum

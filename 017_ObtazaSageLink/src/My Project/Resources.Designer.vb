Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Obtaza.SageLink.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Account {0} already exists.
        '''</summary>
        Friend ReadOnly Property AccountAlreadyExistMessage() As String
            Get
                Return ResourceManager.GetString("AccountAlreadyExistMessage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Customer account {0} is on hold.
        '''</summary>
        Friend ReadOnly Property CustomerAccountOnHoldMessage() As String
            Get
                Return ResourceManager.GetString("CustomerAccountOnHoldMessage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Nominal specification {0} already exists.
        '''</summary>
        Friend ReadOnly Property DuplicateNominalSpecificationWarningMessage() As String
            Get
                Return ResourceManager.GetString("DuplicateNominalSpecificationWarningMessage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Order number {0} already exists.
        '''</summary>
        Friend ReadOnly Property DuplicateOrderNoMessage() As String
            Get
                Return ResourceManager.GetString("DuplicateOrderNoMessage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Supplier account {0} is on hold.
        '''</summary>
        Friend ReadOnly Property SupplierAccountOnHoldMessage() As String
            Get
                Return ResourceManager.GetString("SupplierAccountOnHoldMessage", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Obtaza.Security.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property BuiltInGroupDeleteMessage() As String
            Get
                Return ResourceManager.GetString("BuiltInGroupDeleteMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BuiltInLoginDisableMessage() As String
            Get
                Return ResourceManager.GetString("BuiltInLoginDisableMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BuiltInRoleDeleteMessage() As String
            Get
                Return ResourceManager.GetString("BuiltInRoleDeleteMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DecryptErrorMessage() As String
            Get
                Return ResourceManager.GetString("DecryptErrorMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ForceLogoutWarningMessage() As String
            Get
                Return ResourceManager.GetString("ForceLogoutWarningMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GroupDeleteConfirmMessage() As String
            Get
                Return ResourceManager.GetString("GroupDeleteConfirmMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidConnectionException() As String
            Get
                Return ResourceManager.GetString("InvalidConnectionException", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property keymgr_dll_Ico6_ico_Ico1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("keymgr_dll_Ico6_ico_Ico1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LoginDisabledMessage() As String
            Get
                Return ResourceManager.GetString("LoginDisabledMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NewLoginAutoDisabledMessage() As String
            Get
                Return ResourceManager.GetString("NewLoginAutoDisabledMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NewUserSetupMessage() As String
            Get
                Return ResourceManager.GetString("NewUserSetupMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RoleDeleteConfirmMessage() As String
            Get
                Return ResourceManager.GetString("RoleDeleteConfirmMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UserRolesNotInitializedMessage() As String
            Get
                Return ResourceManager.GetString("UserRolesNotInitializedMessage", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

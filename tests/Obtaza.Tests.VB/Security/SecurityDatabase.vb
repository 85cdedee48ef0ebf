Imports Obtaza.Data.Core
Imports Obtaza.Security

Namespace Security

    ''' <summary>
    ''' Points the security library once at the SQL Server stand-in that stubs/start-services.sh
    ''' starts (its OBTAZA_SECURITY_CONNECTION), as the example does (the forms' event entries go
    ''' there too), and makes the users and roles the tests work on.
    ''' </summary>
    Friend Module SecurityDatabase

        Friend Sub Connect()
            If Obtaza.Security.Application.DataServer IsNot Nothing Then Return
            Dim server As New ServerConnection
            server.ConnectionString = If(Environment.GetEnvironmentVariable("OBTAZA_SECURITY_CONNECTION"), "Data Source=127.0.0.1,14330;Initial Catalog=ObtazaSecurity;User ID=sa;Password=stand-in;")
            server.Open()
            Obtaza.Security.Application.DataServer = server
            Obtaza.Diagnostics.EventManager.DataServer = server
        End Sub

        ''' <summary>
        ''' A new user, saved with the login made for it.
        ''' </summary>
        Friend Function AddUser() As SysUser
            Connect()
            Dim user As SysUser = New SysUsers().AddNew()
            user.Username = NewName()
            user.FirstName = "Test"
            user.LastName = "User"
            user.Update()
            Return user
        End Function

        Friend Function AddRole() As SysRole
            Connect()
            Dim role As SysRole = New SysRoles().AddNew()
            role.RoleName = NewName()
            role.Description = "Test role"
            role.Enabled = True
            role.DateCreated = DateTime.Now
            role.CreatedBy = SecurityManager.LoginName
            role.Update()
            Return role
        End Function

        Private Function NewName() As String
            Return "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
        End Function

    End Module

End Namespace

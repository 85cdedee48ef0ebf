Imports System.Net
Imports System.Net.Mail

Namespace Global.Obtaza.Common.Logging

    ''' <summary>
    ''' A mail server set up in the AvMailService table, able to send a message with its
    ''' settings.
    ''' </summary>
    Public Class MailService
        Inherits Obtaza.Windows.Forms.PersistentAvMailService

        ''' <summary>
        ''' Sends a message from FromAddress to ToAddresss (and CcAddress) through this server.
        ''' </summary>
        Public Sub SendMail(ByVal subject As String, ByVal body As String)
            Dim message As New MailMessage()
            message.From = New MailAddress(Me.FromAddress)
            message.To.Add(Me.ToAddresss.Replace(";", ","))
            If Me.CcAddress.Trim() <> String.Empty Then message.CC.Add(Me.CcAddress.Replace(";", ","))
            message.Subject = subject
            message.Body = body
            message.IsBodyHtml = Me.IsHtmlBody

            Dim client As New SmtpClient(Me.ServerName, Me.PortNumber)
            client.DeliveryMethod = CType(Me.DeliveryMethod, SmtpDeliveryMethod)
            If client.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then client.PickupDirectoryLocation = Me.PickUpLocation
            client.EnableSsl = Me.SSLEnabled
            If Me.UseNetworkCredential Then client.Credentials = New NetworkCredential(Me.UserName, Me.Password, Me.DomainName)
            Try
                client.Send(message)
            Finally
                message.Dispose()
            End Try
        End Sub

    End Class

End Namespace

' Stand-in for the maker's mail sender (LORVAVEX.PROCNASA.BusinessLayer.CLS_Email and EntityObjects.CLS_EmailSenderInfo;
' not available here): sends through System.Net.Mail to the configured SMTP server, only the members the project calls.
Imports System.Net
Imports System.Net.Mail

Namespace LORVAVEX.PROCNASA.EntityObjects

    ''' <summary>One message and the server to send it through.</summary>
    Public Class CLS_EmailSenderInfo
        Public Property SmtpServer As String = ""
        Public Property SmtpPort As Integer = 25
        Public Property SmtpLogin As String = ""
        Public Property SmtpPassword As String = ""
        Public Property EnableSSL As Boolean
        Public Property UseHtml As Boolean
        Public Property Sender As String = ""
        Public Property DisplayName As String = ""
        Public Property ReceiverList As New System.Collections.Specialized.StringCollection
        Public Property Subject As String = ""
        Public Property Body As String = ""
    End Class

End Namespace

Namespace LORVAVEX.PROCNASA.BusinessLayer

    Public Class CLS_Email

        ''' <summary>Sends the message to every receiver in one mail; a login is used only when one is given.</summary>
        Public Sub SendEmailMessage(ByVal Info As LORVAVEX.PROCNASA.EntityObjects.CLS_EmailSenderInfo)
            Using msg As New MailMessage()
                msg.From = New MailAddress(Info.Sender, Info.DisplayName)
                For Each receiver As String In Info.ReceiverList
                    msg.To.Add(receiver)
                Next
                msg.Subject = Info.Subject
                msg.Body = Info.Body
                msg.IsBodyHtml = Info.UseHtml
                Using client As New SmtpClient(Info.SmtpServer, Info.SmtpPort)
                    client.EnableSsl = Info.EnableSSL
                    If Not String.IsNullOrEmpty(Info.SmtpLogin) Then
                        client.Credentials = New NetworkCredential(Info.SmtpLogin, Info.SmtpPassword)
                    End If
                    client.Send(msg)
                End Using
            End Using
        End Sub

    End Class

End Namespace

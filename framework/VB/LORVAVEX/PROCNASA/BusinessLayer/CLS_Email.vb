Imports System.Net
Imports System.Net.Mail
Imports System.Text.RegularExpressions

Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>E-mail: checks addresses and sends messages through an SMTP server.</summary>
    Public NotInheritable Class CLS_Email

        Private Shared ReadOnly EMAIL_PATTERN As New Regex("^[^@\s]+@[^@\s]+\.[^@\s]+$", RegexOptions.Compiled)

        Private Sub New()
        End Sub

        ''' <summary>True when the text is one e-mail address (name@domain.tld).</summary>
        Public Shared Function IsValidEmailAddress(ByVal Address As String) As Boolean
            If String.IsNullOrWhiteSpace(Address) Then Return False
            Return EMAIL_PATTERN.IsMatch(Address.Trim())
        End Function

        ''' <summary>Sends a message to each address of ToAddresses, with the files given attached.</summary>
        Public Shared Sub SendEmailMessage(ByVal SmtpServer As String, ByVal SmtpPort As Integer, ByVal SmtpLogin As String, ByVal SmtpPassword As String,
                                           ByVal FromAddress As String, ByVal FromName As String, ByVal ToAddresses As List(Of String),
                                           ByVal Subject As String, ByVal Body As String, ByVal HighPriority As Boolean, ByVal IsBodyHtml As Boolean,
                                           ByVal Attachments As List(Of String), ByVal EnableSsl As Boolean)
            Using oMessage As New MailMessage()
                oMessage.From = New MailAddress(FromAddress, FromName)
                For Each sAddress As String In ToAddresses
                    oMessage.To.Add(sAddress.Trim())
                Next
                oMessage.Subject = Subject
                oMessage.Body = Body
                oMessage.IsBodyHtml = IsBodyHtml
                oMessage.Priority = If(HighPriority, MailPriority.High, MailPriority.Normal)
                If Attachments IsNot Nothing Then
                    For Each sFile As String In Attachments
                        oMessage.Attachments.Add(New Attachment(sFile))
                    Next
                End If
                Using oClient As New SmtpClient(SmtpServer, SmtpPort)
                    oClient.EnableSsl = EnableSsl
                    oClient.Credentials = New NetworkCredential(SmtpLogin, SmtpPassword)
                    oClient.Send(oMessage)
                End Using
            End Using
        End Sub

    End Class

End Namespace

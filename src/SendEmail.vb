''' <summary>
''' Sends one HTML mail from the given address to one recipient, logging in to SMTP as the sender
''' with the given password.
''' </summary>
Public Class SendEmail
    Public Sub Sender(FromEmail As String, DisplayName As String, Password As String, ToEmail As String, Body As String, Subject As String, AttachmentPath As String)
        Dim Mail As New Net.Mail.MailMessage(New Net.Mail.MailAddress(FromEmail, DisplayName), New Net.Mail.MailAddress(ToEmail))
        Mail.Subject = Subject
        Mail.Body = Body
        Mail.IsBodyHtml = True
        ' An empty or Nothing path skips the attachment, because VB compares Nothing as equal to
        ' an empty string.
        If AttachmentPath <> "" Then Mail.Attachments.Add(New Net.Mail.Attachment(AttachmentPath))
        Dim Smtp As New Net.Mail.SmtpClient
        Smtp.Credentials = New Net.NetworkCredential(FromEmail, Password)
        Smtp.Send(Mail)
    End Sub
End Class

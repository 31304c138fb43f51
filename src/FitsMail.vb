''' <summary>
''' Wraps a MailMessage created in the constructor with a fixed sender and UTF-8 plain-text
''' encoding. It is filled through the recipient, subject, body and attachment members and then sent
''' over SMTP with SSL by Send. The recipient methods skip null or blank addresses. Unless told to
''' clear them, Send adds the default sender address as a BCC when none was set. Close disposes and
''' drops the message, so it must be the last call.
''' </summary>
Friend Class FitsMail
    Private _mail As System.Net.Mail.MailMessage
    Private Const _DefBCC As String = "mailer@mail.example"

    Public Sub MailTo(ByVal psMailTo As String)
        If psMailTo Is Nothing Then
            psMailTo = ""
            Exit Sub
        End If
        If psMailTo.Trim = "" Then Exit Sub
        ' MailAddressCollection.Add also accepts several addresses separated by commas in one
        ' string.
        _mail.To.Add(psMailTo)
    End Sub
    Public Sub MailBCC(ByVal psMailTo As String)
        If psMailTo Is Nothing Then psMailTo = ""
        If psMailTo.Trim = "" Then Exit Sub
        _mail.Bcc.Add(psMailTo)
    End Sub
    Public Sub MailCC(ByVal psMailTo As String)
        If psMailTo Is Nothing Then psMailTo = ""
        If psMailTo.Trim = "" Then Exit Sub
        _mail.CC.Add(psMailTo)
    End Sub

    Public Property Subject() As String
        Set(ByVal value As String)
            _mail.Subject = value
        End Set
        Get
            Return _mail.Subject
        End Get
    End Property

    Public Property Text() As String
        Set(ByVal value As String)
            _mail.Body = value
        End Set
        Get
            Return _mail.Body
        End Get
    End Property

    Public Sub Close()
        _mail.Dispose()
        _mail = Nothing
    End Sub

    Public Sub Attachment(ByVal psFile As String)
        ' A file that does not exist is skipped without any error.
        If FileExists(psFile) Then _mail.Attachments.Add(New System.Net.Mail.Attachment(psFile))
    End Sub

    Public Sub New()
        ' Any error while building the message goes to ErrorProc and the constructor still
        ' returns, keeping whatever was set up so far.
        On Error GoTo Err_1
        Dim lsFrom As String = _DefBCC
        _mail = New System.Net.Mail.MailMessage
        _mail.From = New System.Net.Mail.MailAddress(lsFrom, gCustName)
        _mail.SubjectEncoding = System.Text.Encoding.UTF8
        _mail.IsBodyHtml = False
        _mail.BodyEncoding = System.Text.Encoding.UTF8
        WriteLog("mailFrom:" & lsFrom)
Exit_1:
        On Error GoTo 0
        Exit Sub
Err_1:
        ErrorProc("FitsMail_New")
        Resume Exit_1
    End Sub

    Public Function Send(Optional pbSendBCC As Boolean = True) As Boolean
        On Error GoTo Err_1
        Dim ls As String = ""
        Dim lsMsg As String = ""
        Dim lbReturn As Boolean = False
        ' Send(False) removes every BCC, including ones added through MailBCC. Send() with no BCC
        ' set adds the default address.
        If pbSendBCC = False Then
            _mail.Bcc.Clear()
        Else
            If _mail.Bcc.Count = 0 Then _mail.Bcc.Add(_DefBCC)
        End If
        Dim lSmtpMail As New System.Net.Mail.SmtpClient
        lSmtpMail.Port = 25
        lSmtpMail.Host = "ms75.hinet.net"
        lSmtpMail.UseDefaultCredentials = False
        lSmtpMail.Credentials = New System.Net.NetworkCredential(_DefBCC, "<SMTP_PASSWORD>")
        lSmtpMail.EnableSsl = True
        ' lbReturn becomes True only after this call completes; any exception jumps to Err_1 with
        ' it still False.
        lSmtpMail.Send(_mail)
        lbReturn = True
Exit_1:
        On Error GoTo 0
        ' This is reached after both success and failure, so the client is disposed either way.
        If lSmtpMail IsNot Nothing Then lSmtpMail.Dispose()
        Return lbReturn
Err_1:
        ErrorProc("Send")
        Resume Exit_1
    End Function

End Class

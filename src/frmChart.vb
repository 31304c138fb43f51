Imports C1.Win.C1Chart
Imports C1.Win.C1Sizer
Imports System.Drawing.Imaging
Imports C1.Win.C1Input
Imports ADODB
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Net
Imports System.Net.Mime
Imports System.Net.Mail
Imports System.Drawing.Image
Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics
Public Class frmChart

    ''' <summary>
    ''' MAIL_TO decides whether the form mails the chart or shows it; FileName is set once when the
    ''' form is built, so every save from one form writes to the same path.
    ''' </summary>
    Public MAIL_TO As String = "", FileName As String = ""

    Public Sub ShowForm(Optional ByVal psMailTo As String = "")
        ' Any error is passed to ErrorProc with the method name, and Resume Next then continues at
        ' the next statement.
        On Error GoTo L1

        MAIL_TO = psMailTo
        If MAIL_TO = "" Then
            cmdSendMail.Visible = False
        Else
            cmdSendMail.Visible = True
        End If

        ' With a recipient, the form runs unattended: it saves the chart, mails it, and End then
        ' stops the whole application, so ShowDialog is reached only when no recipient was given.
        If cmdSendMail.Visible = True Then
            Dim lsRptPath As String = getIni("FilePath")
            Dim lsOutFile As String = AddBackslash(lsRptPath, "\") & FileName
            SaveToFile(lsOutFile)
            cmdSendMail_Click(cmdSendMail, EventArgs.Empty)
            End
        End If
        Me.ShowDialog()
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("ShowForm")
        Resume Next

    End Sub

    Private Sub InitForm()

        ' The name carries the date at construction time, so it keeps that date however long the
        ' form stays open.
        FileName = _T("BI圖表", "") & "_" & FormatFS(Date.Today, gCalendar)

    End Sub

    Private Sub SaveToFile(ByVal psFile As String)
        On Error GoTo L1

        ' Any file already at the path is deleted before the chart is written as JPEG, so each
        ' save replaces the previous image.
        If FileExists(psFile) Then
            Kill(psFile)
        End If

        C1Chart1.SaveImage(psFile, ImageFormat.Jpeg)
        lblMsg.Text = _T("已存檔:", "") & psFile

L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("SaveToFile")
        Resume Next

    End Sub

    Private Sub cmdSendMail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSendMail.Click
        On Error GoTo L1

        Dim lsRptPath As String = getIni("FilePath")
        Dim lsOutFile As String = AddBackslash(lsRptPath, "\") & FileName

        SaveToFile(lsOutFile)
        ' The button is hidden while sending and DoEvents lets the form repaint; after a failed
        ' Send, Resume Next runs the remaining lines, so the button is shown again.
        sender.visible = False
        DoEvents()

        Dim mailFrom As String = "mailer@mail.example"
        Dim mailSub As String = Format(DateTime.Now(), gCalendar) & " " & lblTitle.Text
        Dim mailBody As String = _T("傳送圖表:", "") & lblTitle.Text
        Dim oSmtp As SmtpClient = New SmtpClient
        Dim oMsg As New MailMessage
        oMsg.SubjectEncoding = System.Text.Encoding.UTF8
        oMsg.IsBodyHtml = False
        oMsg.BodyEncoding = System.Text.Encoding.UTF8
        oMsg.From = New MailAddress(mailFrom, gCustName)
        WriteLog("mailFrom:" & mailFrom)
        ' MAIL_TO goes to To.Add as one string, which also accepts a comma-separated list of
        ' addresses.
        oMsg.To.Add(MAIL_TO)
        oMsg.Subject = mailSub
        oMsg.Body = mailBody
        oMsg.Attachments.Add(New Attachment(lsOutFile))
        ' An empty SMTPHost setting falls back to a fixed host; mail is sent on port 25 without
        ' SSL.
        oSmtp.Host = If(getIni("SMTPHost") = "", "msr.hinet.net", getIni("SMTPHost"))
        oSmtp.Port = 25
        oSmtp.UseDefaultCredentials = False
        oSmtp.Credentials = New NetworkCredential("mailer@mail.example", "<SMTP_PASSWORD>")
        oSmtp.EnableSsl = False
        oSmtp.Send(oMsg)
        DoEvents()
        WriteLog("MailTo:" & MAIL_TO)
        oMsg.Dispose()
        oMsg = Nothing
        If oSmtp IsNot Nothing Then oSmtp.Dispose()
        oSmtp = Nothing

        sender.visible = True

L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("cmdSendMail_Click")
        Resume Next

    End Sub

    Private Sub cmdSaveExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSaveExcel.Click
        ' Writes the chart as JPEG to the same path that the mail step attaches.
        SaveToFile(AddBackslash(getIni("FilePath"), "\") & FileName)
    End Sub

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent so FileName is set before ShowForm or any button handler
        ' uses it.
        InitForm()
    End Sub

End Class

Partial Public Class frmView
    ''' <summary>
    ''' Grid wrapper built in InitForm over fgRpt; every save and mail path writes its contents to
    ''' Excel, so it must exist before ShowForm runs.
    ''' </summary>
    Public RPT As FitsGrid
    Public RPTFileName As String = ""
    ''' <summary>
    ''' Recipient address; when it is empty the mail button is hidden and an unattended run only
    ''' saves the file.
    ''' </summary>
    Public MAIL_TO As String = ""

    ''' <summary>
    ''' The caller fills RPT first; ShowForm then either shows the form modally or, when the
    ''' application was given a file name, runs without any dialog.
    ''' </summary>
    Public Sub ShowForm(Optional ByVal psMailTo As String = "")
        On Error GoTo L1
        MAIL_TO = psMailTo
        If MAIL_TO = "" Then
            cmdSendMail.Visible = False
        Else
            cmdSendMail.Visible = True
        End If
        ' Unattended mode: the file goes to the folder from the FilePath setting, is mailed if
        ' MAIL_TO is set, and then End stops the whole program so the dialog is never shown.
        If My.Application.FileName <> "" Then
            Dim filePath As String = getIni("FilePath")
            Dim psFile As String = AddBackslash(filePath, "\") & My.Application.FileName
            SaveToFile(psFile)
            If MAIL_TO <> "" Then cmdSendMail_Click(cmdSendMail, EventArgs.Empty)
            End
        End If
        Me.ShowDialog()
L0:     On Error Resume Next
        Exit Sub
L1:     ErrorProc("ShowForm") : Resume L0
    End Sub
    Private Sub cmdExit_Click(sender As System.Object, e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub
    Private Sub InitForm()
        ' Twenty columns with no rows and no fixed rows or columns, so callers add every row
        ' themselves and no header row is reserved.
        fgRpt.Cols = 20 : fgRpt.Rows = 0 : fgRpt.FixedRows = 0 : fgRpt.FixedCols = 0
        ' The default save name is a label plus today's date formatted with gCalendar; the save
        ' dialog offers it later.
        RPTFileName = _T("BI報表", "") & "_" & FormatFS(Date.Today, gCalendar)
        RPT = New FitsGrid(fgRpt)
        ' Blanks every column name so no heading text is carried by the grid wrapper.
        For i = 0 To RPT.LastCol
            RPT.ColumnName(i) = ""
        Next
    End Sub
    Private Sub SaveToFile(ByVal psFile As String)
        On Error GoTo L1
        ' FileExists is checked first because Kill raises an error for a missing path; an existing
        ' file is removed before SaveToExcel writes the new one.
        If FileExists(psFile) Then Kill(psFile)
        RPT.SaveToExcel(psFile, "")
        lblMsg.Text = _T("已存檔:", "") & psFile
L0:     On Error Resume Next
        Exit Sub
L1:     ErrorProc("SaveToFile") : Resume L0
    End Sub

    Private Sub cmdSaveExcel_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveExcel.Click
        Dim tFileName As String = ""
        With Me.SaveFileDialog1
            .InitialDirectory = App.Path
            .FileName = RPTFileName
            .Filter = _T("Excel檔案|*.xls", "")
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                tFileName = .FileName
                If FileExists(tFileName) Then Kill(tFileName)
                RPT.SaveToExcel(tFileName, "")
                lblMsg.Text = _T("已存檔:", "") & tFileName
            End If
        End With
    End Sub
    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()
        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        InitForm()
    End Sub

    Private Sub fgRpt_Click(sender As System.Object, e As System.EventArgs) Handles fgRpt.Click

    End Sub

    ''' <summary>
    ''' Enter moves on as Tab would; any other key returns early and reaches the grid unchanged.
    ''' </summary>
    Private Sub fgRpt_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles fgRpt.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        Else
            Exit Sub
        End If
        ' Stops the Enter key itself from also reaching the grid after the Tab has been sent.
        e.SuppressKeyPress = True
    End Sub

    Private Sub cmdSendMail_Click(sender As System.Object, e As System.EventArgs) Handles cmdSendMail.Click
        On Error GoTo L1

        Dim filename As String = ""
        Dim smtp As System.Net.Mail.SmtpClient
        Dim mail As System.Net.Mail.MailMessage

        ' The attachment is named after the title label, so it replaces any earlier file of that
        ' name in the application folder.
        filename = App.Path & "\" & lblTitle.Text & ".xls"
        If FileExists(filename) Then Kill(filename)
        ' Hiding the button keeps it from being clicked again while the file is written and sent.
        sender.visible = False
        RPT.SaveToExcel(filename, "")
        ' Lets the form repaint before the blocking SMTP send.
        DoEvents()

        Dim mailFrom As String = "reports@mailer.example"
        Dim subject As String = Format(Date.Now, gCalendar) & " " & lblTitle.Text
        Dim msg As String = _T("傳送報表:", "") & lblTitle.Text

        smtp = New System.Net.Mail.SmtpClient
        mail = New System.Net.Mail.MailMessage
        mail.SubjectEncoding = System.Text.Encoding.UTF8
        mail.IsBodyHtml = False
        mail.BodyEncoding = System.Text.Encoding.UTF8
        mail.From = New System.Net.Mail.MailAddress(mailFrom, gCustName)
        WriteLog("mailFrom:" & mailFrom)
        mail.To.Add(MAIL_TO)
        mail.Subject = subject
        mail.Body = msg
        mail.Attachments.Add(New System.Net.Mail.Attachment(filename))
        ' The SMTPHost setting wins; only when it is empty does the fixed host apply, always on
        ' port 25 without SSL.
        smtp.Host = If(getIni("SMTPHost") = "", "msr.hinet.net", getIni("SMTPHost"))
        smtp.Port = 25
        smtp.UseDefaultCredentials = False
        smtp.Credentials = New System.Net.NetworkCredential("reports@mailer.example", "<SMTP_PASSWORD>")
        smtp.EnableSsl = False
        smtp.Send(mail)
        DoEvents()
        WriteLog("MailTo:" & MAIL_TO)
        ' Success path disposes here; the cleanup at L0 then finds nothing left to dispose.
        mail.Dispose() : mail = Nothing
        smtp.Dispose() : smtp = Nothing
        sender.visible = True
L0:     On Error Resume Next
        ' After an error too: the button comes back and the attachment's file is released.
        sender.visible = True
        If mail IsNot Nothing Then mail.Dispose()
        If smtp IsNot Nothing Then smtp.Dispose()
        Exit Sub
L1:     ErrorProc("cmdSendMail_Click") : Resume L0
    End Sub
End Class

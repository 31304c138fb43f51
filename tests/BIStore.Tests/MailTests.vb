Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports BIStore

''' <summary>
''' 發送郵件 against a minimal SMTP responder on 127.0.0.1:25 (SMTPHost of the test INI): it
''' offers no extensions, records each mail's RCPT TO addresses and its data.
''' </summary>
Public Class MailTests
    ''' <summary>
    ''' One message as the sink received it. Rcpt keeps the RCPT TO order, and Parse fills Subject,
    ''' FileName and File from the DATA text. FileName and File stay Nothing when no attachment
    ''' matches.
    ''' </summary>
    Friend Class Mail
        Public Rcpt As New List(Of String), Subject As String, FileName As String, File As Byte()
    End Class

    Friend Class SmtpSink
        Implements IDisposable
        ''' <summary>
        ''' Bound to loopback port 25, which is the SMTPHost the tests write into the INI.
        ''' </summary>
        Private ReadOnly mListener As New TcpListener(IPAddress.Loopback, 25)
        ''' <summary>
        ''' The Serve thread writes to this queue and the test thread reads from it, so it is a
        ''' concurrent queue.
        ''' </summary>
        Public ReadOnly Mails As New Concurrent.ConcurrentQueue(Of Mail)

        Public Sub New()
            ' ReuseAddress is set before Start so that each test's new sink can bind port 25 again
            ' right after the previous sink stopped.
            mListener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            mListener.Start()
            ' A background thread, so a thread still blocked in AcceptTcpClient does not keep the
            ' test process alive.
            Dim lThread As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
            lThread.Start()
        End Sub

        Private Sub Serve()
            Try
                Do
                    ' Clients are served one at a time. Each connection's socket, reader and
                    ' writer are closed before the next accept.
                    Using lClient = mListener.AcceptTcpClient(), lStream = lClient.GetStream(),
                          r As New StreamReader(lStream, Text.Encoding.UTF8), w As New StreamWriter(lStream) With {.AutoFlush = True, .NewLine = vbCrLf}
                        ' The greeting goes first, because the client waits for it before sending
                        ' its first command.
                        w.WriteLine("220 test")
                        Dim lMail As New Mail, ls = r.ReadLine()
                        Do Until ls Is Nothing
                            ' Commands are matched on an upper-cased copy, while addresses are cut
                            ' from the original line so their case is kept.
                            Dim lsCmd = ls.ToUpperInvariant
                            If lsCmd.StartsWith("RCPT TO:") Then lMail.Rcpt.Add(ls.Substring(8).Trim(" "c, "<"c, ">"c))
                            If lsCmd = "DATA" Then
                                w.WriteLine("354 go")
                                Dim lData As New Text.StringBuilder
                                ls = r.ReadLine()
                                ' Lines are gathered up to the lone "." terminator. Each line gets
                                ' its CRLF back so that Parse can match on \r\n.
                                Do Until ls = "."
                                    lData.Append(ls & vbCrLf) : ls = r.ReadLine()
                                Loop
                                Parse(lMail, lData.ToString)
                                ' The mail is queued before the 250 reply below is written, so a
                                ' sender that waits for that reply finds the mail in Mails once it
                                ' returns.
                                Mails.Enqueue(lMail)
                                lMail = New Mail
                            End If
                            ' Every command except QUIT gets a bare 250 line, EHLO included, so
                            ' the client sees no extensions. After DATA this reply acknowledges
                            ' the message.
                            w.WriteLine(If(lsCmd = "QUIT", "221 bye", "250 ok"))
                            If lsCmd = "QUIT" Then Exit Do
                            ls = r.ReadLine()
                        Loop
                    End Using
                Loop
            Catch ' Dispose stops the listener and ends the loop.
            End Try
        End Sub

        ''' <summary>The subject and the (one) attachment, their encoded words decoded.</summary>
        Private Shared Sub Parse(ByVal pMail As Mail, ByVal psData As String)
            ' Folded header lines are unfolded first, so a long encoded Subject or filename split
            ' over several lines is matched as one line.
            psData = Regex.Replace(psData, "\r\n[ \t]+", " ")
            ' With Multiline, $ stops before \n, so the \r stays on the line and ends the lazy
            ' capture. A mail with no Subject gives "".
            pMail.Subject = Decode(Regex.Match(psData, "^Subject: (.*?)\r$", RegexOptions.Multiline).Groups(1).Value)
            ' Captures the first filename parameter, then skips the remaining header lines up to
            ' the blank line. It then takes the base64 body up to the first character outside the
            ' base64 set, such as the "-" of the next boundary.
            Dim m = Regex.Match(psData, "filename=""?([^""\r\n]+)""?\r\n(?:.+\r\n)*\r\n([A-Za-z0-9+/=\r\n]+)", RegexOptions.IgnoreCase)
            If Not m.Success Then Exit Sub
            pMail.FileName = Decode(m.Groups(1).Value)
            ' FromBase64String skips the CR and LF characters kept in the captured body.
            pMail.File = Convert.FromBase64String(m.Groups(2).Value)
        End Sub

        Private Shared Function Decode(ByVal ps As String) As String
            ' Each utf-8 encoded word is replaced, together with the whitespace after it, so
            ' adjacent words join without a gap. B words are base64 decoded as UTF-8. In Q words
            ' "_" becomes a space and each "=XX" becomes "%XX", which UnescapeDataString then
            ' turns into UTF-8 text.
            Return Regex.Replace(ps, "=\?utf-8\?([BQ])\?([^?]*)\?=\s*", Function(m) If(m.Groups(1).Value.ToUpper = "B",
                Text.Encoding.UTF8.GetString(Convert.FromBase64String(m.Groups(2).Value)),
                Uri.UnescapeDataString(m.Groups(2).Value.Replace("_", " ").Replace("=", "%"))), RegexOptions.IgnoreCase)
        End Function

        Public Function OnlyMail() As Mail
            ' Fails unless exactly one mail arrived. First then reads that mail without removing
            ' it from the queue.
            Assert.Equal(1, Mails.Count)
            Return Mails.First
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mListener.Stop()
        End Sub
    End Class

    Private Shared Sub AssertXls(ByVal pFile As Byte(), ByVal psTitle As String)
        ' Loads the attachment as a BIFF workbook and checks that cell B1 of the first sheet holds
        ' the report title.
        Dim lBook As New NPOI.HSSF.UserModel.HSSFWorkbook(New MemoryStream(pFile))
        Assert.Equal(psTitle, lBook.GetSheetAt(0).GetRow(0).GetCell(1).StringCellValue)
    End Sub

    ''' <summary>
    ''' One check on 2026-11-02, so the daily report over 11-01..11-02 has a row to send.
    ''' </summary>
    Private Const Day2 As String = "insert into m_check (opdate, checkno, checktime, custtotal, checkamt, orderamt) values ('2026-11-02', 'C1', '12:00:00', 3, 1100, 920)"

    <Fact>
    Public Sub ReportMail_XlsToEveryAddress()
        Reset("MailTo=a@x.example,b@y.example", "SMTPHost=127.0.0.1")
        Sql(Day2)
        Dim f = ShowMain()
        f.txtDateB.Text = "2026-11-01" : f.txtDateE.Text = "2026-11-02"
        Using lSink As New SmtpSink
            ' The sink is already listening here. The print button opens frmView, and its
            ' send-mail button is clicked while that window is open.
            NoError(Sub() Assert.NotNull(WithForm(Of frmView)(Sub() f.cmdPrint_A.PerformClick(), Sub(v) v.cmdSendMail.PerformClick())))
            Dim m = lSink.OnlyMail()
            Assert.Equal({"a@x.example", "b@y.example"}, m.Rcpt)
            ' The subject carries the day the mail was sent, not the queried range.
            Assert.Equal(Today.ToString("yyyy-MM-dd") & " 營業日報表", m.Subject)
            Assert.Equal("營業日報表.xls", m.FileName)
            AssertXls(m.File, "營業日報表")
        End Using
        File.Delete(Path.Combine(Application.StartupPath, "營業日報表.xls")) ' the copy it attached, in App.Path (the runner's folder)
        f.Close()
    End Sub

    <Fact>
    Public Sub ChartMail_JpegToEveryAddress()
        Reset("MailTo=c@z.example,d@z.example", "SMTPHost=127.0.0.1")
        Sql(Day2)
        Dim f = ShowMain()
        f.txtDateB.Text = "2026-11-01" : f.txtDateE.Text = "2026-11-02"
        ' The chart button sits on pagChart, so that page is opened first.
        f.tabPage.SelectedTab = f.pagChart
        Using lSink As New SmtpSink
            NoError(Sub() Assert.NotNull(WithForm(Of frmChart)(Sub() f.cmdChartBI.PerformClick(), Sub(v) v.cmdSendMail.PerformClick())))
            Dim m = lSink.OnlyMail()
            Assert.Equal({"c@z.example", "d@z.example"}, m.Rcpt)
            Assert.Equal(Today.ToString("yyyy-MM-dd") & " 圖形預覽", m.Subject)
            ' The attachment name is the title plus today's date, with no extension. The format is
            ' therefore checked from the bytes below.
            Assert.Equal("BI圖表_" & Today.ToString("yyyy-MM-dd"), m.FileName)
            Using lImg = Drawing.Image.FromStream(New MemoryStream(m.File))
                ' The decoded image's RawFormat is compared by GUID with the JPEG format.
                Assert.Equal(Drawing.Imaging.ImageFormat.Jpeg.Guid, lImg.RawFormat.Guid)
            End Using
        End Using
        f.Close()
    End Sub

    ''' <summary>
    ''' The unattended run ends with End, so it runs as a separate process.
    ''' </summary>
    <Fact>
    Public Sub Unattended_SavesReportMailsItAndEnds()
        Reset("SMTPHost=127.0.0.1")
        Sql(Day2)
        Using lSink As New SmtpSink
            ' Fields split on "#": button, start date, end date, two flags, the file to save, and
            ' the recipients. No MailTo is set, so the addresses can only come from the job.
            RunUnattended("cmdPrint_A#2026-11-01#2026-11-02#A#N#daily.xls#a@x.example,b@y.example")
            ' The job saves daily.xls in TestDir and also mails a copy; both are checked.
            AssertXls(File.ReadAllBytes(Path.Combine(TestDir, "daily.xls")), "營業日報表")
            Dim m = lSink.OnlyMail()
            Assert.Equal({"a@x.example", "b@y.example"}, m.Rcpt)
            Assert.Equal(Today.ToString("yyyy-MM-dd") & " 營業日報表", m.Subject)
            Assert.Equal("營業日報表.xls", m.FileName)
            AssertXls(m.File, "營業日報表")
        End Using
    End Sub
End Class

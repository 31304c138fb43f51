Imports System.IO
Imports System.Net
Imports System.Threading
Imports BIStore
Imports App = BIStore.App

''' <summary>The settings page, several stores, the program update, the date boxes, 結束 and 菜單分析(Excel).</summary>
Public Class SettingsTests
    ''' <summary>
    ''' Five folders up from the build folder, which is taken to be the repository root; the
    ''' stubs/excel scripts are found from here.
    ''' </summary>
    Private Shared ReadOnly RepoDir As String = Path.GetFullPath(Path.Combine(BinDir, "../../../../.."))
    ''' <summary>
    ''' These are the AP7/BISTORE settings that 菜單分析(Excel) writes. The Excel test builds its
    ''' expected values in this same order.
    ''' </summary>
    Private Shared ReadOnly Keys6G As String() = {"DefCostRate", "SPRate", "DateB", "DateE", "CntStr", "TITLE", "STOREID"}

    ''' <summary>
    ''' Shows a main window and switches it to the tab that pPage picks. DoEvents lets the switch be
    ''' handled before the caller reaches that page's controls.
    ''' </summary>
    Private Shared Function MainOn(ByVal pPage As Func(Of frmMain, TabPage)) As frmMain
        Dim f = ShowMain()
        f.tabPage.SelectedTab = pPage(f)
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Moves the focus from pFrom to pTo, as a user leaves a box.</summary>
    Private Shared Sub MoveFocus(ByVal pFrom As Control, ByVal pTo As Control)
        ' Focusing pFrom and then pTo, pumping messages after each, makes pFrom lose focus the way
        ' a user's move would. Its leave handlers have run by the time the caller asserts.
        pFrom.Focus()
        Application.DoEvents()
        pTo.Focus()
        Application.DoEvents()
    End Sub

    ''' <summary>Runs pAction, types psAnswer into the InputBox it shows (Mono's: a plain Form) and presses OK.</summary>
    Private Shared Sub AnswerInputBox(ByVal pAction As Action, ByVal psAnswer As String)
        ' The InputBox blocks in pAction, so a UI timer polls every 100 ms from inside its modal
        ' loop. The match needs the exact type Form, which leaves out frmMain and the other
        ' subclasses, plus a visible TextBox. The timer stops before answering so a later tick
        ' cannot answer twice.
        Dim lTimer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler lTimer.Tick, Sub()
                                    For Each lForm As Form In Application.OpenForms
                                        Dim lBox = lForm.Controls.OfType(Of TextBox).FirstOrDefault
                                        If lForm.GetType Is GetType(Form) AndAlso lForm.Visible AndAlso lBox IsNot Nothing Then
                                            lTimer.Stop()
                                            lBox.Text = psAnswer
                                            ' First throws if the matched form has no button whose
                                            ' text is OK.
                                            lForm.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        lTimer.Start()
        pAction()
        ' Stopped again for the case where no box ever appeared and the tick never stopped it.
        lTimer.Stop()
    End Sub

    ''' <summary>
    ''' Binding port 0 makes the system choose an unused port. It is read and then released for the
    ''' caller to use.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim lListener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        lListener.Start()
        FreePort = CType(lListener.LocalEndpoint, IPEndPoint).Port
        lListener.Stop()
    End Function

    <Fact>
    Public Sub MailList_AddAsksForAddress_EmptyAnswerAddsNothing()
        ' The list starts with one address. Two presses follow: one answered with an address, one
        ' answered with an empty string.
        Reset("MailTo=a@x.example")
        Dim f = MainOn(Function(m) m.pagSetting)
        AnswerInputBox(Sub() f.cmdAddEmail.PerformClick(), "c@z.example")
        AnswerInputBox(Sub() f.cmdAddEmail.PerformClick(), "")
        ' Three rows are the first row plus the two addresses. The empty answer added neither a
        ' row nor an INI entry.
        Assert.Equal(3, f.fgMailList.Rows)
        Assert.Equal("c@z.example", f.fgMailList(2, 0))
        Assert.Equal("a@x.example,c@z.example", getIni("MailTo"))
        f.Close()
    End Sub

    <Fact>
    Public Sub MailList_DeleteRemovesSelectedRowAndRewritesMailTo()
        Reset("MailTo=a@x.example,b@y.example,c@z.example")
        Dim f = MainOn(Function(m) m.pagSetting)
        ' Row 2 is the second of the three addresses.
        f.fgMailList.Row = 2
        f.cmdDelEMail.PerformClick()
        ' Four rows before the delete, three after. MailTo keeps the remaining addresses in their
        ' order.
        Assert.Equal(3, f.fgMailList.Rows)
        Assert.Equal("a@x.example,c@z.example", getIni("MailTo"))
        f.Close()
    End Sub

    <Fact>
    Public Sub CostRates_NumberSavedOnLeavingTheBox_ReadAtNextStart()
        Reset()
        Dim f = MainOn(Function(m) m.pagMenuAna)
        f.txtDefCostRate.Text = "45"
        f.txtSPRate.Text = "80"
        ' Two moves make each box lose focus once, since a value is saved only when its box is
        ' left.
        MoveFocus(f.txtDefCostRate, f.txtSPRate)
        MoveFocus(f.txtSPRate, f.txtDefCostRate)
        f.Close()
        ' Checked after Close, then a fresh window must load the other value back from the INI.
        Assert.Equal("45", getIni("PARAM", "DefCostRate"))
        Dim f2 = ShowMain()
        Assert.Equal("80", f2.txtSPRate.Text)
        f2.Close()
    End Sub

    <Fact>
    Public Sub CostRate_NotANumber_SaysSoAndSavesNothing()
        Reset()
        Dim f = MainOn(Function(m) m.pagMenuAna)
        f.txtDefCostRate.Text = "abc"
        ' Leaving the box shows frmSure modally, and WithForm catches and closes it.
        Dim lSure = WithForm(Of frmSure)(Sub() MoveFocus(f.txtDefCostRate, f.txtSPRate))
        Assert.Equal("必需為數字", lSure.lblMsg.Text)
        ' Still the 30 that Reset wrote into the INI.
        Assert.Equal("30", getIni("DefCostRate"))
        ' A number is put back before Close, so that the focus leaving the box as the form closes
        ' does not show the message again with nothing to dismiss it.
        f.txtDefCostRate.Text = "30"
        f.Close()
    End Sub

    <Fact>
    Public Sub NoCalcByZero_RememberedForNextStart()
        Reset()
        ' True runs first, so the False round proves a stored True is overwritten, not merely left
        ' at a default.
        For Each lbOn In {True, False}
            Dim f = ShowMain()
            f.chkNoCalcByZero.Checked = lbOn
            f.Close()
            Dim f2 = ShowMain()
            Assert.Equal(lbOn, f2.chkNoCalcByZero.Checked)
            f2.Close()
        Next
    End Sub

    ''' <summary>Starts in several-store mode: BHQ lists A (T01), B (T02) and C, whose database is missing.</summary>
    Private Shared Function SeveralStores() As frmMain
        ' BHQCntStr puts startup into several-store mode, so it reads its store list from BHQ.
        Reset("BHQCntStr=" & DbBHQ)
        Dim lBHQ As New FitsConnection(DbBHQ)
        lBHQ.Execute("delete from store")
        lBHQ.Execute("insert into store values ('A', 'T01', '1', 1), ('B', 'T02', '1', 2), ('C', 'NOSUCHSTORE', '1', 3)")
        ' MyApplication_Startup is private and the test host never raises it. It is invoked by
        ' reflection with a null sender and null arguments.
        GetType(Global.BIStore.My.MyApplication).GetMethod("MyApplication_Startup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MyApp, {Nothing, Nothing})
        Return MainOn(Function(m) m.pagSetting)
    End Function

    <Fact>
    Public Sub ChangeStore_OpensSelectedStore()
        Dim f = SeveralStores()
        ' Stores are listed by their last column, so row 1 is A and row 2 is B.
        f.fgStore.Row = 2
        f.cmdChangeDB.PerformClick()
        Assert.Equal("B", f.lblProgID.Text)
        ' goFC itself now points at B's database.
        Assert.Equal("T02", goFC.Execute("select current_database()")(0))
        f.Close()
    End Sub

    <Fact>
    Public Sub ChangeStore_DatabaseMissing_SaysSoAndKeepsCurrentStore()
        Dim f = SeveralStores()
        ' Row 3 is C, whose database name does not exist on the server.
        f.fgStore.Row = 3
        Dim lSure = WithForm(Of frmSure)(Sub() f.cmdChangeDB.PerformClick())
        Assert.Contains("NOSUCHSTORE", lSure.lblMsg.Text)
        ' The failed switch leaves both the shown store and goFC on A.
        Assert.Equal("A", f.lblProgID.Text)
        Assert.Equal("T01", goFC.Execute("select current_database()")(0))
        f.Close()
    End Sub

    <Fact>
    Public Sub BHQ_StoreConnectionsFromTemplateAndStoreRows()
        Reset()
        Dim lBHQ As New FitsConnection(DbBHQ)
        lBHQ.Execute("delete from store")
        lBHQ.Execute("delete from id_apsys")
        lBHQ.Execute("insert into store values ('A', 'T01', '1', 1), ('B', 'T02', '1', 2)")
        ' The BK row holds a connection template: BHQ's string with the database name replaced by
        ' [DBNAME] and its PWD entry removed.
        lBHQ.Execute("insert into id_apsys values ('BK', '" & DbBHQ.Replace("DATABASE=BHQ", "DATABASE=[DBNAME]").Replace("PWD=<DB_PASSWORD>;", "") & "')")
        Assert.True(BHQ.Open(DbBHQ))
        ' The expected string is BHQ's full string with T02 as the database.
        Assert.Equal(DbBHQ.Replace("BHQ", "T02"), BHQ.GetStoreCntStr("B"))
        ' GetStoreByID looks a store up by its id, GetStore by its database name, and an unknown
        ' id gives Nothing.
        Assert.Equal("T02", BHQ.GetStoreByID("B").Execute("select current_database()")(0))
        Assert.Equal("T01", BHQ.GetStore("T01").Execute("select current_database()")(0))
        Assert.Null(BHQ.GetStoreByID("Z"))
    End Sub

    ''' <summary>Presses 程式更新 with [FTP] pointing at 127.0.0.1:piPort and returns the message shown.</summary>
    Private Shared Function UpdateProg(ByVal piPort As Integer) As String
        ' Writes the [FTP] section of the INI so that the update connects anonymously to a local
        ' server on piPort.
        putIni("FTP", "Host", "127.0.0.1")
        putIni("FTP", "Port", piPort)
        putIni("FTP", "User", "anonymous")
        putIni("FTP", "Password", "test@localhost")
        Dim f = MainOn(Function(m) m.pagSetting)
        Dim lMsg = WithForm(Of frmMsg)(Sub() f.cmdUpdateProg.PerformClick())
        f.Close()
        ' The message form is already closed here; its label is still read from the object
        ' WithForm returned.
        Return lMsg.lblMsg.Text
    End Function

    <Fact>
    Public Sub UpdateProg_FetchesProgramFromFtpServer()
        Reset()
        Dim lsServed = Path.Combine(TestDir, "ftp")
        Directory.CreateDirectory(lsServed)
        ' The server holds the program under an upper-case .EXE name, while the built file beside
        ' the program uses lower-case .exe.
        File.WriteAllText(Path.Combine(lsServed, App.EXEName & ".EXE"), "new program")
        Dim lsTarget = Path.Combine(App.Path, App.EXEName & ".EXE")
        Dim lsBuilt = Path.Combine(App.Path, App.EXEName & ".exe")
        File.WriteAllText(lsBuilt, "old program")
        Dim liPort = FreePort()
        ' pyftpdlib serves the ftp folder on the free port, using python3 from /usr/bin if it
        ' exists there.
        Dim lServer = Process.Start(New ProcessStartInfo(If(File.Exists("/usr/bin/python3"), "/usr/bin/python3", "python3"),
                                    "-m pyftpdlib -i 127.0.0.1 -p " & liPort & " -d " & lsServed) With {.UseShellExecute = False, .RedirectStandardError = True})
        Try
            ' Waits up to 100 tries of 100 ms for the server to accept a connection. If it never
            ' does, the loop just ends and the update below reports the failure.
            For i = 1 To 100
                Try
                    Using New Sockets.TcpClient("127.0.0.1", liPort)
                    End Using
                    Exit For
                Catch ex As Sockets.SocketException
                    Thread.Sleep(100)
                End Try
            Next
            ' The built BIStore.exe is replaced; no second file lands under the asked name.
            Assert.Equal("程式更新完成:" & App.EXEName & ".EXE", UpdateProg(liPort))
            ' The download replaced the lower-case file's content, and no upper-case file was
            ' added beside it.
            Assert.Equal("new program", File.ReadAllText(lsBuilt))
            Assert.DoesNotContain(App.EXEName & ".EXE", Directory.GetFiles(App.Path).Select(AddressOf Path.GetFileName))
            ' With no such file, the download lands under the asked name.
            File.Delete(lsBuilt)
            ' With the lower-case file gone, the download is written under the upper-case name.
            UpdateProg(liPort)
            Assert.Equal("new program", File.ReadAllText(lsTarget))
        Finally
            ' The server is killed and the files of both cases are deleted even when an assert
            ' fails.
            lServer.Kill()
            lServer.WaitForExit()
            File.Delete(lsTarget)
            File.Delete(lsBuilt)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateProg_ServerUnreachable_ReportedAndOldFileKept()
        Reset()
        Dim lsTarget = Path.Combine(App.Path, App.EXEName & ".EXE")
        File.WriteAllText(lsTarget, "old program")
        Try
            ' Nothing listens on a freshly freed port, so the connection fails. The message starts
            ' with the failure text and the old file is untouched.
            Assert.StartsWith("程式更新失敗:", UpdateProg(FreePort()))
            Assert.Equal("old program", File.ReadAllText(lsTarget))
        Finally
            File.Delete(lsTarget)
        End Try
    End Sub

    <Fact>
    Public Sub DateBox_DoubleClickPutsPickedDate()
        Reset()
        Dim f = ShowMain()
        ' OnDoubleClick is protected, so it is called by reflection to raise the double-click a
        ' user would make.
        Dim lOnDoubleClick = GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' The inspect step picks a date in frmDate and presses OK before WithForm closes the form.
        WithForm(Of frmDate)(Sub() lOnDoubleClick.Invoke(f.txtDateE, {EventArgs.Empty}),
                             Sub(d)
                                 d.MonthCalendar1.SetDate(New Date(2026, 3, 15))
                                 d.cmdOK.PerformClick()
                             End Sub)
        ' The hyphen comes from DateSep in the INI that Reset writes.
        Assert.Equal("2026-03-15", f.txtDateE.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub DateBox_NotADate_KeepsFocusAndSaysSo()
        Reset()
        Dim f = ShowMain()
        ' Month 13 is not a valid date.
        f.txtDateB.Text = "2026-13-01"
        MoveFocus(f.txtDateB, f.txtDateE)
        Assert.Equal("日期格式不正確", f.lblMsg.Text)
        ' The message goes to the main window's label, and the focus does not move on to the end
        ' box.
        Assert.True(f.txtDateB.Focused)
        f.Close()
    End Sub

    ''' <summary>Puts psDateB in the start box, presses pButton and returns the range shown.</summary>
    Private Shared Function MonthButton(ByVal f As frmMain, ByVal psDateB As String, ByVal pButton As Button) As String
        ' Only the start box is set; the button works out both boxes from it and the range is read
        ' back.
        f.txtDateB.Text = psDateB
        pButton.PerformClick()
        Return f.txtDateB.Text & ".." & f.txtDateE.Text
    End Function

    <Fact>
    Public Sub MonthButtons_MoveToWholePreviousOrNextMonthAcrossYearEndAndShortMonths()
        Reset()
        Dim f = ShowMain()
        ' The four cases cover a 31st moving into a shorter month, a move over each year end, and
        ' February of a leap year ending on the 29th.
        Assert.Equal("2025-12-01..2025-12-31", MonthButton(f, "2026-01-31", f.cmdLeft))
        Assert.Equal("2027-01-01..2027-01-31", MonthButton(f, "2026-12-31", f.cmdRight))
        Assert.Equal("2028-02-01..2028-02-29", MonthButton(f, "2028-03-31", f.cmdLeft))
        Assert.Equal("2026-03-01..2026-03-31", MonthButton(f, "2026-02-28", f.cmdRight))
        f.Close()
    End Sub

    <Fact>
    Public Sub Exit_EndsTheProgram()
        Reset()
        ' Windows already named 結束 are recorded first, so that only the new program's button is
        ' clicked. Under Mono each control is an X window named by its text.
        Dim lsBefore = XWindows("結束")
        Dim lProgram = StartProgram()
        Try
            Assert.True(ClickNewWindow("結束", lsBefore))
            ' The program must end within 20 s and with exit code 0.
            Assert.True(lProgram.WaitForExit(20000))
            Assert.Equal(0, lProgram.ExitCode)
        Finally
            If Not lProgram.HasExited Then lProgram.Kill()
        End Try
    End Sub

    ''' <summary>Sets the Excel stand-in up (or takes it away); returns whether it was there before.</summary>
    Private Shared Function ExcelStandIn(ByVal pbOn As Boolean) As Boolean
        ' Whether Excel.Application is registered is read before the script changes it.
        Dim lKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Excel.Application")
        If lKey IsNot Nothing Then lKey.Close()
        ' install.sh or uninstall.sh from stubs/excel adds or removes it.
        Sh(Path.Combine(RepoDir, "stubs/excel", If(pbOn, "install.sh", "uninstall.sh")))
        ' The earlier state is returned so the caller can put it back.
        Return lKey IsNot Nothing
    End Function

    ''' <summary>Presses 菜單分析(Excel) with App.Path holding the sample and an old BIMENU.xls; returns the message shown.</summary>
    Private Shared Function MenuAnalysisExcel(ByVal pbExcel As Boolean, ByVal pCheck As Action(Of frmMain)) As String
        Dim lsSample = Path.Combine(App.Path, "BIMENU_SAMPLE.xls")
        ' The sample is copied only when absent and deleted afterwards only if it was copied here.
        Dim lbCopy = Not File.Exists(lsSample)
        If lbCopy Then File.Copy(Path.Combine(BinDir, "BIMENU_SAMPLE.xls"), lsSample)
        ' A BIMENU.xls with known content shows whether the report file was replaced.
        File.WriteAllText(Path.Combine(App.Path, "BIMENU.xls"), "old")
        For Each ls In Keys6G
            ' Every key starts as "-", so each value the button writes is visible.
            SaveSetting("AP7", "BISTORE", ls, "-")
        Next
        Dim lbHad = ExcelStandIn(pbExcel)
        Try
            Dim f = MainOn(Function(m) m.pagMenuAna)
            f.txtDateB.Text = "2026-03-01"
            f.txtDateE.Text = "2026-03-31"
            ' lMsg is Nothing when the button shows no message.
            Dim lMsg = WithForm(Of frmMsg)(Sub() f.cmdPrint_6G.PerformClick())
            ' pCheck runs while the main window is still open, so it can read the button's text.
            pCheck(f)
            f.Close()
            Return If(lMsg Is Nothing, Nothing, lMsg.lblMsg.Text)
        Finally
            ' The Excel registration goes back to how it was found, whatever the test did.
            ExcelStandIn(lbHad)
            File.Delete(Path.Combine(App.Path, "BIMENU.xls"))
            If lbCopy Then File.Delete(lsSample)
        End Try
    End Function

    <Fact>
    Public Sub MenuAnalysisExcel_WithExcel_SavesSettingsAndOpensFreshCopyOfSample()
        Reset()
        ' Known values for the settings the button copies to the registry, along with the store
        ' id.
        putIni("DefCostRate", "45")
        putIni("SPRate", "80")
        gStoreID = "S9"
        Dim lsLog = Path.Combine(TestDir, "opened.log")
        ' The check reads the opened file's path from the file named by EXCEL_STANDIN_LOG.
        Environment.SetEnvironmentVariable("EXCEL_STANDIN_LOG", lsLog)
        Dim lsReport = Path.Combine(App.Path, "BIMENU.xls")
        Assert.Null(MenuAnalysisExcel(True, Sub(f)
                                                 ' Polls up to 100 times, 100 ms apart, for the log
                                                 ' to appear, since the file may be opened after the
                                                 ' click returns.
                                                 For i = 1 To 100
                                                     If File.Exists(lsLog) Then Exit For
                                                     Thread.Sleep(100)
                                                 Next
                                                 Assert.Equal(lsReport, File.ReadAllText(lsLog).Trim)
                                                 ' The old report was replaced by a byte-for-byte
                                                 ' copy of the sample.
                                                 Assert.Equal(File.ReadAllBytes(Path.Combine(App.Path, "BIMENU_SAMPLE.xls")), File.ReadAllBytes(lsReport))
                                                 ' CntStr is T01's connection string and TITLE is the
                                                 ' button's own text.
                                                 Assert.Equal({"45", "80", "2026-03-01", "2026-03-31", DbT01, f.cmdPrint_6G.Text, "S9"},
                                                              Keys6G.Select(Function(k) GetSetting("AP7", "BISTORE", k)).ToArray)
                                             End Sub))
    End Sub

    <Fact>
    Public Sub MenuAnalysisExcel_WithoutExcel_SaysSoAndDoesNothingElse()
        Reset()
        ' Without Excel registered, the report file and all seven settings keep the values set
        ' before the click.
        Assert.Equal("本程序需安裝MS Excel才能執行", MenuAnalysisExcel(False, Sub(f)
                                                                       Assert.Equal("old", File.ReadAllText(Path.Combine(App.Path, "BIMENU.xls")))
                                                                       Assert.All(Keys6G, Sub(k) Assert.Equal("-", GetSetting("AP7", "BISTORE", k)))
                                                                   End Sub))
    End Sub
End Class

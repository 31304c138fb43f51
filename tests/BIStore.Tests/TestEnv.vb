Imports System.IO
Imports System.Collections.ObjectModel
Imports BIStore

''' <summary>
''' Puts the program's globals on a fresh INI folder and the test store database T01 (made by
''' db/setup.sh), whose tables each test fills with its own rows. Forms the code shows modally
''' are caught and closed by WithForm.
''' </summary>
Public Module TestEnv
    Public Const DbT01 As String = "DRIVER={PostgreSQL Unicode};DATABASE=T01;SERVER=127.0.0.1;PORT=5432;UID=IDSA;PWD=<DB_PASSWORD>;"
    Public Const DbBHQ As String = "DRIVER={PostgreSQL Unicode};DATABASE=BHQ;SERVER=127.0.0.1;PORT=5432;UID=IDSA;PWD=<DB_PASSWORD>;"
    ' The build folder itself: xunit runs a shadow copy of BIStore.exe alone.
    Public ReadOnly BinDir As String = Path.GetDirectoryName(New Uri(GetType(bmBase).Assembly.CodeBase).LocalPath)
    Public TestDir As String

    Friend ReadOnly Property MyApp As Global.BIStore.My.MyApplication
        Get
            Return Global.BIStore.My.MyProject.Application
        End Get
    End Property

    ''' <summary>Writes the INI with [PARAM] lines, starts the program's globals from it and empties T01.</summary>
    Public Sub Reset(ParamArray psIniLines() As String)
        TestDir = Path.Combine(Path.GetTempPath(), "bistore-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(TestDir)
        File.WriteAllText(Path.Combine(TestDir, "BIStore.ini"), "[PARAM]" & vbLf & "GCNT=" & DbT01 & vbLf & "FilePath=" & TestDir & vbLf & "DateSep=-" & vbLf & "DefCostRate=30" & vbLf & "SPRate=100" & vbLf & String.Join(vbLf, psIniLines) & vbLf)
        gReportPath = TestDir
        InitGlobal("BIStore.ini")
        gCntStr = DbT01
        goFC = New FitsConnection(DbT01)
        Sql("delete from xxcode", "delete from menutype", "delete from menuitem", "delete from orderi", "delete from rpttimeset",
            "delete from m_check", "delete from m_pay", "delete from orderh", "delete from ocheck", "delete from invoice",
            "delete from matlist", "delete from matusage")
        gStoreID = ""
        initBK3()
        MyApp.StoreList.Clear()
        Dim lProp = GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        lProp.SetValue(MyApp, New ReadOnlyCollection(Of String)(New List(Of String)))
        MyApp.FileName = ""
    End Sub

    Public Sub Sql(ParamArray psStatements() As String)
        For Each ls In psStatements
            goFC.Execute(ls)
        Next
    End Sub

    ''' <summary>
    ''' Runs pAction; the first form of type T that it shows is handed to pInspect (when given),
    ''' then closed if it is still shown. Returns that form, or Nothing when none was shown.
    ''' </summary>
    Public Function WithForm(Of T As Form)(ByVal pAction As Action, Optional ByVal pInspect As Action(Of T) = Nothing) As T
        Dim lFound As T = Nothing
        Dim lTimer As New Timer With {.Interval = 100}
        AddHandler lTimer.Tick, Sub()
                                    For Each lForm As Form In Application.OpenForms
                                        If TypeOf lForm Is T AndAlso lForm.Visible AndAlso lFound Is Nothing Then
                                            lFound = lForm
                                            If pInspect IsNot Nothing Then pInspect(lForm)
                                            If lForm.Visible Then lForm.Close()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        lTimer.Start()
        Try
            pAction()
        Finally
            lTimer.Stop()
        End Try
        Return lFound
    End Function

    ''' <summary>
    ''' Copies the program beside TestDir's INI and starts it there as its users do:
    ''' MONO_IOMAP=all mono BIStore.exe [args]. USER is made unique because the single-instance
    ''' program hands its command line to a running copy of the same build and user.
    ''' </summary>
    Public Function StartProgram(Optional ByVal psArgs As String = "") As Process
        For Each lsFile In Directory.GetFiles(BinDir)
            If lsFile.EndsWith(".dll") OrElse lsFile.EndsWith("BIStore.exe") Then File.Copy(lsFile, Path.Combine(TestDir, Path.GetFileName(lsFile)), True)
        Next
        Dim lInfo As New ProcessStartInfo("mono", "BIStore.exe" & If(psArgs = "", "", " """ & psArgs & """")) With {.WorkingDirectory = TestDir, .UseShellExecute = False}
        lInfo.EnvironmentVariables("MONO_IOMAP") = "all"
        lInfo.EnvironmentVariables("USER") = "bistore" & Guid.NewGuid.ToString("N")
        Return Process.Start(lInfo)
    End Function

    ''' <summary>Runs the program with one unattended job and waits for its end.</summary>
    Public Sub RunUnattended(ByVal psJob As String)
        Using lProc = StartProgram(psJob)
            If Not lProc.WaitForExit(90000) Then lProc.Kill()
            Assert.True(lProc.HasExited AndAlso lProc.ExitCode = 0, "unattended run did not end: " & psJob)
        End Using
    End Sub

    Public Function Sh(ByVal psScript As String) As String
        Dim lProc = Process.Start(New ProcessStartInfo("sh", "-c '" & psScript.Replace("'", "'\''") & "'") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim ls = lProc.StandardOutput.ReadToEnd()
        lProc.WaitForExit()
        Return ls
    End Function

    ''' <summary>The X windows named psName: under Mono each control is one, named by its text.</summary>
    Public Function XWindows(ByVal psName As String) As String()
        Return Sh("for w in $(xdotool search --name .); do [ ""$(xdotool getwindowname $w)"" = """ & psName & """ ] && echo $w; done").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>Waits for a window named psName that is not among psBefore and clicks it, as a user presses a button.</summary>
    Public Function ClickNewWindow(ByVal psName As String, ByVal psBefore() As String) As Boolean
        For i = 1 To 120
            Dim lsWindow = XWindows(psName).Except(psBefore).FirstOrDefault
            If lsWindow IsNot Nothing Then
                Sh("xdotool mousemove --window " & lsWindow & " 10 10 click 1")
                Return True
            End If
            Threading.Thread.Sleep(250)
        Next
        Return False
    End Function

    ''' <summary>Runs pAction; an error that the code shows in frmMsg fails the test instead of leaving it waiting.</summary>
    Public Sub NoError(ByVal pAction As Action)
        Dim lsError As String = Nothing
        WithForm(Of frmMsg)(pAction, Sub(m) lsError = m.lblMsg.Text)
        Assert.Null(lsError)
    End Sub

    ''' <summary>A main window as the program shows it after its start.</summary>
    Public Function ShowMain() As frmMain
        Dim lForm As New frmMain
        lForm.Show()
        Application.DoEvents()
        Return lForm
    End Function

    ''' <summary>Clicks a report button and returns the grid of the report window it opened.</summary>
    Public Function Report(ByVal pButton As Button) As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Dim lView As frmView = WithForm(Of frmView)(Sub() pButton.PerformClick())
        Return If(lView Is Nothing, Nothing, lView.fgRpt)
    End Function
End Module

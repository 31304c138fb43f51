Imports System.IO

''' <summary>
''' Globals and helpers shared by every form: the INI file, logging, dates, numbers and quoting.
''' </summary>
Public Module bmBase
    ''' <summary>
    ''' The shared connection used by GridFunc.FGLoad, the menu item dialog and the report code.
    ''' </summary>
    Public goFC As FitsConnection
    Public vSQL As String = ""
    Public gCntStr As String = ""
    Public gStoreID As String = ""
    Public gCustName As String = ""
    Public gIDMENUCNTSTR As String = ""
    ''' <summary>
    ''' The INI and log file paths both start from this folder.
    ''' </summary>
    Public gReportPath As String = App.Path
    Public gLOGFile As String = ""
    ''' <summary>
    ''' The date pattern used by IsDate, CVDate and the date picker; InitGlobal rebuilds it from
    ''' gDateSep.
    ''' </summary>
    Public gCalendar As String = "yyyy/MM/dd"
    ''' <summary>
    ''' RoundFS takes its number of decimals from this format.
    ''' </summary>
    Public gAmtFmt As String = "#,##0"
    Public gDateSep As String = "/"
    Public LLID As String = ""
    Public EXEName As String = App.EXEName
    ''' <summary>
    ''' Stays "" until InitGlobal runs; until then getIni finds no file and returns "".
    ''' </summary>
    Private msIniFile As String = ""

    ''' <summary>
    ''' The INI path must be set before any getIni call. gCalendar is rebuilt last, from the
    ''' separator just read; with DateSep "-" it becomes "yyyy-MM-dd".
    ''' </summary>
    Public Sub InitGlobal(ByVal psIni As String)
        msIniFile = gReportPath & "\" & psIni
        gLOGFile = gReportPath & "\" & EXEName & ".log"
        LLID = getIni("LLID")
        Dim lsValue As String = getIni("AmtFmt")
        If lsValue <> "" Then gAmtFmt = lsValue
        lsValue = getIni("DateSep")
        If lsValue <> "" Then gDateSep = lsValue
        gCalendar = "yyyy" & gDateSep & "MM" & gDateSep & "dd"
    End Sub

#Region "INI"
    Public Function getIni(ByVal psKey As String) As String
        Return getIni("PARAM", psKey)
    End Function

    ''' <summary>
    ''' Reads the whole file on each call. Section and key match without case, and the first
    ''' matching key wins. The value is everything after the first "=", trimmed, so "A = b=c" gives
    ''' "b=c". A missing file, section or key gives "".
    ''' </summary>
    Public Function getIni(ByVal psSection As String, ByVal psKey As String) As String
        Dim lsSection As String = ""
        If Not File.Exists(msIniFile) Then Return ""
        For Each lsLine As String In File.ReadAllLines(msIniFile)
            lsLine = lsLine.Trim
            If lsLine.StartsWith("[") AndAlso lsLine.EndsWith("]") Then
                lsSection = lsLine.Substring(1, lsLine.Length - 2)
            ElseIf String.Equals(lsSection, psSection, StringComparison.OrdinalIgnoreCase) AndAlso lsLine.Contains("=") Then
                Dim liPos As Integer = lsLine.IndexOf("=")
                If String.Equals(lsLine.Substring(0, liPos).Trim, psKey, StringComparison.OrdinalIgnoreCase) Then Return lsLine.Substring(liPos + 1).Trim
            End If
        Next
        Return ""
    End Function

    Public Sub putIni(ByVal psKey As String, ByVal psValue As String)
        putIni("PARAM", psKey, psValue)
    End Sub

    ''' <summary>
    ''' Replaces the key's line in its section, or adds the key (and the section) when missing.
    ''' </summary>
    Public Sub putIni(ByVal psSection As String, ByVal psKey As String, ByVal psValue As String)
        Dim lLines As New List(Of String)
        Dim lsSection As String = ""
        Dim liAt As Integer = -1
        If File.Exists(msIniFile) Then lLines.AddRange(File.ReadAllLines(msIniFile))
        ' liAt is the insert point. It is the line after the section header at first, and then
        ' moves to the line after each key line in the section, so a new key lands after the
        ' section's last key.
        For i = 0 To lLines.Count - 1
            Dim lsLine As String = lLines(i).Trim
            If lsLine.StartsWith("[") AndAlso lsLine.EndsWith("]") Then
                ' Reaching the next header after the wanted section ends the scan.
                If String.Equals(lsSection, psSection, StringComparison.OrdinalIgnoreCase) Then Exit For
                lsSection = lsLine.Substring(1, lsLine.Length - 2)
                If String.Equals(lsSection, psSection, StringComparison.OrdinalIgnoreCase) Then liAt = i + 1
            ElseIf liAt >= 0 AndAlso lsLine.Contains("=") Then
                If String.Equals(lsLine.Substring(0, lsLine.IndexOf("=")).Trim, psKey, StringComparison.OrdinalIgnoreCase) Then
                    ' The line is rewritten as key=value, using psKey's casing and no spaces
                    ' around "=".
                    lLines(i) = psKey & "=" & psValue
                    File.WriteAllLines(msIniFile, lLines)
                    Exit Sub
                End If
                liAt = i + 1
            End If
        Next
        ' When the section is missing, it is added at the end of the file and the key goes right
        ' after it. With "[PARAM]", "A=1", "", "[FTP]", adding B to PARAM inserts "B=2" at index
        ' 2, before the blank line.
        If liAt < 0 Then
            lLines.Add("[" & psSection & "]")
            liAt = lLines.Count
        End If
        lLines.Insert(liAt, psKey & "=" & psValue)
        File.WriteAllLines(msIniFile, lLines)
    End Sub
#End Region

#Region "Text, dates and numbers"
    ''' <summary>No translation table exists, so the text comes back as it is.</summary>
    Public Function _T(ByVal psText As String, Optional ByVal psLang As String = "") As String
        Return psText
    End Function

    Public Function IsDate(ByVal pvDate As Object) As Boolean
        Dim ldDate As Date
        If pvDate Is Nothing OrElse TypeOf pvDate Is DBNull Then Return False
        If TypeOf pvDate Is Date Then Return True
        ' Text is tried first in the gCalendar pattern, then with VB's own date rules.
        Return Date.TryParseExact(CStr(pvDate).Trim, gCalendar, Nothing, Globalization.DateTimeStyles.None, ldDate) OrElse Information.IsDate(pvDate)
    End Function

    Public Function CVDate(ByVal pvDate As Object) As Date
        Dim ldDate As Date
        If TypeOf pvDate Is Date Then Return pvDate
        ' The exact gCalendar pattern is tried first. CDate then handles other forms, and it
        ' throws when the text is no date.
        If Date.TryParseExact(CStr(pvDate).Trim, gCalendar, Nothing, Globalization.DateTimeStyles.None, ldDate) Then Return ldDate
        Return CDate(pvDate)
    End Function

    ''' <summary>A number from a value or text such as "1,234.5"; 0 when there is none.</summary>
    Public Function ValFS(ByVal pvValue As Object) As Decimal
        Dim ldValue As Decimal
        If pvValue Is Nothing OrElse TypeOf pvValue Is DBNull Then Return 0
        ' The type codes SByte through Decimal cover every integer and floating type, which
        ' convert directly; Boolean and Char fall through to the text parse.
        If Type.GetTypeCode(pvValue.GetType) >= TypeCode.SByte AndAlso Type.GetTypeCode(pvValue.GetType) <= TypeCode.Decimal Then Return Convert.ToDecimal(pvValue)
        ' Commas are dropped as thousands separators, and the invariant culture makes "." the
        ' decimal point, so "1,234.5" gives 1234.5 and "abc" gives 0.
        If Decimal.TryParse(CStr(pvValue).Replace(",", "").Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, ldValue) Then Return ldValue
        Return 0
    End Function

    ''' <summary>Rounds to the number of decimals that gAmtFmt shows.</summary>
    Public Function RoundFS(ByVal pvValue As Object) As Decimal
        Dim liPos As Integer = gAmtFmt.IndexOf(".")
        ' With "#,##0.00" the "." sits at index 5 of 8 characters, so 8 - 5 - 1 = 2 decimals, and
        ' 2.345 rounds to 2.35.
        Return Math.Round(ValFS(pvValue), If(liPos < 0, 0, gAmtFmt.Length - liPos - 1), MidpointRounding.AwayFromZero)
    End Function

    Public Function FormatFS(ByVal pvValue As Object, ByVal psFmt As String) As String
        ' Text that is a date is turned into a Date first, so date patterns apply to it.
        If TypeOf pvValue Is String AndAlso IsDate(pvValue) Then pvValue = CVDate(pvValue)
        Return Format(pvValue, psFmt)
    End Function

    Public Function LeftFS(ByVal psText As String, ByVal piLen As Integer) As String
        ' Nothing becomes "" first. A length past the end of the text returns the whole text.
        Return Left(psText & "", piLen)
    End Function

    Public Function CWeekDay(ByVal pdDate As Date) As String
        ' DayOfWeek counts Sunday as 0, which indexes the seven characters of the string.
        Return "日一二三四五六".Substring(pdDate.DayOfWeek, 1)
    End Function

    ''' <summary>The text in single quotes, with its own quotes doubled, for SQL.</summary>
    Public Function QuotStr(ByVal psText As String, Optional ByVal pbTrim As Boolean = True) As String
        psText = psText & ""
        If pbTrim Then psText = psText.Trim
        ' For example " O'Neil " becomes 'O''Neil' when trimmed.
        Return "'" & psText.Replace("'", "''") & "'"
    End Function
#End Region

#Region "Files and windows"
    Public Function FileExists(ByVal psFile As String) As Boolean
        Return File.Exists(psFile)
    End Function

    Public Function AddBackslash(ByVal psPath As String, Optional ByVal psSep As String = "\") As String
        If psPath.EndsWith(psSep) Then Return psPath
        Return psPath & psSep
    End Function

    Public Sub DoEvents()
        Application.DoEvents()
    End Sub

    Public Sub DisplblMsg(ByVal pLabel As Label, ByVal psMsg As String, ByVal piFlag As Integer)
        pLabel.Text = psMsg
        pLabel.Refresh()
    End Sub

    Public Function CheckIDE() As Boolean
        Return Debugger.IsAttached
    End Function

    ''' <summary>Opens the document with the desktop's opener for its type.</summary>
    Public Sub StartDoc(ByVal psFile As String, ByVal piStyle As Integer)
        ' Mono 6.6 and later no longer hand a document to xdg-open on shell execute (mono/mono#17204),
        ' so on Unix xdg-open (found on PATH) gets it directly, with the path's "\" turned to "/".
        If Path.DirectorySeparatorChar = "/"c Then
            ' The path is quoted so that one with spaces reaches xdg-open as a single argument.
            Process.Start(New ProcessStartInfo("xdg-open", """" & psFile.Replace("\"c, "/"c) & """") With {.UseShellExecute = False})
            Exit Sub
        End If
        Process.Start(New ProcessStartInfo(psFile) With {.UseShellExecute = True})
    End Sub
#End Region

#Region "Log"
    Public Sub WriteLog(ByVal psText As String, Optional ByVal psFile As String = "")
        ' Any failure while writing the log is ignored, so logging never raises an error into its
        ' caller.
        On Error Resume Next
        If psFile = "" Then psFile = gLOGFile
        If psFile = "" Then Exit Sub
        File.AppendAllText(psFile, Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & psText & vbCrLf)
    End Sub

    Public Sub ErrorProc(ByVal psWhere As String)
        ' Reads VB's Err object, so it must run inside an On Error handler before Err is cleared.
        Dim lsMsg As String = psWhere & ":" & Err.Number & " " & Err.Description
        WriteLog(lsMsg)
        frmMsg.ShowMsg(lsMsg)
    End Sub

    Public Sub ErrorSave(ByVal psWhere As String, ByVal psText As String)
        WriteLog(psWhere & ":" & Err.Number & " " & Err.Description & " " & psText)
    End Sub

    Public Sub WriteErr(ByVal pEx As Exception)
        ' ToString includes the exception type and its stack trace.
        WriteLog(pEx.ToString)
    End Sub
#End Region
End Module

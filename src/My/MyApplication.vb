' At startup the application loads settings from BIStore.ini, ending the process if that file is
' missing, and then decides how to reach a store database. Without a BHQCntStr setting it opens
' the GCNT connection as the global goFC. With one, it reads every store that has a compno from
' the headquarters database into StoreList and connects to the first store. ConnectStore builds a
' store's connection string by swapping the headquarters database name in BHQCntStr for the
' store's DBName. Unhandled exceptions are passed to WriteErr.
Imports BIStore.bmBase
Imports BIStore.bmADODB

Namespace My
Partial Friend Class MyApplication
    Property FileName As String
    Property MailAddress As String
    Property BHQCntStr As String
    Property StoreList As New List(Of Store)
    Property SelectedStore As String = ""

    Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        On Error GoTo Err_1
        Dim lbReturn As Boolean
        Dim ls As String = ""
        Dim lsMsg As String = ""
        Dim lsLLID As String = ""
        Dim lsINI As String = "BIStore.ini"
        ' A missing ini file stops the process at once with End, so nothing after this runs.
        If Not FileExists(gReportPath & "\" & lsINI) Then
            MsgBox("ini ERROR:" & lsINI)
            End
        End If
        Call InitGlobal(lsINI)
        WriteLog("................")
        WriteLog("EXE=" & EXEName)
        WriteLog("INI=" & lsINI)
        WriteLog("LLID=" & LLID)
        WriteLog("AmtFmt=" & gAmtFmt)
        WriteLog("Calendar=" & gCalendar)
        WriteLog("DateSep=" & gDateSep)

        BHQCntStr = bmBase.getIni("PARAM", "BHQCntStr")
        gIDMENUCNTSTR = getIni("PARAM", "GCNTMENU")
        ' An empty BHQCntStr means a single database from GCNT. Otherwise the headquarters store
        ' list decides which database is used.
        If BHQCntStr = "" Then
            gCntStr = bmBase.getIni("PARAM", "GCNT")
            goFC = New FitsConnection(gCntStr)
            ' IsOpen is read straight after construction, with no separate Open call.
            If goFC.IsOpen = True Then
                WriteLog("Store DB connect OK. ")
            Else
                lsMsg = "Store DB connect Error:" & gCntStr
                frmMsg.ShowMsg(lsMsg)
                End
            End If
        Else
            lbReturn = (GetStoreList())
            If lbReturn = False Then End
            ' StoreList(0) is the first store ordered by zoneno and then listno, the order
            ' GetStoreList queries in.
            lbReturn = (ConnectStore(StoreList(0)))
            If lbReturn = False Then
                lsMsg = _T("無法連到資料庫-" & StoreList(0).DBName)
                WriteLog(lsMsg)
                MsgBox(lsMsg)
                End
            End If
        End If
        Call initBK3()

        WriteLog("Init OK. ")
Exit_1:
        On Error GoTo 0
        Exit Sub
Err_1:
        ErrorProc("StartUp")
        Resume Exit_1
    End Sub

    Private Function GetStoreList() As Boolean
        On Error GoTo Err_1
        Dim lcnt As FitsConnection
        Dim lbReturn As Boolean = False
        Dim lrs As FitsRS
        Dim lsMsg As String = ""
        Dim lo As Store
        ' The list is cleared first so it only holds this call's rows. A False return leaves it
        ' empty.
        StoreList.Clear()
        If BHQCntStr = "" Then Exit Function
        lcnt = New FitsConnection(BHQCntStr)
        If Not lcnt.IsOpen Then
            lsMsg = _T("無法連上BHQ資料庫")
            WriteLog(lsMsg)
            MsgBox(lsMsg)
            Exit Function
        End If

        ' Rows with an empty compno are excluded, because compno becomes the store's database
        ' name.
        lcnt.SQL = "Select storeID , compno from store where compno <> '' order by zoneno, listno "
        lrs = lcnt.Execute()
        Do Until lrs.EOF
            lo = New Store
            ' Appending "" turns a null field into an empty string.
            lo.DBName = lrs("CompNo") & ""
            lo.StoreID = lrs("Storeid") & ""
            StoreList.Add(lo)
            lrs.MoveNext()
        Loop
        If StoreList.Count = 0 Then
            lsMsg = _T("BHQ資料庫內沒有分店資料")
            WriteLog(lsMsg)
            MsgBox(lsMsg)
            Exit Function
        End If
        lbReturn = True
Exit_1:
        On Error GoTo 0
        Return lbReturn
Err_1:
        ErrorProc("GetStoreList")
        Resume Exit_1
    End Function

    Function ConnectStore(ByRef pStore As Store) As Boolean
        On Error GoTo Err_1
        Dim lbReturn As Boolean = False
        Dim lsCNT As String = BHQCntStr
        ' Replace compares case-sensitively here, so lower-case =bhq is normalised first. For
        ' example, DATABASE=bhq; with DBName S01 becomes DATABASE=S01;. Every =BHQ in the string
        ' is replaced, not only the database one.
        lsCNT = Replace(lsCNT, "=bhq", "=BHQ")
        lsCNT = Replace(lsCNT, "=BHQ", "=" & pStore.DBName)
        ' goFC and gStoreID change only on success, so a store that can't be opened keeps the current one.
        Dim lFC As New FitsConnection(lsCNT)
        If lFC.IsOpen Then
            goFC = lFC
            gStoreID = pStore.StoreID
        End If
        lbReturn = lFC.IsOpen
Exit_1:
        On Error GoTo 0
        Return lbReturn
Err_1:
        ErrorProc("ConnectStore")
        Resume Exit_1
    End Function

    Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        WriteErr(e.Exception)
    End Sub
End Class

Public Class Store
    ''' <summary>
    ''' Both properties are declared without As, so they are typed Object.
    ''' </summary>
    Property StoreID
    Property DBName
End Class

End Namespace

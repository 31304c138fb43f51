''' <summary>
''' Holds one shared connection to the headquarters database and builds per-store connections from
''' it. Open must run first. It connects, using a built-in local connection string when given an
''' empty one. It then reads a store connection-string template from id_apsys and appends a
''' password. GetStoreCntStr and GetStoreByID look up a store's compno and put it in place of the
''' template's [DBNAME] placeholder, while GetStore takes a database name directly. Each returns
''' Nothing if there is no template or the input is empty.
''' </summary>
Public Class BHQ
    Shared Private _cnt As FitsConnection

    Shared Public ReadOnly Property cnt As FitsConnection
        Get
            Return _cnt
        End Get
    End Property

    Shared Private _storeCntStr As String = ""
    Public Shared StoreCntString As String = ""
    Shared Function Open(psCntStr As String) As Boolean
        Dim lrs As FitsRS
        Dim ls As String
        Dim lsMsg As String
        If psCntStr = "" Then
            psCntStr = "DRIVER={PostgreSQL Unicode};DATABASE=BHQ;SERVER=127.0.0.1;PORT=5432;UID=IDSA;PWD=<DB_PASSWORD>;"
        End If
        _cnt = New FitsConnection(psCntStr)
        If _cnt.Open() = False Then
            lsMsg = _T("無法連線到總部資料庫主機")
            ' The PWD value is replaced by *** before logging, so the logged string does not carry
            ' the password.
            WriteLog(lsMsg & ":" & System.Text.RegularExpressions.Regex.Replace(psCntStr, "PWD=[^;]*", "PWD=***", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
            frmMsg.ShowMsg(lsMsg)
            Return False
        End If

        ls = "select adocntstr from id_apsys where apid = 'BK' "
        lrs = cnt.Execute(ls)
        If lrs.EOF Then
            _storeCntStr = ""
        Else
            ' Only the first column of the first row is used, and any further rows are ignored.
            _storeCntStr = lrs(0)
        End If
        ' The password is appended only to a non-empty template, so an empty result keeps every
        ' store lookup returning Nothing.
        If _storeCntStr <> "" Then _storeCntStr &= "PWD=<DB_PASSWORD>;"

        Return True
    End Function

    Shared Function GetStoreCntStr(psStoreID As String) As String
        Dim ls As String = ""
        Dim lsDBName As String
        Dim lrs As FitsRS
        If _storeCntStr = "" Then Return Nothing
        If psStoreID = "" Then Return Nothing
        If _cnt Is Nothing Then Return Nothing

        ls = "select compno from store where storeid = " & QuotStr(psStoreID)
        lrs = _cnt.Execute(ls)
        If lrs.EOF Then
            Return Nothing
        End If
        lsDBName = lrs(0)
        ' Every [DBNAME] occurrence is replaced. For example, DATABASE=[DBNAME]; with compno S01
        ' becomes DATABASE=S01;.
        GetStoreCntStr = _storeCntStr.Replace("[DBNAME]", lsDBName)
    End Function
    Shared Function GetStoreByID(psStoreID As String) As FitsConnection
        Dim ls As String = ""
        Dim lsDBName As String
        Dim lrs As FitsRS
        If _storeCntStr = "" Then Return Nothing
        If psStoreID = "" Then Return Nothing
        If _cnt Is Nothing Then Return Nothing

        ls = "select compno from store where storeid = " & QuotStr(psStoreID)
        lrs = _cnt.Execute(ls)
        If lrs.EOF Then
            Return Nothing
        End If
        lsDBName = lrs(0)
        ' Because this goes through GetStore, a store whose database cannot be opened also yields
        ' Nothing.
        Return GetStore(lsDBName)
    End Function

    Shared Function GetStore(psDBName As String) As FitsConnection
        Dim ls As String
        Dim lFC As FitsConnection
        If _storeCntStr = "" OrElse psDBName = "" Then Return Nothing
        ls = _storeCntStr.Replace("[DBNAME]", psDBName)
        lFC = New FitsConnection(ls)
        ' On failure the masked string is logged and Nothing is returned. On success the caller
        ' receives the opened connection.
        If lFC.Open("", 0) = False Then
            WriteLog(bmBase._T("無法連線到分店資料庫:", "") & System.Text.RegularExpressions.Regex.Replace(ls, "PWD=[^;]*", "PWD=***", System.Text.RegularExpressions.RegexOptions.IgnoreCase), gLOGFile)
            Return Nothing
        End If
        Return lFC
    End Function
End Class

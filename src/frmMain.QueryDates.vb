' Validates the query date range typed into txtDateB and txtDateE, showing the first problem in
' lblMsg and returning False, or storing the parsed dates in mdDateB and mdDateE and returning
' True.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Function CheckQryDate(Optional ByVal pbOneDate As Boolean = False) As Boolean
        lblMsg.Text = ""
        If txtDateB.Text.Trim = "" Then
            lblMsg.Text = _T("請輸入查詢起日", "")
            ' Exit Function returns the default False, leaving the reason in lblMsg.
            Exit Function
        End If
        If pbOneDate And txtDateE.Text.Trim = "" Then
            lblMsg.Text = _T("請輸入查詢迄日", "")
            Exit Function
        End If
        If Not bmBase.IsDate(txtDateB.Text.Trim) Then
            lblMsg.Text = _T("查詢起日格式錯誤", "")
            Exit Function
        End If
        If Not bmBase.IsDate(txtDateE.Text.Trim) Then
            lblMsg.Text = _T("查詢迄日格式錯誤", "")
            Exit Function
        End If
        mdDateB = bmBase.CVDate(txtDateB.Text.Trim)
        mdDateE = bmBase.CVDate(txtDateE.Text.Trim)
        ' Equal dates pass. mdDateB and mdDateE keep the parsed values even when this check fails.
        If mdDateB > mdDateE Then
            lblMsg.Text = _T("查詢迄日晚於查詢起日", "")
            Exit Function
        End If
        Return True
    End Function

End Class

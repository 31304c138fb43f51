Partial Public Class frmSure

    Public Function ShowMsg(ByVal psMsg As String, ByVal psTitle As String, ByVal pbFlag As Boolean) As Boolean
        lblMsg.Text = psMsg
        Me.Text = IIf(psTitle = "", "確認", psTitle)
        cmdCancel.Visible = pbFlag
        ' Without Cancel, OK moves from 90 to 150; the result is True only when the dialog closes
        ' with OK.
        cmdOK.Left = IIf(pbFlag, 90, 150)
        Return Me.ShowDialog() = DialogResult.OK
    End Function

End Class

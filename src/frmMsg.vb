Partial Public Class frmMsg

    Public Sub ShowMsg(ByVal psMsg As String, Optional ByVal psTitle As String = "", Optional ByVal pbFlag As Boolean = False)
        lblMsg.Text = psMsg
        ' An empty title falls back to the default caption, and ShowDialog blocks until the form
        ' closes.
        Me.Text = IIf(psTitle = "", "訊息", psTitle)
        Me.ShowDialog()
    End Sub

End Class

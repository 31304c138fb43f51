Partial Public Class fmMenuItem

    ''' <summary>
    ''' Fills the list from every menu item, runs the form modally, and on OK returns the first
    ''' selected row's number and name. When it returns False, both ByRef values are left as they
    ''' were.
    ''' </summary>
    Public Function ShowSelect(ByRef psItemNo As String, ByRef psItemName As String) As Boolean
        Dim lrs As FitsRS
        lvItem.BeginUpdate()
        lvItem.Items.Clear()
        lrs = goFC.Execute("select itemno, itemname from menuitem order by typeno, itemno", 0)
        Do While Not lrs.EOF
            ' Prefixing "" turns a NULL field, which FitsRS gives as Nothing, into "".
            lvItem.Items.Add(New ListViewItem(New String() {"" & lrs("itemno"), "" & lrs("itemname")}))
            lrs.MoveNext()
        Loop
        lvItem.EndUpdate()
        If Me.ShowDialog() <> DialogResult.OK OrElse lvItem.SelectedItems.Count = 0 Then Return False
        psItemNo = lvItem.SelectedItems(0).Text
        psItemName = lvItem.SelectedItems(0).SubItems(1).Text
        Return True
    End Function

    Private Sub lvItem_DoubleClick(sender As Object, e As System.EventArgs) Handles lvItem.DoubleClick
        ' Setting DialogResult closes the modal form as OK, which ShowSelect then reads.
        If lvItem.SelectedItems.Count > 0 Then Me.DialogResult = DialogResult.OK
    End Sub

End Class

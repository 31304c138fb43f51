Partial Public Class frmDate
    Public DatePicked As String = ""

    ''' <summary>
    ''' The calendar opens on psDateB when it parses as a date, else on today.
    ''' </summary>
    Public Function PickDate(ByVal psDateB As String, ByVal psDateE As String) As Boolean
        If IsDate(psDateB) Then
            MonthCalendar1.SetDate(CVDate(psDateB))
        Else
            MonthCalendar1.SetDate(Date.Today)
        End If
        If Me.ShowDialog() <> DialogResult.OK Then Return False
        ' The result is text in the gCalendar pattern, which CVDate can parse back.
        DatePicked = FormatFS(MonthCalendar1.SelectionStart, gCalendar)
        Return True
    End Function

End Class

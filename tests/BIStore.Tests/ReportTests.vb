Imports BIStore

Public Class ReportTests
    <Fact>
    Public Sub DailySummary_ColumnsFromChecksAndPayments()
        Reset()
        Sql("insert into xxcode values ('PayType', '1', '信用卡'), ('PayType', '2', '禮券')",
            "insert into m_check (opdate, checkno, checktime, custtotal, checkamt, orderamt, discount, markdown, prepaid, offsetamt, overpaid) values ('2026-11-02', 'C1', '12:00:00', 3, 1100, 920, 30, 50, 5, 6, 7)",
            "insert into m_pay values ('2026-11-02', 'C1', '', 600), ('2026-11-02', 'C1', '2', 500)")
        Dim f = ShowMain()
        f.txtDateB.Text = "2026-11-01" : f.txtDateE.Text = "2026-11-02"
        Dim g = Report(f.cmdPrint_A)
        Assert.NotNull(g)
        Assert.Equal(6, g.Rows)
        Assert.Equal("2026-11-02(一)", g(4, 0))
        Assert.Equal({3D, 1000D, 50D, 30D, 920D, 5D, 6D, 7D, 1100D, 600D, 0D, 500D}, Enumerable.Range(1, 12).Select(Function(c) CDec(g(4, c))).ToArray())
        Assert.Equal(1000D, CDec(g(5, 2)))
        f.Close()
    End Sub
End Class

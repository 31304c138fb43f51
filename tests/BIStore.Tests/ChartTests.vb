Imports System.Drawing
Imports System.IO
Imports BIStore

Public Class ChartTests
    Private Shared Function ChartPage() As frmMain
        Dim f = ShowMain()
        ' Switches the main form to the chart tab, and DoEvents runs the pending window messages
        ' before the test clicks anything.
        f.tabPage.SelectedTab = f.pagChart
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Values(ByVal pGroup As C1.Win.C1Chart.ChartGroup) As Decimal()
        ' Reads every Y of the group's first series as Decimal, so whole arrays can be compared.
        Return Enumerable.Range(0, pGroup.ChartData.SeriesList(0).Y.Length).Select(Function(i) CDec(pGroup.ChartData.SeriesList(0).Y(i))).ToArray()
    End Function

    <Fact>
    Public Sub Trend_DayNetSalesBarsCustomersOnSecondGroup_SavedAsJpeg()
        Reset()
        Sql("insert into m_check (opdate, checkno, checktime, custtotal, checkamt, orderamt, discount) values " &
            "('2026-11-01', 'C1', '11:00:00', 2, 330, 300, 30), ('2026-11-01', 'C2', '12:00:00', 3, 200, 200, 0), " &
            "('2026-11-03', 'C3', '12:00:00', 1, 150, 150, 0), ('2026-11-04', 'C4', '12:00:00', 9, 999, 999, 0)")
        Dim f = ChartPage()
        f.txtDateB.Text = "2026-10-31" : f.txtDateE.Text = "2026-11-03"
        Dim lsFile As String = Nothing
        Dim lbClosed As Boolean
        ' The second delegate gets the opened frmChart; it saves the image, closes the form and
        ' records whether the form is hidden afterwards.
        Dim c = WithForm(Of frmChart)(Sub() f.cmdChartBI.PerformClick(),
                                      Sub(v)
                                          lsFile = Path.Combine(TestDir, v.FileName)
                                          v.cmdSaveExcel.PerformClick()
                                          v.cmdExit.PerformClick()
                                          lbClosed = Not v.Visible
                                      End Sub)
        Assert.NotNull(c)
        Assert.True(lbClosed)
        Assert.True(f.Enabled, "main window left disabled after 關閉")
        Dim g = c.C1Chart1.ChartGroups
        Assert.Equal(C1.Win.C1Chart.Chart2DTypeEnum.Bar, g(0).ChartType)
        ' There is one X label per day from 10-31 to 11-03, written as the day of the month.
        Assert.Equal({"31", "1", "2", "3"}, Enumerable.Range(0, 4).Select(Function(i) CStr(g(0).ChartData.SeriesList(0).X(i))).ToArray())
        ' For the bars, checks C1 and C2 give 500 on 11-01, C3 gives 150 on 11-03, and days
        ' without checks give 0; C4 on 11-04 lies past the end date.
        Assert.Equal({0D, 500D, 0D, 150D}, Values(g(0)))
        Assert.Equal(C1.Win.C1Chart.Chart2DTypeEnum.XYPlot, g(1).ChartType)
        ' The second group holds customers: 2 + 3 = 5 on 11-01 and 1 on 11-03.
        Assert.Equal({0D, 5D, 0D, 1D}, Values(g(1)))
        Assert.Equal("", f.lblMsg.Text)
        ' 存成圖檔: a JPEG in FilePath with the bars drawn (the first series is blue).
        Using lImg As New Bitmap(lsFile)
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, lImg.RawFormat.Guid)
            ' Every fourth pixel in each direction is sampled, and one clearly blue pixel is
            ' enough; thresholds are used because JPEG shifts colors.
            Assert.Contains(Enumerable.Range(0, lImg.Width \ 4).SelectMany(Function(x) Enumerable.Range(0, lImg.Height \ 4).Select(Function(y) lImg.GetPixel(x * 4, y * 4))),
                            Function(p) p.B > 180 AndAlso p.R < 80 AndAlso p.G < 80)
        End Using
        f.Close()
    End Sub

    <Fact>
    Public Sub TopFive_SixSlicesByAmountThenByQuantity()
        Reset()
        ' A is split over two days; the row after the range and the refund (negative price) stay out.
        Sql("insert into orderi (orderdate, opdate, itemname, qty, amt, price) values " &
            "('2026-11-01', '2026-11-01', 'A', 1, 200, 200), ('2026-11-02', '2026-11-02', 'A', 0, 300, 300), " &
            "('2026-11-01', '2026-11-01', 'B', 2, 300, 150), ('2026-11-01', '2026-11-01', 'C', 3, 200, 70), " &
            "('2026-11-01', '2026-11-01', 'D', 4, 100, 25), ('2026-11-01', '2026-11-01', '牛肉麵', 5, 60, 12), " &
            "('2026-11-01', '2026-11-01', 'F', 6, 30, 5), ('2026-11-01', '2026-11-01', 'G', 10, 10, 0), " &
            "('2026-11-03', '2026-11-03', 'G', 90, 9000, 100), ('2026-11-02', '2026-11-02', 'B', -50, -900, -18)")
        Dim f = ChartPage()
        f.txtDateB.Text = "2026-11-01" : f.txtDateE.Text = "2026-11-02"
        ' In this test the zero-price G row is counted, giving 10 in both charts.
        f.chkNoCalcByZero.Checked = False
        ' Each call clicks the item chart again and returns every slice as label=first Y value,
        ' shown with up to two decimals.
        Dim lPie = Function() As String()
                       Dim c = WithForm(Of frmChart)(Sub() f.cmdChartItem.PerformClick())
                       Assert.NotNull(c)
                       Assert.Equal(C1.Win.C1Chart.Chart2DTypeEnum.Pie, c.C1Chart1.ChartGroups(0).ChartType)
                       Return c.C1Chart1.ChartGroups(0).ChartData.SeriesList.Select(Function(s) s.Label & "=" & CDec(s.Y(0)).ToString("0.##")).ToArray()
                   End Function
        f.optAmt.Checked = True
        ' For amounts, A is 200 + 300 = 500 out of a total of 1200, so 41.67%; F 30 and G 10 fall
        ' outside the top five and form 其它 = 40.
        Assert.Equal({"A(41.67%)=500", "B(25%)=300", "C(16.67%)=200", "D(8.33%)=100", "牛肉麵(5%)=60", "其它(3.33%)=40"}, lPie())
        f.optQty.Checked = True
        ' For quantities the total is 31 and G is 10/31 = 32.26%; B 2 plus A 1 + 0 give 其它 = 3,
        ' since the refund's -50 stays out.
        Assert.Equal({"G(32.26%)=10", "F(19.35%)=6", "牛肉麵(16.13%)=5", "D(12.9%)=4", "C(9.68%)=3", "其它(9.68%)=3"}, lPie())
        f.Close()
    End Sub

    <Fact>
    Public Sub EmptyDateOrStartAfterEnd_MessageAndNoChart()
        Reset()
        Dim f = ChartPage()
        f.txtDateB.Text = "" : f.txtDateE.Text = "2026-11-02"
        ' An empty begin date sets the message, and WithForm gives Nothing, so no chart form is
        ' expected.
        Assert.Null(WithForm(Of frmChart)(Sub() f.cmdChartBI.PerformClick()))
        Assert.Equal("一定要輸入查詢日期區間", f.lblMsg.Text)
        ' A begin date after the end date gives the other message, for the item chart as well.
        f.txtDateB.Text = "2026-11-03"
        Assert.Null(WithForm(Of frmChart)(Sub() f.cmdChartItem.PerformClick()))
        Assert.Equal("查詢起日不可大於查詢迄日", f.lblMsg.Text)
        f.Close()
    End Sub
End Class

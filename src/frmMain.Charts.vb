' Builds sales charts for the date range typed in txtDateB and txtDateE, and moves that range by
' whole months. The daily chart calls bmBK3.CalcDailySales once per day and plots the daily amount
' as bars and the customer count as an XY line. The item chart runs one grouped query on orderi,
' keeps the first five rows and folds the rest into a sixth slot, then draws a pie with percentage
' labels. Both chart handlers hide the clicked button while they work and show it again at EndPro,
' on success, on a validation failure and after an error.
#Region "Imports ..."

Option Strict Off
Option Explicit On

Imports System
Imports System.Security.Cryptography

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime

Imports BIStore.FitsTools
Imports BIStore.FitsDB
Imports BIStore.bmBase
Imports BIStore.bmFile
Imports BIStore.bmFTP
Imports BIStore.bmMath
Imports BIStore.bmNum
Imports BIStore.bmGrid
Imports BIStore.bmData
Imports BIStore.bmValidate

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Both dates are inclusive, so the arrays hold li_days + 1 entries. For example, if the range
	''' starts on day 1 and ends on day 3, DateDiff gives 2, the arrays run from 0 to 2, and the
	''' loop runs three times.
	''' </summary>
	Private Sub cmdChartBI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChartBI.Click

		Dim lsDateB As String
		Dim lsDateE As String
		Dim lmDateB As Date
		Dim lmDateE As Date
		Dim li_day As Integer
		Dim li_days As Integer
		Dim lam() As Decimal
		Dim lsd() As String
		Dim liCustn() As Integer
		Dim lld_CheckAmt As Decimal
		Dim lld_ItemAmt As Decimal
		Dim lld_ServAmt As Decimal
		Dim lld_Prepaid As Decimal
		Dim lld_Offset As Decimal
		Dim lld_DayAmt As Decimal
		Dim lld_DayCustn As Integer
		Dim lld_Cost As Decimal
		Dim lld_Overpaid As Decimal
		Dim lld_Discount As Decimal
		Dim lld_Markdown As Decimal
		Dim lss_ErrMsg As String
		Dim lfrmChart As frmChart

		On Error GoTo ErrProc

		' Hiding the button keeps it from being clicked again while DoEvents runs inside the loop.
		sender.visible = False

		lss_ErrMsg = ""

		lsDateB = txtDateB.Text.Trim
		lsDateE = txtDateE.Text.Trim

		' An empty box jumps to EndPro instead of exiting, so the button becomes visible again.
		If lsDateB = "" Or lsDateE = "" Then
			lss_ErrMsg = "一定要輸入查詢日期區間"
            bmBase.DisplblMsg(Me.lblMsg, lss_ErrMsg, 0)
			GoTo EndPro
        End If

        lmDateB = bmBase.CVDate(lsDateB)
        lmDateE = bmBase.CVDate(lsDateE)

		' A reversed range is rejected before the arrays are sized, so DateDiff is never negative
		' at this point.
		If lmDateB > lmDateE Then
			lss_ErrMsg = "查詢起日不可大於查詢迄日"
            bmBase.DisplblMsg(Me.lblMsg, lss_ErrMsg, 0)
			GoTo EndPro
		End If
		li_days = Math.Abs(DateDiff("d", lmDateB, lmDateE))

		ReDim lsd(0 To li_days)
		ReDim lam(0 To li_days)
		ReDim liCustn(0 To li_days)

		li_day = 0

		Do While lmDateB <= lmDateE

			' The X label holds only the day of the month, so a range that crosses a month end
			' shows, for example, 31 followed by 1.
			lsd(li_day) = CStr(lmDateB.Day)
			' The ByRef outputs are zeroed before each call so that no earlier day's values are
			' passed in.
			lld_DayCustn = 0
			lld_CheckAmt = 0
			lld_ItemAmt = 0
			lld_ServAmt = 0
			lld_Prepaid = 0
			lld_Offset = 0
			lld_DayAmt = 0
			lld_Cost = 0
			lld_Overpaid = 0
			lld_Discount = 0
			lld_Markdown = 0

            ' Of the outputs, only the day amount and the customer count are kept for the chart.
            bmBK3.CalcDailySales(lmDateB, "", lld_CheckAmt _
                                             , lld_ItemAmt _
                                             , lld_ServAmt _
                                             , lld_Prepaid _
                                             , lld_Offset _
                                             , lld_DayAmt _
                                             , lld_DayCustn _
                                             , lld_Cost _
                                             , lld_Overpaid _
                                             , lld_Discount _
                                             , lld_Markdown)

			lam(li_day) = lld_DayAmt
			liCustn(li_day) = lld_DayCustn

            ' The progress message and DoEvents keep the form repainting during a long range.
            lss_ErrMsg = bmBase._T("查詢資料:", "") & lmDateB
            bmBase.DisplblMsg(Me.lblMsg, lss_ErrMsg, 0)
            bmBase.DoEvents()

			li_day += 1
			' Advancing the date ends the loop after exactly li_days + 1 passes, which keeps
			' li_day inside the array bounds.
			lmDateB = lmDateB.AddDays(1)

		Loop

		lfrmChart = New frmChart

		With lfrmChart.C1Chart1

			.Footer.Text = bmBase._T("期間營業走勢圖", "")
			.Footer.Visible = True

			.Legend.Orientation = LegendOrientationEnum.Auto
			.Legend.Visible = True

			.ChartArea.AxisX.Text = bmBase._T("營業日", "")
			.ChartArea.AxisX.GridMajor.Visible = False
			.ChartArea.AxisY.Text = bmBase._T("營業額", "")
			.ChartArea.AxisY2.Text = bmBase._T("客數", "")

			' Group 0 draws the amounts as bars and group 1 draws the customer counts, whose axis
			' is titled on AxisY2. Both groups share the same day labels in lsd.
			With .ChartGroups(0)

				.ChartData.SeriesList.Clear()
				lfrmChart.C1Chart1.Refresh()

				.ChartType = Chart2DTypeEnum.Bar

				.ChartData.SeriesList.Add(New C1.Win.C1Chart.ChartDataSeries)

				.ChartData.SeriesList(0).Label = bmBase._T("營業額", "")
				.ChartData.SeriesList(0).X.CopyDataIn(lsd)
				.ChartData.SeriesList(0).Y.CopyDataIn(lam)

			End With

			With .ChartGroups(1)

				.ChartData.SeriesList.Clear()
				lfrmChart.C1Chart1.Refresh()

				.ChartType = Chart2DTypeEnum.XYPlot

				.ChartData.SeriesList.Add(New C1.Win.C1Chart.ChartDataSeries)

				.ChartData.SeriesList(0).Label = bmBase._T("客數", "")
				.ChartData.SeriesList(0).X.CopyDataIn(lsd)
				.ChartData.SeriesList(0).Y.CopyDataIn(liCustn)

			End With

			lblMsg.Text = ""
            bmBase.DoEvents()

			lfrmChart.ShowForm(msMailTo)

		End With

EndPro:
		On Error Resume Next
		sender.visible = True
		Exit Sub

' After ErrorProc, control returns to EndPro so the button is restored.
ErrProc:
        bmBase.ErrorProc("cmdChartBI_Click")
		GoTo EndPro
		Resume Next

	End Sub

	Private Sub cmdChartItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChartItem.Click

		Dim lsDateB As String
		Dim lsDateE As String
		Dim lmDateB As Date
		Dim lmDateE As Date
		Dim lss_ErrMsg As String
		Dim lfrmChart As frmChart
		Dim lsd() As String
		Dim lam() As Decimal
		Dim lam_Sum As Decimal
		Dim lld_SumAmt As Decimal
		Dim lld_SumQty As Decimal
		Dim li_rs As FitsRS
		Dim lss_ItemName As String
		Dim liItem As Integer
		Dim liItems As Integer
		Dim lds As Decimal
		Dim li As Integer
		Dim lcdsS As C1.Win.C1Chart.ChartDataSeries

		On Error GoTo ErrProc

		sender.visible = False

		lss_ErrMsg = ""

		lsDateB = txtDateB.Text.Trim
		lsDateE = txtDateE.Text.Trim

		If lsDateB = "" Or lsDateE = "" Then
			lss_ErrMsg = "一定要輸入查詢日期區間"
            bmBase.DisplblMsg(Me.lblMsg, lss_ErrMsg, 0)
			GoTo EndPro
        End If

        lmDateB = bmBase.CVDate(lsDateB)
        lmDateE = bmBase.CVDate(lsDateE)

		If lmDateB > lmDateE Then
			lss_ErrMsg = "查詢起日不可大於查詢迄日"
            bmBase.DisplblMsg(Me.lblMsg, lss_ErrMsg, 0)
			GoTo EndPro
        End If

        ' With liItems = 5 there are six slots. Indices 0 to 4 take the five leading rows, and
        ' index 5 collects everything after them under the label set below.
        liItems = 5

        ReDim lsd(0 To liItems)
        ReDim lam(0 To liItems)

        For liItem = 0 To liItems

            lsd(liItem) = ""
            lam(liItem) = 0

        Next

        lsd(liItems) = bmBase._T("其它", "")

        ' The range includes both end dates. The dates are quoted through goFC.QuotDate and joined
        ' directly into the SQL text.
        goFC.SQL = "select itemName , sum(amt) as sumAmt , sum(qty) as sumQty from orderi " & _
                    " where opdate >= " & goFC.QuotDate(lmDateB) & _
                    "   and opdate <= " & goFC.QuotDate(lmDateE)

        ' When checked, rows with a zero price are left out. Otherwise they are counted, and rows
        ' with a negative price are excluded either way.
        If chkNoCalcByZero.Checked Then
            goFC.SQL &= " and price > 0 "
        Else
            goFC.SQL &= " and price >= 0 "
        End If

        goFC.SQL &= " group by itemname "

        ' The sort must use the same measure that optAmt selects below, so that the first five
        ' rows are the top five by that measure.
        If optAmt.Checked Then
            goFC.SQL &= " order by sum(amt) desc "
        Else
            goFC.SQL &= " order by sum(qty) desc "
        End If

        bmBase.WriteLog(goFC.SQL)

        li_rs = goFC.Execute("", 0)

        liItem = 0

        Do While Not li_rs.EOF

            lss_ItemName = li_rs("ItemName") & ""
            lld_SumAmt = bmBase.ValFS(li_rs("SumAmt") & "")
            lld_SumQty = bmBase.ValFS(li_rs("SumQty") & "")

            ' Trace with eight rows: rows 1 to 5 fill indices 0 to 4 and leave liItem at 5. Rows
            ' 6, 7 and 8 are then added into lam(5), and liItem stays at 5. If there are fewer
            ' than five rows, the unused slots keep an empty label and a value of 0.
            If liItem = liItems Then
                If optAmt.Checked Then
                    lam(liItem) += lld_SumAmt
                Else
                    lam(liItem) += lld_SumQty
                End If
            Else
                lsd(liItem) = lss_ItemName
                If optAmt.Checked Then
                    lam(liItem) = lld_SumAmt
                Else
                    lam(liItem) = lld_SumQty
                End If
            End If

            If liItem >= liItems Then
                liItem = liItems
            Else
                liItem += 1
            End If

            li_rs.MoveNext()

        Loop

        ' The six slots together hold the total of every returned row, and that total is the
        ' denominator for the percentages.
        lam_Sum = 0

        For li = 0 To liItems

            lam_Sum += lam(li)

        Next

        lfrmChart = New frmChart

        With lfrmChart

            .C1Chart1.Legend.Text = bmBase._T("銷售TOP5佔比圖", "")
            .C1Chart1.Legend.Orientation = LegendOrientationEnum.Auto
            .C1Chart1.Legend.Visible = True
            With .C1Chart1.ChartGroups(0)

                .ChartData.SeriesList.Clear()
                lfrmChart.C1Chart1.Refresh()

                .ChartType = Chart2DTypeEnum.Pie

                For liItem = 0 To liItems

                    ' Each slice is its own one-point series, so its label and colour can be set
                    ' separately.
                    lcdsS = .ChartData.SeriesList.AddNewSeries
                    lcdsS.PointData.Length = 1
                    lcdsS.Y(0) = lam(liItem)

                    ' The colours are fixed by rank, with index 5 always used for the combined
                    ' remainder.
                    Select Case liItem
                        Case 0
                            lcdsS.LineStyle.Color = Color.Blue
                        Case 1
                            lcdsS.LineStyle.Color = Color.Red
                        Case 2
                            lcdsS.LineStyle.Color = Color.Orange
                        Case 3
                            lcdsS.LineStyle.Color = Color.Yellow
                        Case 4
                            lcdsS.LineStyle.Color = Color.Green
                        Case 5
                            lcdsS.LineStyle.Color = Color.DeepPink
                    End Select

                    ' The percentage is rounded to two decimals. For example, 123 out of 456 gives
                    ' 1,230,000 / 456 = 2697.37; adding 0.5 and taking Int gives 2697, and
                    ' dividing by 100 gives 26.97. A total of zero skips the division and gives 0.
                    lds = 0
                    If lam_Sum = 0 Then
                        lds = "0.00"
                    Else
                        lds = Int(((lam(liItem) * 10000) / lam_Sum) + 0.5) / 100
                    End If

                    lcdsS.Label = lsd(liItem) & "(" & lds & "%)"

                Next

            End With

            .ShowForm(msMailTo)

        End With

EndPro:
		On Error Resume Next
		sender.visible = True
		Exit Sub

ErrProc:
        bmBase.ErrorProc("cmdChartItem_Click")
		GoTo EndPro
		Resume Next

	End Sub

    ''' <summary>
    ''' The first eight characters of txtDateB plus "01" form the first day of its month. The start
    ''' moves back one month, and the end becomes one month after the new start minus one day, so
    ''' the range covers the whole previous month, including its last day.
    ''' </summary>
    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        Dim ls_YM As String = ""
        Dim ls_day As String = ""
        Dim lmDateB As Date
        Dim lsStmp As String

        On Error GoTo ErrProc

        lsStmp = LeftFS(txtDateB.Text, 8) & "01"

        lmDateB = DateAdd("m", -1, lsStmp)
        ' FormatFS writes the date back in the calendar set by bmBase.gCalendar, so the text stays
        ' in the format that the next click slices.
        txtDateB.Text = FormatFS(CStr(lmDateB), bmBase.gCalendar)
        lmDateB = DateAdd("m", 1, lmDateB)
        lmDateB = DateAdd("d", -1, lmDateB)
        txtDateE.Text = FormatFS(CStr(lmDateB), bmBase.gCalendar)

EndPro:
        On Error Resume Next
        Exit Sub

ErrProc:
        bmBase.ErrorProc("cmdLeft_Click")
        GoTo EndPro
        Resume Next
    End Sub

    ''' <summary>
    ''' This works the same way as cmdLeft_Click but moves forward, covering the first through the
    ''' last day of the following month.
    ''' </summary>
    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        Dim ls_YM As String = ""
        Dim ls_day As String = ""
        Dim lsStmp As String
        Dim lmDateB As Date

        On Error GoTo ErrProc

        lsStmp = LeftFS(txtDateB.Text, 8) & "01"

        lmDateB = DateAdd("m", 1, lsStmp)
        txtDateB.Text = FormatFS(CStr(lmDateB), bmBase.gCalendar)
        lmDateB = DateAdd("m", 1, lmDateB)
        lmDateB = DateAdd("d", -1, lmDateB)
        txtDateE.Text = FormatFS(CStr(lmDateB), bmBase.gCalendar)

EndPro:
        On Error Resume Next
        Exit Sub

ErrProc:
        bmBase.ErrorProc("cmdRight_Click")
        GoTo EndPro
        Resume Next
    End Sub

End Class

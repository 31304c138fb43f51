' Builds daily sales reports in the fgRpt grid of a new frmView and shows them with ShowForm. The
' reports are: per-item sales by day, sales or customer count by time slot and day, per-menu-item
' sales by day grouped by type, and one chosen item's sales by time slot and day. Each report
' checks the query dates with CheckQryDate, then writes a title row, a store row and a header row.
' It adds one data row per item or day from row 3 on, then a total row and, in three of the four
' reports, a row-total column. Figures come from ORDERI through goFC.Execute, either directly or
' through CalcItemSales and CalcItemTimeSales, which return False after calling ErrorProc so
' callers zero the values. optAmt picks the measure shown in the day or slot cells, and
' chkNoCalcByZero narrows which prices count in the two item-by-day reports.
Imports C1.Win.C1FlexGrid
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '統計銷售日報表
#Region "function cmdPrint_B_Click"
    ''' <summary>
    ''' Per-item daily report. Columns 1 and 2 always hold each item's range totals of amount and
    ''' quantity, and columns from 3 on hold one day each, with amount or quantity as optAmt
    ''' selects. For a three-day range the day columns are 3 to 5 and the row-total column lands at
    ''' 6.
    ''' </summary>
    Private Sub cmdPrint_B_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                              Handles cmdPrint_B.Click
        Dim mdDate As Date
        Dim mdAmt As Decimal
        Dim mfrmView As frmView
        Dim i As Integer
        Dim rs As FitsRS
        Dim rs2 As FitsRS
        Dim sItemName As String

        Dim lSumX As Integer
        Dim vA, vX, vItem As String

        vA = ""
        vX = ""
        On Error GoTo errHandle
        ' A failed date check jumps to exitHandle before the button is hidden; exitHandle still
        ' sets it visible, which leaves it as it was.
        If CheckQryDate(False) = False Then GoTo exitHandle
        Me.Cursor = Cursors.WaitCursor
        ' Hiding the clicked button and pumping messages keeps a second click from starting
        ' another run while the queries execute; every exit path goes through exitHandle, which
        ' shows it again.
        sender.Visible = False
        DoEvents()

        mfrmView = New frmView
        vItem = _T("品名#銷售金額#數量#", "")
        mfrmView.lblTitle.Text = sender.Text
        With mfrmView.fgRpt
            ' Day columns start at 3 and one row-total column follows them, so within 100 columns
            ' the range can span at most 96 days.
            .Cols = 100
            .AddItem(ControlChars.Tab & sender.Text)
            .AddItem(_T("店代號", "") & ControlChars.Tab & gStoreID)
            If optAmt.Checked = True Then
                ' Row 0 is the title row just added; column 10 of it carries the measure label.
                .SetData(0, 10, _T("[統計金額]", ""))
            Else
                .SetData(0, 10, _T("[統計數量]", ""))
            End If
            .AddItem(vItem.Replace("#", ControlChars.Tab))
            ' Header row 2 gets one MM-dd(weekday) label per day from mdDateB to mdDateE
            ' inclusive; writing headers to row 2 and summing from row 3 assumes the three AddItem
            ' calls produced rows 0 to 2.
            mdDate = Me.mdDateB
            i = 3
            Do While mdDate <= Me.mdDateE
                .SetData(2, i, _
                     FormatFS(mdDate, "MM-dd") & "(" & _
                     CWeekDay(mdDate) & ")")
                mdDate = DateAdd("D", 1, mdDate)
                i = i + 1
            Loop

            ' One query over the whole range, grouped by item name and sorted descending on the
            ' selected measure, fixes the row order of the report and supplies columns 1 and 2.
            vSQL = "select ItemName, "
            vSQL = vSQL & " Sum(Qty) AS SumQty, Sum(Amt) AS SumAmt "
            vSQL = vSQL & " from ORDERI  "
            vSQL = vSQL & " Where OrderDate >= " & goFC.QuotDate(txtDateB.Text)
            vSQL = vSQL & " And OrderDate <= " & goFC.QuotDate(txtDateE.Text)
            ' Checked leaves out zero-price lines; either way negative prices are left out.
            If chkNoCalcByZero.Checked = True Then
                vSQL = vSQL & " And Price > 0 "
            Else
                vSQL = vSQL & " And Price >= 0 "
            End If
            vSQL = vSQL & " GROUP BY ItemName "
            If optAmt.Checked = True Then
                vSQL = vSQL & " Order By SumAmt Desc "
            Else
                vSQL = vSQL & " Order By SumQty Desc "
            End If
            rs = goFC.Execute(vSQL, 0)
            Do While Not rs.EOF
                sItemName = rs.GetData("ItemName")
                ' New data row; Rows - 1 addresses it for the rest of this iteration.
                .AddItem(sItemName)
                .SetData(.Rows - 1, 1, RoundFS(rs.GetData("SumAmt")))
                .SetData(.Rows - 1, 2, RoundFS(rs.GetData("SumQty")))
                i = 3
                mdDate = Me.mdDateB
                Do While mdDate <= Me.mdDateE
                    ' One query runs per item per day, so the query count is items times days; it
                    ' keeps the same price filter as the range query.
                    vSQL = "Select "
                    vSQL = vSQL & " Sum(Qty) AS SumQty, Sum(Amt) AS SumAmt "
                    vSQL = vSQL & " from ORDERI  "
                    vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(mdDate)
                    vSQL = vSQL & If(chkNoCalcByZero.Checked = True, " And Price > 0 ", " And Price >= 0 ")
                    vSQL = vSQL & " And ItemName = " & QuotStr(sItemName, False)
                    rs2 = goFC.Execute(vSQL, 0)
                    ' No returned row puts zero in that day's cell.
                    If rs2.EOF Then
                        mdAmt = 0
                    Else
                        If optAmt.Checked = True Then
                            mdAmt = rs2.GetData("SumAmt")
                        Else
                            mdAmt = rs2.GetData("SumQty")
                        End If
                    End If
                    .SetData(.Rows - 1, i, RoundFS(mdAmt))
                    mdDate = DateAdd("D", 1, mdDate)
                    i = i + 1
                Loop

                rs.MoveNext()
            Loop
            ' Total row: each column is summed from row 3 down to this row itself, whose cell is
            ' still empty when the sum is taken.
            .AddItem(_T("合計", ""))
            .SetData(.Rows - 1, 1, .Aggregate(AggregateEnum.Sum, 3, 1, .Rows - 1, 1))
            .SetData(.Rows - 1, 2, .Aggregate(AggregateEnum.Sum, 3, 2, .Rows - 1, 2))
            mdDate = Me.mdDateB
            i = 3
            Do While mdDate <= Me.mdDateE
                .SetData(.Rows - 1, i, .Aggregate(AggregateEnum.Sum, 3, i, .Rows - 1, i))
                mdDate = DateAdd("D", 1, mdDate)
                i = i + 1
            Loop
            '小計
            lSumX = i
            ' After the day loop i is one past the last day column, so it becomes the row-total
            ' column; the loop below also covers the total row, which yields the grand total.
            .SetData(2, lSumX, _T("合計", ""))
            ' Each row total sums only the day columns 3 to lSumX - 1, so the range columns 1 and
            ' 2 stay out of it.
            For i = 3 To .Rows - 1
                .SetData(i, lSumX, .Aggregate(AggregateEnum.Sum, i, 3, i, (lSumX - 1)))
            Next
        End With

        Me.Cursor = Cursors.Arrow
        mfrmView.ShowForm(msMailTo)
exitHandle:
        On Error Resume Next
        Me.Cursor = Cursors.Arrow
        sender.visible = True
        Exit Sub
errHandle:
        ' ErrorProc gets the handler name, then control joins the normal exit so the cursor and
        ' button are restored.
        ErrorProc("cmdPrint_B_Click")
        GoTo exitHandle
        Resume Next
    End Sub
#End Region

#Region "function cmdPrint_C_Click"
    ''' <summary>
    ''' Time-slot report: one row per day and one column per RPTTIMESET slot in ListNo order, each
    ''' cell holding the amount or customer count CalcTimeSales gives for that day and slot. With
    ''' four slots, the slot columns are 1 to 4 and the row total is column 5.
    ''' </summary>
    Private Sub cmdPrint_C_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles cmdPrint_C.Click
        Dim mdValue As Decimal
        Dim mdvar As Decimal
        Dim mdAmt As Decimal
        Dim mlCustQty As Integer
        Dim mlChecks As Integer
        Dim mdDate As Date
        Dim mfrmView As frmView
        Dim i As Integer
        Dim mIntX As Integer    '起開始欄用數數
        Dim mSetTime As String
        Dim rs As FitsRS
        Dim rs1 As FitsRS
        Dim mS1, mS2 As String
        Dim mbCalcOK As Boolean
        Dim lSumX As Integer
        Dim vA, vX As String
        vA = ""
        vX = ""
        On Error GoTo errHandle
        If CheckQryDate(False) = False Then GoTo exitHandle
        Me.Cursor = Cursors.WaitCursor
        sender.Visible = False
        DoEvents()
        mfrmView = New frmView
        ' Slot columns start at mIntX; the header loop adds i, which still holds its default zero
        ' there, so the first slot lands in column 1.
        mIntX = 1
        vX = _T("時段", "")
        mfrmView.lblTitle.Text = sender.Text
        With mfrmView.fgRpt
            .Cols = 100
            .AddItem(ControlChars.Tab & sender.Text)
            .AddItem(_T("店代號", "") & ControlChars.Tab & gStoreID)
            If optAmt.Checked = True Then
                .SetData(0, 10, _T("[統計金額]", ""))
            Else
                .SetData(0, 10, _T("[統計客數]", ""))
            End If
            .AddItem(vX)
            ' The same ordered slot query runs again for every day and for the total row, so
            ' header, day cells and totals line up in ListNo order.
            mSetTime = "Select * from RPTTIMESET order By ListNo"
            rs = goFC.Execute(mSetTime, 0)
            Do While Not rs.EOF
                ' Header text joins the slot name with its begin and end times, e.g.
                ' Lunch(11:00-14:00).
                vX = rs.GetData("RptTimeName") & "(" & rs.GetData("TimeB") & "-" & rs.GetData("TimeE") & ")"
                .SetData(.Rows - 1, mIntX + i, vX)
                i = i + 1
                rs.MoveNext()
            Loop
            mdDate = Me.mdDateB
            Do While mdDate <= Me.mdDateE
                ' Day rows use the gCalendar format, unlike the MM-dd headers of the item reports.
                .AddItem(Format(mdDate, gCalendar) & "(" & CWeekDay(mdDate) & ")")
                rs1 = goFC.Execute(mSetTime, 0)
                i = 0
                Do While Not rs1.EOF
                    mS1 = rs1.GetData("TimeB")
                    mS2 = rs1.GetData("TimeE")
                    ' Only mdAmt, mlCustQty and mlChecks are read after this call; the repeated
                    ' mdvar arguments are not used afterwards.
                    mbCalcOK = CalcTimeSales(mdDate, mS1, mS2, mdvar, mdvar, mdvar, mdvar, mdvar, mdvar, _
                                   mdAmt, mlCustQty, mlChecks)
                    If mbCalcOK = False Then
                        mdAmt = 0
                        mlCustQty = 0
                        mlChecks = 0
                    End If
                    ' The day cells show either the amount or the customer count. CalcTimeSales
                    ' failing leaves all three at zero.
                    If optAmt.Checked = True Then
                        mdValue = mdAmt
                    Else
                        mdValue = mlCustQty
                    End If
                    .SetData(.Rows - 1, mIntX + i, mdValue)
                    i = i + 1
                    rs1.MoveNext()
                Loop
                mdDate = DateAdd("D", 1, mdDate)
            Loop
            ' Total row: the slot query is walked again only to count columns from 1, each summing
            ' rows 3 down to this row.
            .AddItem(_T("合計", ""))
            mSetTime = "Select * from RPTTIMESET order By ListNo"
            rs = goFC.Execute(mSetTime, 0)
            i = 1
            Do While Not rs.EOF
                .SetData(.Rows - 1, i, .Aggregate(AggregateEnum.Sum, 3, i, (.Rows - 1), (i)))
                i = i + 1
                rs.MoveNext()
            Loop
            '小計
            lSumX = i
            ' i ends one past the last slot column, giving the row-total column; the loop covers
            ' the total row too, giving the grand total.
            .SetData(2, lSumX, _T("合計", ""))
            For i = 3 To .Rows - 1
                ' The sum range runs through lSumX itself, whose cell is still empty when read.
                .SetData(i, lSumX, .Aggregate(AggregateEnum.Sum, i, 1, i, lSumX))
            Next

        End With

        Me.Cursor = Cursors.Arrow
        mfrmView.ShowForm(msMailTo)
exitHandle:
        On Error Resume Next
        Me.Cursor = Cursors.Arrow
        sender.visible = True
        Exit Sub
errHandle:
        ErrorProc("cmdPrint_C_Click")
        GoTo exitHandle
        Resume Next
    End Sub
#End Region

    '各品項銷售日報表
#Region "function cmdPrint_1A_Click"
    ''' <summary>
    ''' Per-menu-item daily report over MenuItem rows with TypeNo below 1000, in type and
    ''' item-number order. Column 0 holds the type name, column 1 the item name, columns 2 and 3 the
    ''' range amount and quantity, and one day per column from k = 4. Rows come from the menu rather
    ''' than from sales, so every selected menu item gets a row whether or not it sold.
    ''' </summary>
    Private Sub cmdPrint_1A_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                              Handles cmdPrint_1A.Click
        Dim mdAmt As Decimal
        Dim pdQty As Decimal
        Dim mdDate As Date
        Dim mdvar As Decimal
        Dim mfrmView As frmView
        Dim i, k As Integer
        Dim rs As FitsRS
        Dim mS2, mS3 As String
        Dim sTmp As String
        Dim mTypeNo, vS3, mbTypeNo As String
        Dim vA, vX As String
        vA = ""
        vX = ""
        On Error GoTo errHandle
        If CheckQryDate(False) = False Then GoTo exitHandle
        Me.Cursor = Cursors.WaitCursor
        sender.visible = False
        DoEvents()
        mfrmView = New frmView
        k = 4
        vS3 = _T("類別#品名#銷售金額#數量#", "")
        mfrmView.lblTitle.Text = sender.Text
        With mfrmView.fgRpt
            .Cols = 100
            .AddItem(ControlChars.Tab & sender.Text)
            .AddItem(_T("店代號", "") & ControlChars.Tab & gStoreID)
            If optAmt.Checked = True Then
                ' Column 5 of the title row carries the measure label.
                .SetData(0, 5, _T("[統計金額]", ""))
            Else
                .SetData(0, 5, _T("[統計數量]", ""))
            End If
            .AddItem(vS3.Replace("#", ControlChars.Tab))
            mdDate = Me.mdDateB
            i = k
            Do While mdDate <= Me.mdDateE
                .SetData(2, i, _
                     FormatFS(mdDate, "MM-dd") & "(" & _
                     CWeekDay(mdDate) & ")")
                mdDate = DateAdd("D", 1, mdDate)
                i = i + 1
            Loop
            vSQL = "select Typeno , ItemName "
            vSQL = vSQL & " from MenuItem Where TypeNo < 1000 "
            ' Only the non-zero option adds a filter here, on the menu price Price1; otherwise
            ' every item below TypeNo 1000 qualifies.
            If chkNoCalcByZero.Checked = True Then
                vSQL = vSQL & " And Price1 <> 0 "
            End If
            vSQL = vSQL & "Order by TypeNo , ItemNo "
            rs = goFC.Execute(vSQL, 0)
            mbTypeNo = ""
            Do While Not rs.EOF
                mTypeNo = rs.GetData("TypeNo")
                mS2 = rs.GetData("ItemName")
                ' mbTypeNo holds the last type name written; a repeat is blanked so the type shows
                ' only on the first row of each run, e.g. types A, A, B print as A, blank, B.
                sTmp = getTypeName(mTypeNo)
                If sTmp = mbTypeNo Then
                    sTmp = ""
                Else
                    mbTypeNo = sTmp
                End If
                ' The range call passes the date text boxes; a False return means ErrorProc
                ' already ran, and the outputs are zeroed so figures from the previous item are
                ' not reused.
                If CalcItemSales(mS2, txtDateB.Text, txtDateE.Text, pdQty, mdAmt) = False Then
                    pdQty = 0
                    mdAmt = 0
                End If
                mS3 = sTmp & ControlChars.Tab & mS2
                .AddItem(mS3)
                .SetData(.Rows - 1, 2, RoundFS(mdAmt))
                .SetData(.Rows - 1, 3, RoundFS(pdQty))
                i = k
                mdDate = Me.mdDateB
                Do While mdDate <= Me.mdDateE
                    ' Passing mdDate for both ends gives a single-day range; the Date is converted
                    ' to text for the String parameters.
                    If CalcItemSales(mS2, mdDate, mdDate, pdQty, mdAmt) = False Then
                        pdQty = 0
                        mdAmt = 0
                    End If
                    If optAmt.Checked = True Then
                        mdvar = mdAmt
                    Else
                        mdvar = pdQty
                    End If
                    .SetData(.Rows - 1, i, RoundFS(mdvar))
                    mdDate = DateAdd("D", 1, mdDate)
                    i = i + 1
                Loop
                rs.MoveNext()
            Loop
            ' The leading tab puts the total label under the item-name column; this report builds
            ' no row-total column.
            .AddItem(vbTab & _T("合計", ""))
            .SetData(.Rows - 1, 2, .Aggregate(AggregateEnum.Sum, 3, 2, .Rows - 1, 2))
            .SetData(.Rows - 1, 3, .Aggregate(AggregateEnum.Sum, 3, 3, .Rows - 1, 3))
            mdDate = Me.mdDateB
            i = k
            Do While mdDate <= Me.mdDateE
                .SetData(.Rows - 1, i, .Aggregate(AggregateEnum.Sum, 3, i, .Rows - 1, i))
                mdDate = DateAdd("D", 1, mdDate)
                i = i + 1
            Loop

            ' Only the type and name columns are resized to their content.
            .AutoSize(0, 1)     '寬度自動調整
        End With
        Me.Cursor = Cursors.Arrow
        mfrmView.ShowForm(msMailTo)
exitHandle:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        sender.visible = True
        Exit Sub
errHandle:
        ErrorProc("cmdPrint_1A_Click")
        GoTo exitHandle
        Resume Next
    End Sub
#End Region

#Region "function CalcItemSales"
    ''' <summary>
    ''' Sums Qty and Amt from OrderI for one item name over an inclusive date range and returns them
    ''' through pdQty and pdAmt. Only lines with a non-empty RefCheckNo count, a filter the
    ''' cmdPrint_B_Click queries do not apply. On an error it calls ErrorProc and returns False.
    ''' </summary>
    Public Function CalcItemSales(ByVal psItemName As String, ByVal psDateB As String, ByVal psDateE As String, _
                                  ByRef pdQty As Decimal, ByRef pdAmt As Decimal) As Boolean
        Dim mdAmt, pdSaleQty As Decimal
        Dim rs As FitsRS
        Dim vSQL As String = ""


        On Error GoTo errHandle
        CalcItemSales = False

        vSQL = "SELECT Sum(Qty) as SumQty "
        vSQL = vSQL & " , Sum(Amt) as SumAmt "
        vSQL = vSQL & " From OrderI"
        vSQL = vSQL & " Where OrderDate >= " & goFC.QuotDate(psDateB)
        vSQL = vSQL & " And OrderDate <= " & goFC.QuotDate(psDateE)
        vSQL = vSQL & " AND ItemName = " & QuotStr(psItemName, False)
        vSQL = vSQL & " AND RefCheckNo <> '' "

        ' A Sum query without GROUP BY returns one row even when nothing matches, so the fields
        ' are read without an EOF check and converted by ValFS.
        rs = goFC.Execute(vSQL, 0)
        pdSaleQty = ValFS(rs.GetData("SumQty"))
        mdAmt = ValFS(rs.GetData("SumAmt"))

        ' Outputs are assigned only after both reads, so an error before this point leaves the
        ' caller's values untouched.
        pdQty = pdSaleQty
        pdAmt = mdAmt
        CalcItemSales = True
exitHandle:
        On Error Resume Next
        Exit Function
errHandle:
        Call ErrorProc("CalcItemSales")
        GoTo exitHandle
        Resume Next
    End Function
#End Region

#Region "function PrintItemTime"
    ''' <summary>
    ''' Single-item time-slot report for pSItemName, laid out like the time-slot report with one row
    ''' per day and one column per RPTTIMESET slot. Cells hold the item's amount or quantity from
    ''' CalcItemTimeSales, as optAmt selects. It neither hides a button nor sets the wait cursor,
    ''' and a failed date check returns at once.
    ''' </summary>
    Private Sub PrintItemTime(ByVal pSItemName As String)
        Dim mdQty As Decimal
        Dim mdAmt As Decimal
        Dim mdDate As Date
        Dim mdValue As Decimal
        Dim mfrmView As frmView
        Dim i As Integer
        Dim mIntX As Integer
        Dim mSetTime As String
        Dim rs As FitsRS
        Dim mS2, mS3, sTmp As String
        Dim lSumX As Integer
        Dim vA, vX As String
        vA = ""
        vX = ""
        On Error GoTo errHandle
        If CheckQryDate(False) = False Then Exit Sub
        mfrmView = New frmView
        mIntX = 1
        sTmp = _T("時段", "")
        mfrmView.lblTitle.Text = pSItemName

        With mfrmView.fgRpt
            ' Fifty columns hold the slot columns from 1 plus one row-total column.
            .Cols = 50
            ' The title row holds the label and the item name in columns 1 and 2; column 7 of it
            ' gets the measure label below.
            .AddItem(ControlChars.Tab & _T("統計單品:", "") & ControlChars.Tab & pSItemName)
            .AddItem(_T("店代號", "") & ControlChars.Tab & gStoreID)
            If optAmt.Checked = True Then
                .SetData(0, 7, _T("[統計金額]", ""))
            Else
                .SetData(0, 7, _T("[統計客數]", ""))
            End If
            .AddItem(sTmp)
            mSetTime = "Select * from RPTTIMESET order By ListNo"
            rs = goFC.Execute(mSetTime, 0)
            Do While Not rs.EOF
                sTmp = rs.GetData("RptTimeName") & "(" & rs.GetData("TimeB") & "-" & rs.GetData("TimeE") & ")"
                ' i starts at its default zero, so with mIntX = 1 the first slot header goes to
                ' column 1.
                .SetData(.Rows - 1, mIntX + i, sTmp)
                i = i + 1
                rs.MoveNext()
            Loop
            mdDate = Me.mdDateB
            Do While mdDate <= Me.mdDateE
                .AddItem(Format(mdDate, gCalendar) & "(" & CWeekDay(mdDate) & ")")
                ' Reusing rs for the per-day slot query replaces the header recordset, which has
                ' already been read to its end.
                rs = goFC.Execute(mSetTime, 0)
                i = 0
                Do While Not rs.EOF
                    mS2 = rs.GetData("TimeB")
                    mS3 = rs.GetData("TimeE")
                    ' A False return means ErrorProc already ran; the cell then shows zero.
                    If CalcItemTimeSales(pSItemName, mdDate, mS2, mS3, mdQty, mdAmt) = False Then
                        mdAmt = 0
                        mdQty = 0
                    End If
                    If optAmt.Checked = True Then
                        mdValue = mdAmt
                    Else
                        mdValue = mdQty
                    End If
                    .SetData(.Rows - 1, mIntX + i, RoundFS(mdValue))
                    i = i + 1
                    rs.MoveNext()
                Loop
                mdDate = DateAdd("D", 1, mdDate)
            Loop

            ' Total row: each slot column, counted from 1, is summed from row 3 down to this row.
            .AddItem(_T("合計", ""))
            mSetTime = "Select * from RPTTIMESET order By ListNo"
            rs = goFC.Execute(mSetTime, 0)
            i = 1
            Do While Not rs.EOF
                .SetData(.Rows - 1, i, .Aggregate(AggregateEnum.Sum, 3, i, (.Rows - 1), (i)))
                i = i + 1
                rs.MoveNext()
            Loop
            '小計
            lSumX = i
            ' i ends one past the last slot column, giving the row-total column, and the loop also
            ' fills the grand total on the total row.
            .SetData(2, lSumX, _T("合計", ""))
            For i = 3 To .Rows - 1
                .SetData(i, lSumX, .Aggregate(AggregateEnum.Sum, i, 1, i, lSumX))
            Next

        End With

        Me.Cursor = Cursors.Arrow
        mfrmView.ShowForm(msMailTo)
exitHandle:
        On Error Resume Next
        Exit Sub
errHandle:
        ErrorProc("PrintItemTime")
        GoTo exitHandle
        Resume Next
    End Sub
#End Region

#Region "function cmdPrint_1B_Click"
    ''' <summary>
    ''' Lets the user pick a menu item through fmMenuItem.ShowSelect and reports it by name; a False
    ''' return ends the handler without a report. sNo is not passed on, since the sales queries
    ''' match on ItemName.
    ''' </summary>
    Private Sub cmdPrint_1B_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles cmdPrint_1B.Click

        Dim sNo, sName As String
        sNo = ""
        sName = ""
        On Error GoTo errHandle
        If fmMenuItem.ShowSelect(sNo, sName) = False Then Exit Sub
        PrintItemTime(sName)
exitHandle:
        On Error Resume Next
        Exit Sub
errHandle:
        ErrorProc("cmdPrint_1B_Click")
        GoTo exitHandle
        Resume Next
    End Sub
#End Region

#Region "function CalcItemTimeSales"
    ''' <summary>
    ''' Sums Qty and Amt for one item on one OrderDate within a time slot, with the same RefCheckNo
    ''' filter and False-on-error contract as CalcItemSales. Slot times are used as HH:mm text:
    ''' seconds are appended so the slot starts at :00 of its begin minute and runs through :59 of
    ''' its end minute.
    ''' </summary>
    Public Function CalcItemTimeSales(ByVal psItemName As String, ByVal psOPDate As String, ByVal psTimeB As String, ByVal psTimeE As String, _
                                  ByRef pdQty As Decimal, ByRef pdAmt As Decimal) As Boolean
        Dim mdAmt As Decimal
        Dim pdSaleQty As Decimal
        Dim rs As FitsRS
        Dim vSQL As String = ""

        On Error GoTo errHandle
        CalcItemTimeSales = False

        vSQL = "SELECT Sum(Qty) as SumQty "
        vSQL = vSQL & " , Sum(Amt) as SumAmt "
        vSQL = vSQL & " From OrderI"
        vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(psOPDate)
        vSQL = vSQL & "   And ItemName = " & QuotStr(psItemName, False)
        vSQL = vSQL & "   And RefCheckNo <> '' "
        ' A begin later than the end, compared as text, marks a slot crossing midnight:
        ' 22:00-02:00 becomes OrderTime >= '22:00:00' OR OrderTime <= '02:00:59'. Both halves
        ' still match the single OrderDate, and the text comparison needs zero-padded times.
        If psTimeB > psTimeE Then
            vSQL = vSQL & " AND ( OrderTime >= " & QuotStr(psTimeB & ":00", False)
            vSQL = vSQL & "  OR OrderTime <= " & QuotStr(psTimeE & ":59", False) & ")"
        Else
            vSQL = vSQL & "   AND OrderTime >= " & QuotStr(psTimeB & ":00", False)
            vSQL = vSQL & "   AND OrderTime <= " & QuotStr(psTimeE & ":59", False)
        End If

        rs = goFC.Execute(vSQL, 0)
        pdSaleQty = ValFS(rs.GetData("SumQty"))
        mdAmt = ValFS(rs.GetData("SumAmt"))

        ' As in CalcItemSales, outputs change only once both sums have been read.
        pdQty = pdSaleQty
        pdAmt = mdAmt
        CalcItemTimeSales = True
exitHandle:
        On Error Resume Next
        Exit Function
errHandle:
        Call ErrorProc("CalcItemTimeSales")
        GoTo exitHandle
        Resume Next
    End Function
#End Region

End Class

' Builds three sales reports in a new frmView grid and shows it. The first lists per item, with
' one column per day, for the selected categories. The second does the same for the selected
' departments. The third lists per item, with one column per month. Each handler validates the
' query dates through CheckQryDate, hides its button, shows a wait cursor, and writes a title row,
' a store row and a header row (rows 0 to 2), so data starts at row 3. The day reports take range
' totals and daily figures from CalcItemSales, while the month report queries ORDERI directly.
' optAmt decides whether the period columns hold amounts or quantities, and totals are filled last
' with the grid's Aggregate sums.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Category report: lists each menu item of every category selected in fgType, with its range
    ''' amount and quantity and one value per day, then adds a subtotal per category and a grand
    ''' total.
    ''' </summary>
    Private Sub cmdPrint_2A_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrint_2A.Click
        On Error GoTo Err_Handler
        Dim lsMsg As String = ""
        Dim cPrd As String = ""
        Dim iCnt As Integer

        ' On a failed date check control jumps to Exit_Sub, which restores the cursor and shows
        ' the button again even though nothing was hidden yet.
        If CheckQryDate(False) = False Then GoTo Exit_Sub

        iCnt = 0
        ' Counting starts at row 1, so row 0 is never treated as a category.
        For i = 1 To fgType.Rows - 1
            If fgType.IsSelected(i) Then iCnt = iCnt + 1
        Next

        If iCnt < 1 Then
            lsMsg = _T("請先選擇要分析的類別", "")
            frmMsg.ShowMsg(lsMsg, "", False)
            GoTo Exit_Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Hiding the button keeps it from being clicked again while the report is built, and
        ' DoEvents lets the hidden button and the wait cursor repaint before the long loops run.
        sender.visible = False
        DoEvents()

        Dim frm As New frmView
        Dim st As String
        Dim k As Integer
        Dim TitleStr1 As String
        Dim sItemName As String
        Dim ds As Date
        Dim dQty As Decimal
        Dim dAmt As Decimal
        Dim ii As Integer
        Dim cTNo As String
        Dim cTNoName As String
        Dim SavTName As String

        ' k is the first day column: columns 0 to 3 hold the category, the item name, the range
        ' amount and the range quantity, and day n of the range (counting from 0) lands in column
        ' 4 + n, so a three-day range fills columns 4, 5 and 6.
        k = 4
        TitleStr1 = _T("類別#品名#銷售金額#數量#", "")

        frm.lblTitle.Text = sender.Text
        With frm.fgRpt
            .Cols = 100
            ' Row 0 carries the button caption in column 1 and the measure label in column 5, and
            ' row 1 carries the store ID.
            .AddItem("" & vbTab & sender.Text)
            .AddItem(_T("店代號", "") & vbTab & gStoreID)

            If optAmt.Checked Then
                .Item(0, 5) = _T("[統計金額]", "")
            Else
                .Item(0, 5) = _T("[統計數量]", "")
            End If

            ' The header becomes row 2, so item rows start at row 3, which every Aggregate call
            ' below takes as its first row.
            .AddItem(TitleStr1.Replace("#", vbTab))

            For j = 1 To fgType.Rows - 1
                If fgType.IsSelected(j) Then
                    cTNo = fgType.Item(j, 1)
                    ds = mdDateB
                    ii = k
                    ' The date headers in row 2 are rewritten for each selected category; each
                    ' pass writes the same labels from mdDateB to mdDateE inclusive.
                    Do While DateTime.Compare(ds, mdDateE) <= 0
                        .Item(2, ii) = FormatFS(ds, "MM-dd") & "(" & CWeekDay(ds) & ")"
                        ds = ds.AddDays(1)
                        ii = ii + 1
                    Loop

                    ' Items come in TypeNo, ItemNo order; with chkNoCalcByZero checked, items
                    ' whose Price1 is 0 are left out.
                    vSQL = "select Typeno , ItemName "
                    vSQL = vSQL & " from MenuItem Where TypeNo = " & cTNo
                    If chkNoCalcByZero.Checked Then
                        vSQL = vSQL & " And Price1 <> 0 "
                    End If
                    vSQL = vSQL & " Order by TypeNo , ItemNo "
                    Dim rs_1 As FitsRS = goFC.Execute(vSQL, 0)

                    ' SavTName is reset per category, so the first item row of a category carries
                    ' its name (unless that name is empty) and later rows get a blank column 0,
                    ' which the subtotal pass uses to find where each block starts.
                    SavTName = ""
                    Do While rs_1.EOF = False
                        cTNo = rs_1!TypeNo
                        sItemName = rs_1!ItemName
                        cTNoName = getTypeName(cTNo)
                        If cTNoName = SavTName Then
                            cTNoName = ""
                        Else
                            SavTName = cTNoName
                        End If
                        ' The range totals are asked for with the text of txtDateB and txtDateE,
                        ' while the daily loop passes Date values; a False return from
                        ' CalcItemSales is treated as no sales.
                        If CalcItemSales(sItemName, txtDateB.Text, txtDateE.Text, dQty, dAmt) = False Then
                            dQty = 0 : dAmt = 0
                        End If
                        st = cTNoName & vbTab & sItemName
                        .AddItem(st)
                        ' The day columns show only the measure chosen by optAmt.
                        .Item(.Rows - 1, 2) = RoundFS(dAmt)
                        .Item(.Rows - 1, 3) = RoundFS(dQty)
                        ii = k
                        ds = mdDateB
                        Dim dTmp As Decimal
                        ' Each day calls CalcItemSales with the same date as start and end, so a
                        ' 30-day range costs 30 calls per item on top of the range call.
                        Do While DateTime.Compare(ds, mdDateE) <= 0
                            If CalcItemSales(sItemName, ds, ds, dQty, dAmt) = False Then
                                dQty = 0 : dAmt = 0
                            End If
                            If optAmt.Checked Then
                                dTmp = dAmt
                            Else
                                dTmp = dQty
                            End If
                            .Item(.Rows - 1, ii) = RoundFS(dTmp)
                            ds = ds.AddDays(1)
                            ii = ii + 1
                        Loop
                        rs_1.MoveNext()
                    Loop
                    ' The subtotal row is added empty here and is filled by the pass after the
                    ' grand total.
                    .AddItem(vbTab & _T("類別合計", ""))
                End If
            Next
            .AddItem(vbTab & _T("合計", ""))
            ' The grand total sums from row 3 down to itself while the subtotal rows are still
            ' empty, so only item rows count; writing the subtotals first would double the total.
            .Item(.Rows - 1, 2) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 3, 2, .Rows - 1, 2)
            .Item(.Rows - 1, 3) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 3, 3, .Rows - 1, 3)
            ds = mdDateB
            ii = k
            Do While DateTime.Compare(ds, mdDateE) <= 0
                .Item(.Rows - 1, ii) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 3, ii, .Rows - 1, ii)
                ds = ds.AddDays(1)
                ii = ii + 1
            Loop
            '--類別合計
            Dim i1 As Integer
            Dim i2 As Integer
            i1 = 0
            i2 = 0
            ' Each category block starts at the row whose column 0 is not blank, because repeated
            ' category names were cleared, or else just after the previous subtotal row. The block
            ' ends at its subtotal row, still empty when summed, so a category without items sums
            ' to 0. The loop stops at .Rows - 2 so the grand total row is skipped.
            For i = 3 To .Rows - 2
                If .Item(i, 0) <> "" Then
                    i1 = i
                End If
                If .Item(i, 1) = _T("類別合計", "") Then
                    i2 = i
                    ' For items on rows 3 to 5 with their subtotal on row 6, i1 is 3 and i2 is 6,
                    ' so rows 3 to 6 are summed and the empty row 6 adds nothing.
                    .Item(i, 2) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, i1, 2, i2, 2)
                    .Item(i, 3) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, i1, 3, i2, 3)
                    ds = mdDateB
                    ii = k
                    Do While DateTime.Compare(ds, mdDateE) <= 0
                        .Item(i, ii) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, i1, ii, i2, ii)
                        ds = ds.AddDays(1)
                        ii = ii + 1
                    Loop
                    ' Starting the next block after this subtotal row keeps it from reaching back
                    ' into this one when its first row has a blank column 0.
                    i1 = i + 1
                End If
            Next
            .AutoSize(0, 1)
        End With
        Me.Cursor = System.Windows.Forms.Cursors.Arrow

        frm.ShowForm(msMailTo)

Exit_Sub:
        ' Errors during cleanup are ignored, so the cursor and the button are restored even when
        ' the handler failed partway.
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        sender.visible = True
        Exit Sub
Err_Handler:
        ' After ErrorProc reports the failure under the handler's name, control goes back through
        ' Exit_Sub for cleanup.
        ErrorProc("cmdPrint_2A_Click")
        GoTo Exit_Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Department report: the same layout, day columns and subtotal pass as the category report,
    ''' with rows taken from the departments selected in fgKPType, each identified by the code in
    ''' its column 0.
    ''' </summary>
    Private Sub cmdPrint_3A_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrint_3A.Click
        On Error GoTo Err_Handler
        Dim lsMsg As String = ""
        Dim cPrd As String = ""
        Dim iCnt As Integer

        If CheckQryDate(False) = False Then GoTo Exit_Sub

        iCnt = 0
        For i = 1 To fgKPType.Rows - 1
            If fgKPType.IsSelected(i) Then iCnt = iCnt + 1
        Next
        If iCnt < 1 Then
            lsMsg = _T("請先選擇要分析的部門", "")
            frmMsg.ShowMsg(lsMsg, "", False)
            GoTo Exit_Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        sender.visible = False
        DoEvents()

        Dim frm As New frmView
        Dim st As String
        Dim k As Integer
        Dim TitleStr1 As String
        Dim sItemName As String
        Dim KP As String
        Dim ds As Date
        Dim dQty As Decimal
        Dim dAmt As Decimal
        Dim ii As Integer
        Dim cTNoName As String
        Dim SavTName As String

        k = 4
        TitleStr1 = _T("類別#品名#銷售金額#數量#", "")

        frm.lblTitle.Text = sender.Text
        With frm.fgRpt
            .Cols = 100
            .AddItem("" & vbTab & sender.Text)
            .AddItem(_T("店代號", "") & vbTab & gStoreID)

            If optAmt.Checked Then
                .Item(0, 5) = _T("[統計金額]", "")
            Else
                .Item(0, 5) = _T("[統計數量]", "")
            End If

            .AddItem(TitleStr1.Replace("#", vbTab))

            For j = 1 To fgKPType.Rows - 1
                If fgKPType.IsSelected(j) Then
                    KP = fgKPType.Item(j, 0)
                    ds = mdDateB
                    ii = k
                    Do While DateTime.Compare(ds, mdDateE) <= 0
                        .Item(2, ii) = FormatFS(ds, "MM-dd") & "(" & CWeekDay(ds) & ")"
                        ds = ds.AddDays(1)
                        ii = ii + 1
                    Loop

                    ' Distinct gives each item name once per department, in name order, and
                    ' CalcItemSales is then called with that name alone.
                    vSQL = "select Distinct ItemName "
                    vSQL = vSQL & " from MenuItem Where KPType = " & QuotStr(KP, False)
                    If chkNoCalcByZero.Checked Then
                        vSQL = vSQL & " And Price1 <> 0 "
                    End If
                    vSQL = vSQL & " Order by ItemName "
                    Dim rs_1 As FitsRS = goFC.Execute(vSQL, 0)

                    cTNoName = "" : SavTName = ""
                    Do While rs_1.EOF = False
                        sItemName = rs_1!ItemName
                        ' The department label comes from the KPType code lookup, or is the code
                        ' itself when the lookup fails; it is fetched for every item, but only the
                        ' department's first row keeps it, since later rows match SavTName.
                        If goFC.GetCodeDscp("KPType", KP, cTNoName) = False Then cTNoName = KP
                        If cTNoName = SavTName Then
                            cTNoName = ""
                        Else
                            SavTName = cTNoName
                        End If
                        If CalcItemSales(sItemName, txtDateB.Text, txtDateE.Text, dQty, dAmt) = False Then
                            dQty = 0 : dAmt = 0
                        End If
                        st = cTNoName & vbTab & sItemName
                        .AddItem(st)
                        .Item(.Rows - 1, 2) = RoundFS(dAmt)
                        .Item(.Rows - 1, 3) = RoundFS(dQty)
                        ii = k
                        ds = mdDateB
                        Dim dTmp As Decimal
                        Do While DateTime.Compare(ds, mdDateE) <= 0
                            If CalcItemSales(sItemName, ds, ds, dQty, dAmt) = False Then
                                dQty = 0 : dAmt = 0
                            End If
                            If optAmt.Checked Then
                                dTmp = dAmt
                            Else
                                dTmp = dQty
                            End If
                            .Item(.Rows - 1, ii) = RoundFS(dTmp)
                            ds = ds.AddDays(1)
                            ii = ii + 1
                        Loop
                        rs_1.MoveNext()
                    Loop
                    .AddItem(vbTab & _T("部門合計", ""))
                End If
            Next
            .AddItem(vbTab & _T("合計", ""))
            ' As in the category report, the grand total is taken before the department subtotals
            ' are written, so it counts item rows only.
            .Item(.Rows - 1, 2) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 3, 2, .Rows - 1, 2)
            .Item(.Rows - 1, 3) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 3, 3, .Rows - 1, 3)
            ds = mdDateB
            ii = k
            Do While DateTime.Compare(ds, mdDateE) <= 0
                .Item(.Rows - 1, ii) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 3, ii, .Rows - 1, ii)
                ds = ds.AddDays(1)
                ii = ii + 1
            Loop
            '--部門合計
            Dim i1 As Integer
            Dim i2 As Integer
            i1 = 0
            i2 = 0
            ' Each department block runs from its non-blank name row, or else from just after the
            ' previous subtotal row, down to its own still-empty subtotal row. The grand total row
            ' is excluded.
            For i = 3 To .Rows - 2
                If .Item(i, 0) <> "" Then
                    i1 = i
                End If
                If .Item(i, 1) = _T("部門合計", "") Then
                    i2 = i
                    .Item(i, 2) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, i1, 2, i2, 2)
                    .Item(i, 3) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, i1, 3, i2, 3)
                    ds = mdDateB
                    ii = k
                    Do While DateTime.Compare(ds, mdDateE) <= 0
                        .Item(i, ii) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, i1, ii, i2, ii)
                        ds = ds.AddDays(1)
                        ii = ii + 1
                    Loop
                    i1 = i + 1
                End If
            Next
            .AutoSize(0, 1)
        End With
        Me.Cursor = System.Windows.Forms.Cursors.Arrow

        frm.ShowForm(msMailTo)

Exit_Sub:
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        sender.visible = True
        Exit Sub
Err_Handler:
        ErrorProc("cmdPrint_3A_Click")
        GoTo Exit_Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Month report: one row per item sold in the range, with range totals and one column per
    ''' calendar month, read from ORDERI; it needs no category or department selection.
    ''' </summary>
    Private Sub cmdPrint_D_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrint_D.Click
        On Error GoTo Err_Handler
        Dim lsMsg As String = ""
        Dim cPrd As String = ""

        If CheckQryDate(False) = False Then GoTo Exit_Sub


        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        sender.Visible = False
        DoEvents()

        Dim frm As New frmView
        Dim i As Integer
        Dim ds As Date
        Dim dValue As Decimal
        Dim ii As Integer
        Dim sItemName As String

        Dim d1 As Date
        Dim d2 As Date
        Dim TitleStr1 As String
        Dim ColTotal As Integer

        ' Both ends move to the 1st of their month so whole months are covered: a range from the
        ' 15th of one month to the 2nd of the month two later gives three month columns and a
        ' query that ends on the last day of the end month.
        d1 = New Date(mdDateB.Year, mdDateB.Month, 1)
        d2 = New Date(mdDateE.Year, mdDateE.Month, 1)

        ' There is no category column here: column 0 is the name, 1 the amount, 2 the quantity,
        ' and months start at column 3; the measure label goes to row 0, column 10.
        TitleStr1 = _T("品名#銷售金額#數量#", "")

        ' 設定 Title
        frm.lblTitle.Text = sender.Text
        With frm.fgRpt
            .Cols = 100
            .AddItem("" & vbTab & sender.Text)
            .AddItem(_T("店代號", "") & vbTab & gStoreID)

            If optAmt.Checked Then
                .Item(0, 10) = _T("[統計金額]", "")
            Else
                .Item(0, 10) = _T("[統計數量]", "")
            End If

            .AddItem(TitleStr1.Replace("#", vbTab))

            ' AddMonths keeps the day at 1, so the loop steps one month per column and stops after
            ' d2's month.
            ds = d1
            ii = 3
            Do While DateTime.Compare(ds, d2) <= 0
                .Item(2, ii) = FormatFS(ds, "MM月")
                ds = ds.AddMonths(1)
                ii = ii + 1
            Loop

            vSQL = "select ItemName, "
            vSQL = vSQL & " Sum(Qty) AS SumQty, Sum(Amt) AS SumAmt "
            vSQL = vSQL & " from ORDERI  "
            vSQL = vSQL & " Where OrderDate >= " & goFC.QuotDate(d1)
            ' d2.AddMonths(1).AddDays(-1) is the last day of d2's month.
            vSQL = vSQL & " And OrderDate <= " & goFC.QuotDate(d2.AddMonths(1).AddDays(-1))
            ' Negative prices are excluded in both cases; zero prices are included only when
            ' chkNoCalcByZero is unchecked.
            If chkNoCalcByZero.Checked Then
                vSQL = vSQL & " And Price > 0 "
            Else
                vSQL = vSQL & " And Price >= 0 "
            End If
            vSQL = vSQL & " GROUP BY ItemName "
            ' Rows are ranked by the measure the month columns show, largest first.
            If optAmt.Checked Then
                vSQL = vSQL & " Order By SumAmt Desc "
            Else
                vSQL = vSQL & " Order By SumQty Desc "
            End If
            Dim rs_1 As FitsRS = goFC.Execute(vSQL, 0)

            Do While rs_1.EOF = False
                sItemName = rs_1!ItemName
                .AddItem(sItemName)
                ' Columns 1 and 2 get both range totals whatever optAmt says.
                .Item(.Rows - 1, 1) = RoundFS(rs_1!SumAmt)
                .Item(.Rows - 1, 2) = RoundFS(rs_1!SumQty)
                ii = 3
                ds = d1
                Do While DateTime.Compare(ds, d2) <= 0
                    ' One query per item and month sums that month's rows for the item name with
                    ' the same price filter as the main query; an empty result counts as 0.
                    vSQL = "Select "
                    vSQL = vSQL & " Sum(Qty) AS SumQty, Sum(Amt) AS SumAmt "
                    vSQL = vSQL & " from ORDERI  "
                    vSQL = vSQL & " Where OrderDate >= " & goFC.QuotDate(ds)
                    vSQL = vSQL & "   And OrderDate <= " & goFC.QuotDate(ds.AddMonths(1).AddDays(-1))
                    vSQL = vSQL & If(chkNoCalcByZero.Checked, " And Price > 0 ", " And Price >= 0 ")
                    vSQL = vSQL & " And ItemName = " & QuotStr(sItemName, False)

                    Dim rs_2 As FitsRS = goFC.Execute(vSQL, 0)
                    If rs_2.EOF Then
                        dValue = 0
                    Else
                        If optAmt.Checked Then
                            dValue = rs_2!SumAmt
                        Else
                            dValue = rs_2!SumQty
                        End If
                    End If
                    .Item(.Rows - 1, ii) = RoundFS(dValue)
                    ds = ds.AddMonths(1)
                    ii = ii + 1
                Loop
                rs_1.MoveNext()
            Loop
            .AddItem(_T("合計", ""))
            ' The grand total sums each column from row 3 down to itself, which is still empty at
            ' this point.
            .Item(.Rows - 1, 1) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 3, 1, .Rows - 1, 1)
            .Item(.Rows - 1, 2) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 3, 2, .Rows - 1, 2)
            ds = d1
            ii = 3
            Do While DateTime.Compare(ds, d2) <= 0
                .Item(.Rows - 1, ii) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 3, ii, .Rows - 1, ii)
                ds = ds.AddMonths(1)
                ii = ii + 1
            Loop
            ' ii ended one past the last month column, so that column becomes the row total, with
            ' its header in row 2.
            ColTotal = ii
            .Item(2, ColTotal) = _T("合計", "")
            ' Each row from 3 through the grand total row gets the sum of its month columns, so
            ' the grand total row's value is the sum of the monthly totals.
            For i = 3 To .Rows - 1
                .Item(i, ColTotal) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, i, 3, i, ColTotal - 1)
            Next
        End With
        Me.Cursor = System.Windows.Forms.Cursors.Arrow

        frm.ShowForm(msMailTo)

Exit_Sub:
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        sender.visible = True
        Exit Sub
Err_Handler:
        ErrorProc("cmdPrint_D_Click")
        GoTo Exit_Sub
        Resume Next
    End Sub

End Class

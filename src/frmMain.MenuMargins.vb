' Builds a menu margin report for the dates in txtDateB and txtDateE and shows it in a new frmView
' grid. Check, customer and table totals are read from ocheck first. Menu types and their priced
' items are then walked, adding one row per item with a nonzero sold quantity and a yellow
' subtotal row after each type that had any. Later passes over the same grid fill subtotals, a
' grand total, percentage and per-thousand columns, then append a per-type summary block and
' format the number columns. RowData tells row kinds apart: "0" marks an item row and "T" a
' subtotal row.
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Detail row columns are: 0 type name, 1 item number, 2 item name, 3 price, 4 cost, 5 unit
    ''' margin, 6 quantity, 7 margin amount, 8 margin share, 9 margin rate, 10 revenue, 11 revenue
    ''' share, 12 to 14 sales per thousand tables, checks and customers, 15 share within type, 16
    ''' average daily quantity.
    ''' </summary>
    Private Sub cmdPrint1_C_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint1_C.Click
        On Error GoTo cmdPrint1_C_Click_Err
        ' A failed date check jumps to the exit label, which still restores the cursor and the
        ' button.
        If Not (CheckQryDate(False)) Then GoTo cmdPrint1_C_Click_Exit
        Dim nCostR As Integer

        ' The CostRate setting is read once and passed to CalcItemCost for every item.
        nCostR = CInt(ValFS(getIni("CostRate")))

        Dim mo As frmView
        Dim sTitle, sT, sC As String
        Dim rs1 As FitsRS
        Dim nT, nR As Integer
        Dim nCheckCount As Integer, nCustT As Integer
        Dim nCustQty As Integer, nTableQty As Integer
        Dim n As Integer, i As Integer, ii As Integer
        Dim cost As Decimal, unitMargin As Decimal, marginAmt As Decimal, revenue As Decimal
        Dim nT1 As Integer, q As Integer, r As Integer
        Dim rs2 As FitsRS
        Dim sTN As String, sTP As String
        Dim nTableCount As Integer, sC1 As String
        Dim item As String, itemno As String, qty As Decimal
        Dim nQty As Decimal, nPrice As Integer
        Dim sumQty As Decimal, sumMarginAmt As Decimal, sumRevenue As Decimal

        Dim nrow1 As Integer, nrow2 As Integer
        Dim rowRevenue As Decimal
        Dim cell1 As String
        Dim t1, te1, rowQty, um1 As Decimal, t2, tm1, tm2 As Decimal
        Dim ysum As Integer, io As Integer
        Dim itemRevenue, tm11 As Decimal, tm2nne1 As Decimal

        Dim totalDay As Integer

        Cursor = Cursors.WaitCursor
        ' The clicked button is hidden while the report is built and shown again at the exit
        ' label, which runs on success, early exit and error alike.
        sender.visible = False
        DoEvents()
        mo = New frmView

        sTitle = _T("類別", "") + "##" + _T("菜品名稱", "") + "#" + _T("單價", "") + "#" + _T("成本", "") + "#" + _T("毛利", "") + "#" + _T("數量", "") +
                "#" + _T("毛利額", "") + "#" + _T("毛利額占比", "") + "#" + _T("毛利率", "") + "#" + _T("營業額", "") + "#" + _T("營業額占比", "") +
                "#" + _T("千次交易率(桌數)", "") + "#" + _T("千次交易率(交易筆)", "") + "#" + _T("千次交易率(客數)", "") + "#" + _T("類別占比", "") + "#" + _T("日銷售量", "")

        mo.lblTitle.Text = sender.Text
        With mo.fgRpt
            .Cols = 100
            .ColAlignment(0) = AlignmentSettings.flexAlignLeftCenter
            .ColAlignment(1) = AlignmentSettings.flexAlignRightCenter
            .ColAlignment(2) = AlignmentSettings.flexAlignLeftCenter
            For q = 3 To 20
                .ColAlignment(q) = AlignmentSettings.flexAlignRightCenter
            Next
            .AddItem(vbTab & sender.Text)
            .AddItem(_T("店代號", "") + vbTab + vbTab + gStoreID)
            nTableCount = 0
            nCheckCount = 0 : nCustT = 0
            ' 客數及桌次數
            goFC.SQL = "Select sum(custTotal) as sumCust , count(*) as sumCheck from ocheck  where opdate >= " + goFC.QuotDate(txtDateB.Text) +
                      "   and opdate <= " + goFC.QuotDate(txtDateE.Text) +
                "   and delmark <> 'X' "

            ' One aggregate row comes back: the number of checks not marked 'X' and the sum of
            ' their custTotal.
            rs1 = goFC.Execute
            If rs1.EOF Then
                nCheckCount = 0 : nCustT = 0
            Else
                nCheckCount = CInt(ValFS(rs1("sumCheck") & ""))
                nCustT = CInt(ValFS(rs1("sumCust") & ""))
            End If

            ' Counts ocheck rows in the range whose checkno is also held by at least one row in
            ' the range not marked 'X'. The outer query does not filter delmark itself.
            goFC.SQL = "Select count(*) as sumTable from ocheck  where opdate >= " + goFC.QuotDate(txtDateB.Text) +
                        "   and opdate <= " + goFC.QuotDate(txtDateE.Text) +
                        "   and checkno in (" +
                        "       select distinct checkno from ocheck where delmark <> 'X'" +
                        "       and opdate >= " + goFC.QuotDate(txtDateB.Text) +
                        "      and opdate <= " + goFC.QuotDate(txtDateE.Text) + ")"


            rs1 = goFC.Execute
            If rs1.EOF Then
                nTableCount = 0
            Else
                nTableCount = CInt(ValFS(rs1("sumTable") & ""))
            End If

            .AddItem(_T("總桌數", "") + vbTab + vbTab + CStr(nTableCount))
            .AddItem(_T("總帳單數", "") + vbTab + vbTab + CStr(nCheckCount))
            .AddItem(_T("總來客數'", "") + vbTab + vbTab + CStr(nCustT))

            .AddItem(sTitle.Replace("#", vbTab))
            ' n is the first data row. Every later pass starts here, so the header rows above are
            ' never summed.
            n = .Rows

            ' 有銷售的菜單
            goFC.SQL = "Select typeno , typename  from menutype where typeno < 900 " +
                        " order by typeno "

            rs1 = goFC.Execute
            While Not rs1.EOF
                sC = rs1("TypeNo") & ""
                sT = rs1("TypeName") & ""
                goFC.SQL = " select itemName , itemno , price1 from menuitem where typeno = " + sC +
                                " and itemno < 900 and price1 > 0 " +
                                " order by itemno "
                rs2 = goFC.Execute
                If rs2.EOF Then
                    ' MoveNext must come before Continue While, or the same type would be read
                    ' again forever.
                    rs1.MoveNext()
                    Continue While
                End If

                r = 0
                Do Until rs2.EOF
                    item = rs2("ItemName") & ""
                    nPrice = CInt(ValFS(rs2("Price1") & ""))
                    ' Cost depends on name, price and the cost rate. Quantity is looked up by item
                    ' name, not item number.
                    cost = CalcItemCost(item, nPrice, nCostR)
                    unitMargin = nPrice - cost
                    itemno = rs2("ItemNo") & ""
                    qty = CalcItemQty(item)
                    marginAmt = qty * unitMargin
                    revenue = nPrice * qty
                    ' Unsold items add no row, so r counts only the rows added for this type.
                    If qty <> 0 Then
                        r = r + 1
                        .AddItem(sT & vbTab & itemno & vbTab & item & vbTab & nPrice)
                        ' The later passes use this marker to tell item rows from subtotal rows.
                        .RowData(.Rows - 1) = "0"
                        .Item(.Rows - 1, 4) = cost  ' 成本
                        .Item(.Rows - 1, 5) = unitMargin  ' 毛利
                        .Item(.Rows - 1, 6) = qty
                        .Item(.Rows - 1, 7) = marginAmt
                        .Item(.Rows - 1, 10) = revenue
                    End If
                    rs2.MoveNext()
                Loop

                ' A type whose items all sold zero gets no subtotal row, so it appears nowhere in
                ' the report.
                If r <> 0 Then
                    .AddItem(vbTab + _T("小計", ""))
                    .RowData(.Rows - 1) = "T"
                    .Cell(CellPropertySettings.flexcpBackColor, .Rows - 1, 0, .Rows - 1, .Cols - 1) = Color.Yellow
                End If

                rs1.MoveNext()

            End While

            ' First pass: item rows are summed until a "T" row, which receives its type's sums. i
            ' marks the first item row of the current type, so those rows can get their share of
            ' the type's revenue.
            sumQty = 0 : sumMarginAmt = 0 : sumRevenue = 0
            i = n
            For ii = n To .Rows - 1
                cell1 = CStr(.RowData(ii))
                If cell1 <> "T" Then
                    sumQty = sumQty + ValFS(.Item(ii, 6))
                    sumMarginAmt = sumMarginAmt + ValFS(.Item(ii, 7))
                    sumRevenue = sumRevenue + ValFS(.Item(ii, 10))

                Else
                    .Item(ii, 6) = sumQty
                    .Item(ii, 7) = sumMarginAmt
                    .Item(ii, 10) = sumRevenue

                    .Item(ii, 15) = "100%"

                    For nrow1 = i To ii - 1
                        itemRevenue = ValFS(.Item(nrow1, 10))
                        If sumRevenue = 0 Then
                            .Item(nrow1, 15) = "0%"
                        Else
                            ' The share is rounded to 0.01 percent. Revenue 250 of 800 gives 3125
                            ' + 0.5, truncated to 3125, then 31.25%.
                            um1 = Int(CDbl(itemRevenue * 10000 / sumRevenue) + 0.5) / 100
                            .Item(nrow1, 15) = CStr(um1) + "%"
                        End If
                    Next
                    i = ii + 1

                    ' Sums restart after each subtotal, so each type is totalled on its own.
                    sumQty = 0 : sumMarginAmt = 0 : sumRevenue = 0
                End If
            Next
            ' Second pass: grand totals come from item rows only, skipping "T" rows so subtotals
            ' are not counted twice.
            sumQty = 0 : sumMarginAmt = 0 : sumRevenue = 0
            For ii = n To .Rows - 1
                cell1 = CStr(.RowData(ii))
                If cell1 <> "T" Then
                    sumQty = sumQty + ValFS(.Item(ii, 6))
                    sumMarginAmt = sumMarginAmt + ValFS(.Item(ii, 7))
                    sumRevenue = sumRevenue + ValFS(.Item(ii, 10))
                End If
            Next

            ' nrow2 is the last row before the grand total and bounds the summary block.
            nrow2 = .Rows - 1
            .AddItem(vbTab + _T("總計", ""))
            .Item(.Rows - 1, 6) = sumQty
            .Item(.Rows - 1, 7) = sumMarginAmt
            .Item(.Rows - 1, 10) = sumRevenue
            ' This pass covers item, subtotal and grand total rows alike. Each level gets its own
            ' margin rate and its share of the grand totals, so the grand total row shows 100%
            ' wherever its total is nonzero.
            For q = n To .Rows - 1
                rowQty = ValFS(.Item(q, 6))
                um1 = ValFS(.Item(q, 7))
                rowRevenue = ValFS(.Item(q, 10))

                tm1 = 0
                If rowRevenue <> 0 Then
                    ' The margin rate is margin amount over revenue, rounded to 0.01 percent. Zero
                    ' revenue leaves 0%.
                    tm1 = (Int((um1 * 10000) / rowRevenue + 0.5)) / 100   ' 毛利率
                End If
                .Item(q, 9) = CStr(tm1) + "%"

                tm2 = 0
                If sumMarginAmt <> 0 Then
                    tm2 = (Int((um1 * 10000) / sumMarginAmt + 0.5)) / 100
                End If
                .Item(q, 8) = CStr(tm2) + "%"

                tm11 = 0
                If sumRevenue <> 0 Then
                    tm11 = (Int((rowRevenue * 10000) / sumRevenue + 0.5)) / 100  ' 營業額占比
                End If

                .Item(q, 11) = CStr(tm11) + "%"

                If nTableCount = 0 Then
                    .Item(q, 12) = 0
                Else
                    ' rowQty / nTableCount * 10000 / 10 gives sales per thousand tables, rounded to
                    ' 0.1. For example, 12 sold over 400 tables gives 30.0.
                    .Item(q, 12) = (Int(CDbl(rowQty / nTableCount * 10000) + 0.5) / 10)
                End If

                If nCheckCount = 0 Then
                    .Item(q, 13) = 0
                Else
                    .Item(q, 13) = (Int(CDbl(rowQty / nCheckCount * 10000) + 0.5) / 10)
                End If

                If nCustT = 0 Then
                    .Item(q, 14) = 0
                Else
                    .Item(q, 14) = (Int(CDbl(rowQty / nCustT * 10000) + 0.5) / 10)
                End If

                ' Both end dates are counted: the 1st to the 30th gives 30 days, and 45 sold over
                ' them gives 45 / 30 * 10 = 15, then 1.5 per day.
                totalDay = DateDiff("d", CVDate(txtDateB.Text), CVDate(txtDateE.Text), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
                .Item(q, 16) = Int(CDbl(rowQty / totalDay * 10) + 0.5) / 10
            Next

            ' 千次交易率
            .AddItem("")
            .AddItem("")
            sTitle = _T("類別", "") + "#" + _T("數量", "") +
                    "#" + _T("毛利額", "") + "#" + _T("毛利額占比", "") + "#" + _T("毛利率", "") +
                    "#" + _T("營業額", "") + "#" + _T("營業額占比", "") + "#" + _T("千次交易率(桌數)", "") +
                    "#" + _T("千次交易率(交易數)", "") + "#" + _T("千次交易率(客數)", "")
            ' Two leading tabs shift the summary heading and rows right, so the type name lands in
            ' column 2 and the values follow in columns 3 to 11.
            .AddItem(vbTab + vbTab + sTitle.Replace("#", vbTab))
            ' Only "T" rows up to nrow2 are read, which leaves out the grand total row. Columns 15
            ' and 16 are not carried into the summary.
            For io = n To nrow2
                sC1 = CStr(.RowData(io))
                If sC1 = "T" Then
                    sTP = vbTab + vbTab
                    ' The subtotal row's column 0 is empty. The name is taken from the row just
                    ' above, which is always an item row of the same type because subtotals are
                    ' added only after at least one item row.
                    sTP = sTP + CStr(.Item(io - 1, 0))
                    sTP = sTP + vbTab + CStr(.Item(io, 6))
                    sTP = sTP + vbTab + CStr(.Item(io, 7))
                    sTP = sTP + vbTab + CStr(.Item(io, 8))
                    sTP = sTP + vbTab + CStr(.Item(io, 9))
                    sTP = sTP + vbTab + CStr(.Item(io, 10))
                    sTP = sTP + vbTab + CStr(.Item(io, 11))
                    sTP = sTP + vbTab + CStr(.Item(io, 12))
                    sTP = sTP + vbTab + CStr(.Item(io, 13))
                    sTP = sTP + vbTab + CStr(.Item(io, 14))
                    .AddItem(sTP)

                End If
            Next


            ' Widths are fitted before the numbers below get thousands separators and fixed
            ' decimals.
            .AutoSize(0, .Cols - 1)

            ' Formatting runs to the last row, so it also reaches the summary block, where columns
            ' 4 to 7 and 10 hold other values. Zero and empty cells are left unchanged.
            For io = 5 To .Rows - 1
                sC1 = CStr(.Item(io, 4))
                If sC1 <> "" Then
                    t1 = ValFS(sC1)
                    If t1 <> 0 Then .Item(io, 4) = FormatFS(t1, "#,##0.00")
                End If
                sC1 = CStr(.Item(io, 5))
                If sC1 <> "" Then
                    tm1 = ValFS(sC1)
                    If tm1 <> 0 Then .Item(io, 5) = FormatFS(tm1, "#,##0.00")
                End If
                sC1 = CStr(.Item(io, 6))
                If sC1 <> "" Then
                    t2 = ValFS(sC1)
                    If t2 <> 0 Then .Item(io, 6) = FormatFS(t2, "#,##0.0")
                End If
                sC1 = CStr(.Item(io, 7))
                If sC1 <> "" Then
                    tm2 = ValFS(sC1)
                    If tm2 <> 0 Then .Item(io, 7) = FormatFS(tm2, "#,##0.00")
                End If
                sC1 = CStr(.Item(io, 10))
                If sC1 <> "" Then
                    tm2nne1 = ValFS(sC1)
                    If tm2nne1 <> 0 Then .Item(io, 10) = FormatFS(tm2nne1, "#,##0.0")
                End If
            Next

        End With

        Cursor = Cursors.Arrow
        ' After the report is shown, control falls through to the exit label to restore the cursor
        ' and the button.
        mo.ShowForm(msMailTo)
cmdPrint1_C_Click_Exit:
        ' Errors while restoring the UI are ignored here, so they cannot re-enter the handler
        ' below.
        On Error Resume Next
        Cursor = Cursors.Arrow
        sender.visible = True
        Exit Sub
cmdPrint1_C_Click_Err:
        ErrorProc("cmdChangeDB_Click")
        ' Resuming at the exit label makes the button visible again after an error.
        Resume cmdPrint1_C_Click_Exit
    End Sub


End Class

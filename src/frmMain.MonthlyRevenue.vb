' Builds monthly revenue reports into the grid of a new frmView form and then shows that form.
' Each report walks month by month from the first day of the start month through the end month.
' For each month it sets goFC.SQL to aggregate queries and reads the totals from goFC.Execute. Raw
' figures go into odd columns, and each even column holds the growth against the month above. When
' Holiday.txt exists beside the application, its dates plus every Saturday and Sunday in the range
' form a quoted list, and the report gains a holiday section and a weekday section filtered on
' that list.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the E report. For each month it fills sales, customer total, table count, sales per
    ''' table, invoice count and persons per table. CheckQryDate must pass first, and mdDateB and
    ''' mdDateE give the range.
    ''' </summary>
    Private Sub cmdPrint_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint_E.Click
        On Error GoTo ErrorHandler
        If Not CheckQryDate(False) Then GoTo ExitSub
        Dim iMonthB As Date, iMonthE As Date, iMonth As Date
        Dim lcFm As frmView
        Dim lcTotal As String, lcFN As String
        Dim lcHoliday As String = ""
        Dim lcStoreNo As String, lcHoliday1 As String = ""
        Dim lrsFits As FitsRS
        Dim lReader As System.IO.StreamReader
        Dim i As Integer, j As Integer
        Dim iMonthTmp As Date
        Dim fSale As Decimal, fCustCnt As Decimal, fCheckCount As Decimal, fInvoice As Decimal, fTableCount As Decimal
        Dim fAvgTable As Decimal, fAvgPerson As Decimal
        Dim k As Integer, m As Integer
        Dim fPrevious As Decimal, fCurrent As Decimal, fGrowth As Decimal
        Dim iDay1 As Date, iDay2 As Date, iDay As Date
        Dim iWk As Integer
        Dim lcItem As String


        ' Hiding the clicked button and calling DoEvents lets the wait cursor paint and keeps a
        ' second click from starting the queries again; ExitSub undoes both.
        Me.Cursor = Cursors.WaitCursor
        sender.Visible = False
        DoEvents()

        ' Holiday.txt is read whole, one value per line, and turned into a list for a SQL IN
        ' clause.
        lcFN = App.Path & "\Holiday.txt"
        lcHoliday = ""
        If FileExists(lcFN) Then
            lReader = New System.IO.StreamReader(lcFN, System.Text.Encoding.Default)
            lcHoliday = lReader.ReadToEnd
            lReader.Close()
            If lcHoliday <> "" Then
                ' After trimming, embedded quotes are doubled and each CRLF becomes "','". For
                ' example, lines A and B give 'A','B'.
                lcHoliday = "'" & Replace(lcHoliday.Trim.Replace("'", "''"), vbCrLf, "','") & "'"
            End If
        Else
            lcHoliday = "XX"
        End If


        lcFm = New frmView
        ' Both bounds are moved to day 1 so the loop compares whole months; a range inside one
        ' month still yields exactly one row.
        iMonthB = New Date(mdDateB.Year, mdDateB.Month, 1)
        iMonthE = New Date(mdDateE.Year, mdDateE.Month, 1)
        lcStoreNo = goFC.Param("slipremark2", gStoreID)

        lcTotal = _T("月份#營業額#成長率#來客數#成長率#桌數#成長率#桌平均#成長率#發票數#成長率#桌平均人數#成長率")

        lcFm.lblTitle.Text = sender.Text
        With lcFm.fgRpt
            ' Row 0 holds the title, row 1 the store code and row 2 the header with '#' turned
            ' into tabs, so the first month lands on row 3.
            .Rows = 0
            .Cols = 100
            .AddItem(vbTab & sender.Text)
            .AddItem(_T("店代號") & vbTab & lcStoreNo)
            .AddItem(lcTotal.Replace("#", vbTab))

            iMonth = iMonthB
            ' The end month is included. Each pass adds one row, and every write targets it
            ' through .Rows - 1.
            Do While iMonth <= iMonthE
                .AddItem(FormatFS(iMonth, "MM月"))
                iMonthTmp = iMonth.AddMonths(1)
                ' This gives the last day of the month. Adding one month to the 1st gives the 1st
                ' of the next month, and minus one day gives the last day, such as the 30th or
                ' 31st; the queries treat both bounds as inclusive.
                iDay2 = iMonthTmp.AddDays(-1)

                goFC.SQL = "Select sum(custtotal) as sumCust , sum(orderAmt) as sumAmt from m_check " & _
                                "  where opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd"))
                lrsFits = goFC.Execute
                ' Appending "" turns a null SUM, which occurs for a month with no rows, into an
                ' empty string before ValFS reads it.
                fSale = ValFS(lrsFits("sumAmt") & "")
                fCustCnt = ValFS(lrsFits("sumCust") & "")
                .Item(.Rows - 1, 1) = fSale
                .Item(.Rows - 1, 3) = fCustCnt


                ' Counts orderh rows in the month whose checkno appears among ocheck rows of the
                ' same month whose delmark is not 'X'.
                goFC.SQL = "Select count(*) as tblCount from orderh " & _
                                "  where opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd")) & _
                                " and checkno in ( select distinct checkno from ocheck where delmark <> 'X' " & _
                                "    and opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd")) & ")"
                lrsFits = goFC.Execute
                fTableCount = ValFS(lrsFits("tblCount") & "")
                .Item(.Rows - 1, 5) = fTableCount
                If fTableCount <> 0 Then
                    ' The result is rounded to two decimals, half up. For example, 1000 sales over
                    ' 3 tables gives 33333.33 + 0.5, Int gives 33333, and dividing by 100 gives
                    ' 333.33. With zero tables the cell stays empty.
                    fAvgTable = Int(((fSale / fTableCount) * 100) + 0.5) / 100
                    .Item(.Rows - 1, 7) = fAvgTable
                End If


                goFC.SQL = "Select count(*) as invCount from invoice " & _
                                "  where opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd")) & _
                                "    and delmark <> 'X' "
                lrsFits = goFC.Execute
                fInvoice = ValFS(lrsFits("invCount") & "")
                .Item(.Rows - 1, 9) = fInvoice

                ' Uses the customer total from the first query with the same two-decimal rounding,
                ' e.g. 90 customers over 40 tables gives 2.25.
                If fTableCount <> 0 Then
                    fAvgPerson = Int(((fCustCnt / fTableCount) * 100) + 0.5) / 100
                    .Item(.Rows - 1, 11) = fAvgPerson
                End If

                iMonth = iMonth.AddMonths(1)

                i = i + 1
            Loop
            ' Starts at row 4 so each month compares with the row above, because row 3 has no
            ' earlier month. It walks the odd columns from 1 to 99. When the value above is zero
            ' or empty, no growth is written. For example, 200 then 250 gives 50/200 × 10000 =
            ' 2500, plus 0.5, Int 2500, divided by 100 gives 25, written as "25%".
            For k = 4 To .Rows - 1
                For m = 1 To .Cols - 1 Step 2
                    fPrevious = ValFS(.Item(k - 1, m))
                    fCurrent = ValFS(.Item(k, m))
                    If fPrevious <> 0 Then
                        fGrowth = Int((((fCurrent - fPrevious) / fPrevious) * 10000) + 0.5) / 100
                        .Item(k, m + 1) = fGrowth & "%"
                    End If
                Next
            Next
            j = .Rows - 1
            i = .Rows - 1
            ' Every Saturday (6) and Sunday (0) in the whole range is added to the list. A date is
            ' skipped when its quoted form already occurs in the list.
            If lcHoliday <> "XX" Then
                iDay1 = iMonthB
                iDay2 = iMonthE.AddMonths(1)
                iDay2 = iDay2.AddDays(-1)
                iDay = iDay1
                Do While iDay <= iDay2
                    iWk = iDay.DayOfWeek
                    If iWk = 0 Or iWk = 6 Then
                        lcItem = FormatFS(iDay, "yyyy/MM/dd")
                        lcItem = QuotStr(lcItem)
                        If InStr(lcHoliday, lcItem) = 0 Then
                            ' If the file was empty, the list starts as "", so the first date gets
                            ' no leading comma.
                            If lcHoliday <> "" Then
                                lcHoliday = lcHoliday & ","
                            End If
                            lcHoliday = lcHoliday & lcItem
                        End If
                    End If

                    iDay = iDay.AddDays(1)
                Loop

                ' The holiday section is appended first and the weekday section below it, both on
                ' the same grid, so this call order fixes where they appear.
                PrintE_Data(lcFm, lcHoliday, iMonthB, iMonthE, lcTotal, True)
                PrintE_Data(lcFm, lcHoliday, iMonthB, iMonthE, lcTotal, False)
            End If
        End With

        Me.Cursor = Cursors.Arrow
        ' Reached only on success. The error path resumes at ExitSub, past this line, so no form
        ' is shown.
        lcFm.ShowForm(msMailTo)

ExitSub:
        ' Shared exit for success, a failed date check and errors. It restores the cursor and
        ' shows the button again, with Resume Next so a failure here cannot loop back into the
        ' handler.
        On Error Resume Next
        Me.Cursor = Cursors.Arrow
        sender.Visible = True
        Exit Sub
ErrorHandler:
        ErrorProc("cmdPrint_E_Click")
        Resume ExitSub
    End Sub
    ''' <summary>
    ''' Appends one section to pFm.fgRpt: a blank row, a label chosen by pbIsHoliday, the header,
    ''' then one row per month with the caller's columns. Every query is restricted to dates in
    ''' psHoliday when pbIsHoliday is True, or to dates not in it when False. psHoliday is placed
    ''' verbatim inside IN (...), and the caller always passes at least the weekend dates.
    ''' </summary>
    Private Sub PrintE_Data(ByRef pFm As frmView, ByVal psHoliday As String, ByVal pdMonthB As Date, ByVal pdMonthE As Date, ByVal psHead As String, ByVal pbIsHoliday As Boolean)
        On Error GoTo ErrorHandler
        Dim iMonth As Date
        Dim i As Integer, j As Integer
        Dim iMonthTmp As Date
        Dim fSale As Decimal, fCustCnt As Decimal, fCheckCount As Decimal, fInvoice As Decimal, fTableCount As Decimal
        Dim fAvgTable As Decimal, fAvgPerson As Decimal
        Dim k As Integer, m As Integer
        Dim fPrevious As Decimal, fCurrent As Decimal, fGrowth As Decimal
        Dim iDay1 As Date, iDay2 As Date, iDay As Date
        Dim iWk As Integer
        Dim lrsFits As FitsRS

        With pFm.fgRpt
            .AddItem("")
            If pbIsHoliday Then
                .AddItem(_T("假日"))
            Else
                .AddItem(_T("平日"))
            End If

            .AddItem(psHead.Replace("#", vbTab))

            ' After the header, the first month row will have index .Rows, so i points at the
            ' second month. Growth therefore starts there and never compares the first month with
            ' the header row.
            i = .Rows + 1
            iMonth = pdMonthB
            j = 0
            Do While iMonth <= pdMonthE
                .AddItem(FormatFS(iMonth, "MM月"))
                iMonthTmp = iMonth.AddMonths(1)
                iDay2 = iMonthTmp.AddDays(-1)

                goFC.SQL = "Select sum(custtotal) as sumCust , sum(orderAmt) as sumAmt from m_check " & _
                                "  where opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd"))
                ' The same filter is added to all three queries, so one month's figures come from
                ' the same set of days.
                If pbIsHoliday Then
                    goFC.SQL = goFC.SQL & "    and opdate in (" & psHoliday & ")"
                Else
                    goFC.SQL = goFC.SQL & "    and not ( opdate in (" & psHoliday & "))"
                End If
                lrsFits = goFC.Execute
                fSale = ValFS(lrsFits("sumAmt") & "")
                fCustCnt = ValFS(lrsFits("sumCust") & "")
                .Item(.Rows - 1, 1) = fSale
                .Item(.Rows - 1, 3) = fCustCnt


                goFC.SQL = "Select count(*) as tblCount from orderh " & _
                                "  where opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd")) & _
                                " and checkno in ( select distinct checkno from ocheck where delmark <> 'X' " & _
                                "    and opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd")) & ")"
                ' This is appended after the subquery's closing parenthesis, so it filters
                ' orderh's opdate, not ocheck's.
                If pbIsHoliday Then
                    goFC.SQL = goFC.SQL & "    and opdate in (" & psHoliday & ")"
                Else
                    goFC.SQL = goFC.SQL & "    and not ( opdate in (" & psHoliday & "))"
                End If
                lrsFits = goFC.Execute
                fTableCount = ValFS(lrsFits("tblCount") & "")
                .Item(.Rows - 1, 5) = fTableCount
                If fTableCount <> 0 Then
                    fAvgTable = Int(((fSale / fTableCount) * 100) + 0.5) / 100
                    .Item(.Rows - 1, 7) = fAvgTable
                End If


                goFC.SQL = "Select count(*) as invCount from invoice " & _
                                "  where opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd")) & _
                                "    and delmark <> 'X' "
                If pbIsHoliday Then
                    goFC.SQL = goFC.SQL & "    and opdate in (" & psHoliday & ")"
                Else
                    goFC.SQL = goFC.SQL & "    and not ( opdate in (" & psHoliday & "))"
                End If
                lrsFits = goFC.Execute
                fInvoice = ValFS(lrsFits("invCount") & "")
                .Item(.Rows - 1, 9) = fInvoice

                ' Average persons per table for this section's days, left empty when the section
                ' has no tables.
                If fTableCount <> 0 Then
                    fAvgPerson = Int(((fCustCnt / fTableCount) * 100) + 0.5) / 100
                    .Item(.Rows - 1, 11) = fAvgPerson
                End If

                iMonth = iMonth.AddMonths(1)

                j = j + 1
            Loop
            For k = i To .Rows - 1
                ' Only columns 1 to 11 are compared, so growth lands in columns 2 to 12, matching
                ' the header.
                For m = 1 To 12 Step 2
                    fPrevious = ValFS(.Item(k - 1, m))
                    fCurrent = ValFS(.Item(k, m))
                    If fPrevious <> 0 Then
                        fGrowth = Int((((fCurrent - fPrevious) / fPrevious) * 10000) + 0.5) / 100
                        .Item(k, m + 1) = fGrowth & "%"
                    End If
                Next
            Next
        End With

ExitSub:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("PrintE_Data")
        Resume ExitSub
    End Sub

    ''' <summary>
    ''' If the trimmed text is numeric, it is stored with putIni under "DefCostRate". Otherwise only
    ''' a message is shown and nothing is stored.
    ''' </summary>
    Private Sub txtDefCostRate_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDefCostRate.Validating
        On Error GoTo ErrorHandler
        Dim lcKey As String

        With txtDefCostRate
            lcKey = Trim(.Text)
            If Not IsNumeric(lcKey) Then
                frmSure.ShowMsg(_T("必需為數字"), "", False)
            Else
                putIni("DefCostRate", lcKey)
            End If
        End With
ExitSub:
        On Error Resume Next
        sender.Visible = True
        Exit Sub
ErrorHandler:
        ErrorProc("txtDefCostRate_Validating")
        Resume ExitSub
    End Sub

    Private Sub txtSPRate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSPRate.TextChanged

    End Sub

    ''' <summary>
    ''' Same rule as the cost rate: numeric trimmed text is stored under "SPRate", and anything else
    ''' only shows the message.
    ''' </summary>
    Private Sub txtSPRate_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSPRate.Validating
        On Error GoTo errHand
        Dim lcKey As String

        With txtSPRate
            lcKey = Trim(.Text)
            If Not IsNumeric(lcKey) Then
                frmSure.ShowMsg(_T("必需為數字"), "", False)
            Else
                putIni("SPRate", lcKey)
            End If
        End With

exitSub:
        On Error Resume Next
        sender.Visible = True
        Exit Sub

errHand:
        ErrorProc("txtSPRate_Validating")
        Resume exitSub
    End Sub

    ''' <summary>
    ''' Runs the F report. For each month it fills sales, customer total, sales per customer, the
    ''' count of ocheck rows whose delmark is not 'X', and sales per check. The row layout, growth
    ''' pass and holiday handling follow the E report.
    ''' </summary>
    Private Sub cmdPrint_F_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint_F.Click
        On Error GoTo ErrorHandler
        If Not CheckQryDate(False) Then GoTo ExitSub
        Dim iMonthB As Date, iMonthE As Date, iMonth As Date
        Dim lcFm As frmView
        Dim lcTotal As String, lcFN As String
        Dim lcHoliday As String = ""
        Dim lcStoreNo As String, lcHoliday1 As String = ""
        Dim lrsFits As FitsRS
        Dim lReader As System.IO.StreamReader
        Dim i As Integer, j As Integer
        Dim iMonthTmp As Date
        Dim fSale As Decimal, fCustCnt As Decimal, fCheckCount As Decimal, fInvoice As Decimal
        Dim fAvgCheck As Decimal, fAvgPerson As Decimal
        Dim k As Integer, m As Integer
        Dim fPrevious As Decimal, fCurrent As Decimal, fGrowth As Decimal
        Dim iDay1 As Date, iDay2 As Date, iDay As Date
        Dim iWk As Integer
        Dim lcItem As String

        Me.Cursor = Cursors.WaitCursor
        sender.Visible = False
        DoEvents()

        lcFN = App.Path & "\Holiday.txt"
        lcHoliday = ""
        If FileExists(lcFN) Then
            lReader = New System.IO.StreamReader(lcFN, System.Text.Encoding.Default)
            lcHoliday = lReader.ReadToEnd
            lReader.Close()
            If lcHoliday <> "" Then
                lcHoliday = "'" & Replace(lcHoliday.Trim.Replace("'", "''"), vbCrLf, "','") & "'"
            End If
        Else
            lcHoliday = "XX"
        End If

        lcFm = New frmView
        iMonthB = New Date(mdDateB.Year, mdDateB.Month, 1)
        iMonthE = New Date(mdDateE.Year, mdDateE.Month, 1)
        lcStoreNo = goFC.Param("slipremark2", gStoreID)

        lcTotal = _T("月份#營業額#成長率#來客數#成長率#客單價#成長率#帳單數#成長率#帳單平均#成長率")
        lcFm.lblTitle.Text = sender.Text
        With lcFm.fgRpt

            .Rows = 0
            .Cols = 100
            .AddItem(vbTab & sender.Text)
            .AddItem(_T("店代號") & vbTab & lcStoreNo)
            .AddItem(lcTotal.Replace("#", vbTab))

            iMonth = iMonthB
            Do While iMonth <= iMonthE
                .AddItem(FormatFS(iMonth, "MM月"))
                iMonthTmp = iMonth.AddMonths(1)
                iDay2 = iMonthTmp.AddDays(-1)

                goFC.SQL = "Select sum(custtotal) as sumCust , sum(orderAmt) as sumAmt from m_check " & _
                                "  where opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd"))
                lrsFits = goFC.Execute
                fSale = ValFS(lrsFits("sumAmt") & "")
                fCustCnt = ValFS(lrsFits("sumCust") & "")
                .Item(.Rows - 1, 1) = fSale
                .Item(.Rows - 1, 3) = fCustCnt
                ' Sales per customer with two-decimal half-up rounding, e.g. 1000 over 40
                ' customers gives 25. It is skipped when there are no customers.
                If fCustCnt <> 0 Then
                    fAvgPerson = Int(((fSale / fCustCnt) * 100) + 0.5) / 100
                    .Item(.Rows - 1, 5) = fAvgPerson
                End If


                goFC.SQL = "Select count(*) as CheckCount from ocheck " & _
                                "  where opdate >= " & goFC.QuotDate(FormatFS(iMonth, "yyyy-MM-dd")) & _
                                "    and opdate <= " & goFC.QuotDate(FormatFS(iDay2, "yyyy-MM-dd")) & _
                                "    and  delmark <> 'X' "
                lrsFits = goFC.Execute
                fCheckCount = ValFS(lrsFits("CheckCount") & "")
                .Item(.Rows - 1, 7) = fCheckCount
                If fCheckCount <> 0 Then
                    ' Sales per check, e.g. 1000 over 3 checks gives 333.33. The cell stays empty
                    ' when the month has no checks.
                    fAvgCheck = Int(((fSale / fCheckCount) * 100) + 0.5) / 100
                    .Item(.Rows - 1, 9) = fAvgCheck
                End If

                iMonth = iMonth.AddMonths(1)

                i = i + 1
            Loop
            ' The growth pass starts at the second month row (row 4) and covers every odd column
            ' that has a nonzero value above it.
            For k = 4 To .Rows - 1
                For m = 1 To .Cols - 1 Step 2
                    fPrevious = ValFS(.Item(k - 1, m))
                    fCurrent = ValFS(.Item(k, m))
                    If fPrevious <> 0 Then
                        fGrowth = Int((((fCurrent - fPrevious) / fPrevious) * 10000) + 0.5) / 100
                        .Item(k, m + 1) = fGrowth & "%"
                    End If
                Next
            Next
            j = .Rows - 1
            i = .Rows - 1

            ' The same weekend merge as in the E report. The list is then passed to PrintF_Data
            ' with the same month range and header, first with True and then with False.
            If lcHoliday <> "XX" Then
                iDay1 = iMonthB
                iDay2 = iMonthE.AddMonths(1)
                iDay2 = iDay2.AddDays(-1)
                iDay = iDay1
                Do While iDay <= iDay2
                    iWk = iDay.DayOfWeek
                    If iWk = 0 Or iWk = 6 Then
                        lcItem = FormatFS(iDay, "yyyy/MM/dd")
                        lcItem = QuotStr(lcItem)
                        If InStr(lcHoliday, lcItem) = 0 Then
                            If lcHoliday <> "" Then
                                lcHoliday = lcHoliday & ","
                            End If
                            lcHoliday = lcHoliday & lcItem
                        End If
                    End If

                    iDay = iDay.AddDays(1)
                Loop


                PrintF_Data(lcFm, lcHoliday, iMonthB, iMonthE, lcTotal, True)

                PrintF_Data(lcFm, lcHoliday, iMonthB, iMonthE, lcTotal, False)
            End If
        End With

        Me.Cursor = Cursors.Arrow
        ' The form opens only after every section is filled, and msMailTo is passed to ShowForm.
        lcFm.ShowForm(msMailTo)

ExitSub:
        On Error Resume Next
        Me.Cursor = Cursors.Arrow
        sender.Visible = True
        Exit Sub
ErrorHandler:
        ErrorProc("cmdPrint_F_Click")
        Resume ExitSub
    End Sub

End Class

' Builds monthly revenue rows in a report grid, split into holiday and non-holiday dates, and also
' handles a program self-update, switching to a store's database, and summing an item's sold
' quantity over the date range. Every query follows the same pattern: set goFC.SQL, then call
' goFC.Execute and read the returned record set. Procedures trap errors through ErrorProc and
' leave through an exit label.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    '列印報表--非分店的資料 (假日/平日)
    Private Sub PrintF_Data(ByRef pFm As frmView, _
                            ByVal psHoliday As String, _
                            ByVal pdMonthB As Date, ByVal pdMonthE As Date, _
                            ByVal psHead As String, _
                            ByVal pbIsHoliday As Boolean)
        On Error GoTo ErrorHandler
        Dim dMonth As Date
        Dim i As Integer, iBegRow As Integer
        Dim dMonthE As Date
        Dim lnCheckCount As Decimal, lnSumAmt As Decimal, lnSumCust As Decimal
        Dim lrsRpt As FitsRS
        Dim lnAvgAmt As Decimal, lnAvgCheck As Decimal
        Dim iRow As Integer, iCol As Integer
        Dim lnNow, lnPrevious, lnRate As Decimal
        With pFm.fgRpt
            .AddItem("")
            If pbIsHoliday Then
                .AddItem(_T("假日", ""))
            Else
                .AddItem(_T("平日", ""))
            End If
            .AddItem(psHead.Replace("#", vbTab))

            ' After AddItem, a new row's index equals the old .Rows. So iBegRow points at the
            ' second month row, and every row in the rate loop has a month row above it. For
            ' example, with 10 rows here, the first month lands on row 10 and rates start at row
            ' 11. The first month never gets a rate.
            iBegRow = .Rows + 1 '儲存最第一筆的明細資料
            dMonth = pdMonthB
            i = 0
            Do While dMonth <= pdMonthE
                .AddItem(FormatFS(dMonth, "MM月"))
                ' The range runs from dMonth to the day before the same day next month. Stepping
                ' with AddMonths keeps that day, so the ranges do not overlap.
                dMonthE = dMonth.AddMonths(1).AddDays(-1)
                goFC.SQL = "Select sum(custtotal) as sumCust , sum(orderAmt) as sumAmt from m_check " & _
                           "  where opdate >= " & goFC.QuotDate(FormatFS(dMonth, "yyyy-MM-dd")) & _
                           "    and opdate <= " & goFC.QuotDate(FormatFS(dMonthE, "yyyy-MM-dd"))
                ' psHoliday is pasted into the IN list as is, so the caller must pass it already
                ' formatted as a SQL value list. Malformed text fails the query and goes to
                ' ErrorHandler.
                If pbIsHoliday Then
                    goFC.SQL &= "    and opdate in (" & psHoliday & ")"
                Else
                    goFC.SQL &= "    and not ( opdate in (" & psHoliday & "))"
                End If
                lrsRpt = goFC.Execute("", 0)
                ' Appending an empty string turns a null sum, such as when no rows match, into a
                ' string before ValFS reads it.
                lnSumAmt = ValFS(lrsRpt.Item("sumAmt") & "") '總銷售額/業績
                lnSumCust = ValFS(lrsRpt.Item("sumCust") & "") '總客數
                ' Values sit in odd columns 1, 3, 5, 7 and 9. The even column to the right of each
                ' is left for the month-over-month rate.
                .Item(.Rows - 1, 1) = lnSumAmt
                .Item(.Rows - 1, 3) = lnSumCust
                If lnSumCust <> 0 Then
                    ' Rounds half up to two decimals. For example, 1000 / 3 * 100 + 0.5 =
                    ' 33333.83, Int gives 33333, and dividing by 100 gives 333.33. A zero customer
                    ' count leaves the cell blank.
                    lnAvgAmt = Int(lnSumAmt / lnSumCust * 100 + 0.5) / 100 '每客買幾元  
                    .Item(.Rows - 1, 5) = lnAvgAmt
                End If

                goFC.SQL = "Select count(*) as CheckCount from ocheck " & _
                           "  where opdate >= " & goFC.QuotDate(FormatFS(dMonth, "yyyy-MM-dd")) & _
                           "    and opdate <= " & goFC.QuotDate(FormatFS(dMonthE, "yyyy-MM-dd")) & _
                           "    and delmark <> 'X' "
                If pbIsHoliday Then
                    goFC.SQL &= "    and opdate in (" & psHoliday & ")"
                Else
                    goFC.SQL &= "    and not ( opdate in (" & psHoliday & "))"
                End If
                lrsRpt = goFC.Execute("", 0)
                lnCheckCount = ValFS(lrsRpt.Item("CheckCount") & "")
                .Item(.Rows - 1, 7) = lnCheckCount
                If lnCheckCount <> 0 Then
                    ' The amount comes from m_check, but the divisor counts ocheck rows whose
                    ' delmark is not 'X'.
                    lnAvgCheck = Int(lnSumAmt / lnCheckCount * 100 + 0.5) / 100 '每帳單平均消費
                    .Item(.Rows - 1, 9) = lnAvgCheck
                End If
                dMonth = dMonth.AddMonths(1)
                i += 1
            Loop

            For iRow = iBegRow To .Rows - 1
                For iCol = 1 To 10 Step 2
                    lnPrevious = ValFS(.Item(iRow - 1, iCol))
                    lnNow = ValFS(.Item(iRow, iCol))
                    If lnPrevious <> 0 Then
                        ' The rate is in percent, rounded to two decimals. For example, a previous
                        ' value of 200 and a current value of 250 give 50 / 200 * 10000 + 0.5 =
                        ' 5000.5, Int gives 5000, and the cell shows "50%". A zero or blank value
                        ' above is skipped.
                        lnRate = Int((lnNow - lnPrevious) / lnPrevious * 10000 + 0.5) / 100
                        .Item(iRow, iCol + 1) = lnRate & "%"
                    End If
                Next iCol
            Next iRow
        End With

ExitSub:
        Exit Sub
ErrorHandler:
        ErrorProc("PrintF_Data")
        ' Ends this block, as PrintE_Data does: going on would read the previous query's record
        ' set. The caller still adds the other block and shows the report.
        Resume ExitSub
    End Sub

    Private Sub txtDefCostRate_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDefCostRate.TextChanged

    End Sub

    '--------------------------------------------------------------------------
    '選程式更新程式
    Private Sub cmdUpdateProg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateProg.Click
        On Error GoTo ErrorHandler
        ' Hiding the button stops a second click while the update runs, and DoEvents repaints the
        ' form first. The exit label shows the button again under Resume Next, so it returns even
        ' after an error.
        cmdUpdateProg.Visible = False
        DoEvents()

        Dim lsFName As String
        lsFName = App.EXEName & ".EXE"
        FTPUpdateProg(lsFName, True)
cmdUpdateProg_Exit:
        On Error Resume Next
        cmdUpdateProg.Visible = True
        Exit Sub
ErrorHandler:
        ErrorProc("cmdUpdateProg_Click")
        Resume cmdUpdateProg_Exit
    End Sub
    '--------------------------------------------------------------------------
    '2009/3/12 緊急增加變更分店資料庫
    Private Sub cmdChangeDB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChangeDB.Click
        On Error GoTo ErrorHandler
        Dim i As Integer, lrStore As My.Store
        ' Rows 1 to Rows - 1 are the selectable range. Any other selection returns without action.
        i = fgStore.Row
        If i < 1 OrElse i > fgStore.Rows - 1 Then Exit Sub

        lrStore = fgStore.RowData(i)
        ' On a failed connect, the message is logged and shown, and lblProgID keeps its old text.
        If Not My.Application.ConnectStore(lrStore) Then
            Dim lsMsg As String
            lsMsg = _T("無法連線到分店資料庫-" & lrStore.DBName, "")
            WriteLog(lsMsg)
            My.Forms.frmSure.ShowMsg(lsMsg, App.Title, False)
            Exit Sub
        End If
        ' gStoreID is read after ConnectStore has run.
        lblProgID.Text = gStoreID
cmdChangeDB_Exit:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdChangeDB_Click")
        Resume cmdChangeDB_Exit
    End Sub


    ''' <summary>
    ''' Takes the date bounds straight from the txtDateB and txtDateE text. It returns 0 when no
    ''' record comes back. On any error, including a sum too large for CInt, it also returns 0,
    ''' because the result was never assigned.
    ''' </summary>
    Private Function CalcItemQty(ByRef psItemName As String) As Integer
        On Error GoTo ErrorHandler
        Dim lrs As FitsRS
        Dim lsDateB As String, lsDateE As String
        lsDateB = txtDateB.Text
        lsDateE = txtDateE.Text
        goFC.SQL = "select sum(qty) as sumQty from orderi " & _
                   "  where itemname = " & QuotStr(psItemName, False) & _
                   "   and opdate >= " & goFC.QuotDate(lsDateB) & _
                   "   and opdate <= " & goFC.QuotDate(lsDateE)
        lrs = goFC.Execute("", 0)
        If lrs.EOF Then
            CalcItemQty = 0
            Exit Function
        End If
        CalcItemQty = CInt(ValFS(lrs.Item("SumQty") & ""))
CalcItemQty_Exit:
        On Error Resume Next
        Exit Function
ErrorHandler:
        ErrorProc("CalcItemQty")
        Resume CalcItemQty_Exit
    End Function

End Class

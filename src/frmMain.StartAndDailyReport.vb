' Sets up the main form when it loads and builds the daily sales report. initForm restores the
' saved chkNoCalcByZero choice and defaults the date range to the current month. It then fills the
' menu-type, department, product-sales and store grids and the mail list, from the database, ini
' settings and My.Application.StoreList. A "#"-separated command-line argument can override the
' dates and options and then click a named button, so a report can run without anyone at the
' keyboard. cmdPrint_A_Click walks each day from mdDateB to mdDateE, fills one frmView grid row
' per day from CalcDailySales and CalcPayTypeAmt, and appends a totals row. The chkNoCalcByZero
' value is saved by its CheckedChanged handler under the same keys that initForm reads.
#Region "Imports"
Imports ADODB
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub initForm()
        ' Any failing step jumps to Form_Err, which reports through ErrorProc as "initForm" and
        ' resumes at Form_End. The rest of the setup is then skipped, but the form still opens.
        On Error GoTo Form_Err
 
        '**************************************************************************************************
        Dim ToolTipControl1 As New ToolTip()
        ToolTipControl1.SetToolTip(lblProgID, App.UpdateDate)

        lblProgID.Text = msVersionID
        'chkNoCalcByZero
        Dim LS As String
        ' The default "N" applies when nothing was ever saved, so the box then starts unchecked.
        ' Setting Checked below raises CheckedChanged, which writes the same value straight back.
        LS = GetSetting("AP7", App.EXEName, "chkNoCalcByZero", "N")
        If LS = "Y" Then
            chkNoCalcByZero.Checked = True
        Else
            chkNoCalcByZero.Checked = False
        End If

        lblDate.Text = FormatFS(CStr(Date.Today), gCalendar)
        ' d1 is the first day of the current month, so on the 17th the range runs from the 1st to
        ' the 17th.
        Dim d1 As Date = DateSerial(DateTime.Now.Year, DateTime.Now.Month, 1)
        If CheckIDE() Then
            txtDateB.Text = FormatFS(CStr(d1), gCalendar)
            txtDateE.Text = FormatFS(CStr(Date.Today), gCalendar)
        Else
            txtDateB.Text = FormatFS(CStr(d1), gCalendar)
            txtDateE.Text = FormatFS(CStr(Date.Today), gCalendar)
        End If
  
        '2014/06/13 菜單類別介面
        Dim lsHead As String = _T("序號|^編號|<類別|   |   |   |<備註")
        GridFunc.FGSetHeader(fgType, lsHead)
        ' Rows = 1 keeps only the header row, so FGLoad's rows follow it directly.
        fgType.Rows = 1
        ' Column 0 holds RNo, which is loaded but kept hidden.
        fgType.ColHidden(0) = True
        fgType.SelectionMode = SelModeSettings.flexSelectionListBox

        ' The column order here must match the seven header entries: RNo, TypeNo, TypeName, the
        ' three price captions under the blank headers, then Remark.
        vSQL = "SELECT RNo, TypeNo, TypeName, Price1Cap,"
        vSQL = vSQL & "  Price2Cap , Price3Cap, Remark"
        vSQL = vSQL & " From MENUTYPE"
        vSQL = vSQL & "   ORDER BY TypeNo"

        GridFunc.FGLoad(fgType, vSQL)
        ' AutoSize runs first and the fixed widths below then override it for columns 1 to 5.
        ' ExtendLastCol stretches Remark to fill the rest.
        fgType.AutoSize(0, fgType.Cols - 1)
        fgType.ColWidth(1) = 50
        fgType.ColWidth(2) = 150

        fgType.ColWidth(3) = 40
        fgType.ColWidth(4) = 40
        fgType.ColWidth(5) = 40

        fgType.ExtendLastCol = True

        '2014/06/16 
        lsHead = _T("部門代號|部門名稱")
        GridFunc.FGSetHeader(fgKPType, lsHead)
        fgKPType.Rows = 1

        ' Department codes come from xxCODE rows whose CodeType is KPTYPE, sorted by Code.
        vSQL = "Select Code, Dscp FROM xxCODE"
        vSQL = vSQL & " WHERE CodeType = 'KPTYPE'"
        vSQL = vSQL & " Order BY Code"

        GridFunc.FGLoad(fgKPType, vSQL)
        ' A catch-all row with an empty code column is appended after the loaded departments, so
        ' it is always the last entry.
        fgKPType.AddItem(vbTab & _T("其它"))
        fgKPType.AutoSize(0, 1)
        fgKPType.SelectionMode = SelModeSettings.flexSelectionListBox

        '2014/07/04 分類別 產品銷售 Temp
        lsHead = _T("類別|部門|品名|單價|成本|銷售量|利潤額|銷售佔比")
        ' Only the header is set here; this grid starts with no data rows.
        GridFunc.FGSetHeader(fgMATmp, lsHead)
        fgMATmp.Rows = 1
        fgMATmp.AutoSize(0, fgMATmp.Cols - 1)
        fgMATmp.ColWidth(0) = 90 ' LType
        fgMATmp.ColWidth(2) = 200 'MAName

        ' TabPages is zero-based, so these hide the fifth and sixth pages.
        tabPage.TabPages(4).TabVisible = False '10.日轉入
        tabPage.TabPages(5).TabVisible = False '11.月轉入

        Dim lData As String
        Dim lVs As Object
        Dim lD As String
        ' MailTo is comma-separated. Empty pieces from doubled or trailing commas are skipped, so
        ' "A,,B," adds two rows, A and B.
        lData = getIni("PARAM", "MailTo")
        msMailTo = Trim(lData)
        lVs = Split(msMailTo, ",")
        fgMailList(0, 0) = _T("發送郵件地址")
        For Each lD In lVs
            If lD = "" Then Continue For
            fgMailList.AddItem(lD)
        Next
        Dim QTag As String '檢查由命令行輸入參數
        If My.Application.CommandLineArgs IsNot Nothing Then
            If My.Application.CommandLineArgs.Count > 0 Then
                Dim CL As String = My.Application.CommandLineArgs.Item(0)

                ' The argument is expected to hold seven "#"-separated fields in order: control
                ' name, begin date, end date, Q for quantity (anything else means amount), Y to
                ' check chkNoCalcByZero, save file name, and mail list.
                Dim lArgs() As String = Split(CL, "#")
                QTag = lArgs(0)
                Dim QDB As String = lArgs(1)
                Dim QTE As String = lArgs(2)
                Dim QR As String = lArgs(3)
                Dim QNZ As String = lArgs(4)
                Dim QSave As String = lArgs(5)
                Dim QMail As String = lArgs(6)

                txtDateB.Text = QDB
                txtDateE.Text = QTE

                If QR.ToUpper = "Q" Then
                    optQty.Checked = True
                Else
                    optAmt.Checked = True
                End If

                If QNZ.ToUpper = "Y" Then
                    chkNoCalcByZero.Checked = True
                Else
                    chkNoCalcByZero.Checked = False
                End If
                'cmd_A
                My.Application.FileName = QSave
                ' This replaces the ini mail list, and the report later hands msMailTo to
                ' frmView.ShowForm.
                msMailTo = QMail 'Mailto
                ' The search covers nested controls too. If no control has that name, End closes
                ' the application at once.
                Dim CS() As Control = Me.Controls.Find(QTag, True)
                If CS.Count = 0 Then
                    End
                End If
                Dim CV As Control = CS(0)
                Dim CV2 As Button = TryCast(CV, Button)
                ' PerformClick runs the button's handler synchronously, still inside initForm. It
                ' therefore runs before the rate fields, the store list and the maximized window
                ' below are set up.
                CV2.PerformClick()
            End If
        End If

        txtDefCostRate.Text = getIni("DefCostRate")
        txtSPRate.Text = getIni("SPRate")

        ' With no stores configured, the store grid and cmdChangeDB are hidden. Otherwise the
        ' program ID label shows gStoreID instead of the version.
        If My.Application.StoreList.Count = 0 Then
            fgStore.Visible = False
            cmdChangeDB.Visible = False
        Else
            lblProgID.Text = gStoreID
            fgStore.FixedRows = 1
            fgStore.FixedCols = 0
            fgStore.Visible = True

            fgStore.Rows = 1
            fgStore.Cols = 1
            fgStore(0, 0) = _T("分店列表")
            fgStore.ColAlignment(0) = AlignmentSettings.flexAlignLeftCenter
            fgStore.FixedAlignment(0) = AlignmentSettings.flexAlignCenterCenter
            Dim lI As Integer
            Dim lST As My.Store
            For lI = 0 To My.Application.StoreList.Count - 1
                lST = My.Application.StoreList.Item(lI)
                fgStore.AddItem(lST.StoreID)
                ' Rows - 1 is the row AddItem just created. Keeping the My.Store object in RowData
                ' lets a selected row give back its store.
                fgStore.RowData(fgStore.Rows - 1) = lST
            Next
            cmdChangeDB.Visible = True
        End If

        Me.WindowState = FormWindowState.Maximized

Form_End:
        On Error Resume Next
        Exit Sub
Form_Err:
        ErrorProc("initForm")
        Resume Form_End
        Resume Next
    End Sub
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '**************************************************************************************************
        initForm()
        '**************************************************************************************************
    End Sub

    Private Sub cmdExit_Click(sender As System.Object, e As System.EventArgs) Handles cmdExit.Click
        '**************************************************************************************************
        End
        '**************************************************************************************************
    End Sub


    ''' <summary>
    ''' Val turns a non-numeric Tag into 0 for miWeekDay.
    ''' </summary>
    Private Sub RadioButton1_Click(sender As System.Object, e As System.EventArgs)
        '**************************************************************************************************
        Dim vSource As RadioButton
        vSource = sender
        msWeekDayName = vSource.Text
        miWeekDay = Val(vSource.Tag)
        '**************************************************************************************************
    End Sub

    ''' <summary>
    ''' The text changes only when frmDate.PickDate returns True.
    ''' </summary>
    Private Sub txtDateE_DoubleClick(sender As Object, e As System.EventArgs) Handles txtDateE.DoubleClick
        '**************************************************************************************************
        If frmDate.PickDate("", "") = True Then txtDateE.Text = frmDate.DatePicked
        '**************************************************************************************************
    End Sub

    ''' <summary>
    ''' An empty box is accepted. Text that IsDate rejects cancels validation, which keeps focus in
    ''' the box with its text selected.
    ''' </summary>
    Private Sub txtDateE_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDateE.Validating
        '**************************************************************************************************
        If txtDateE.Text.Trim = "" Then Exit Sub
        Dim vs As String
        vs = txtDateE.Text.Trim
        If IsDate(vs) = False Then
            lblMsg.Text = _T("日期格式不正確")
            txtDateE.SelectAll()
            e.Cancel = True
        End If
        '**************************************************************************************************
    End Sub

    Private Sub txtDateB_DoubleClick(sender As Object, e As System.EventArgs) Handles txtDateB.DoubleClick
        '**************************************************************************************************
        If frmDate.PickDate("", "") = True Then txtDateB.Text = frmDate.DatePicked
        '**************************************************************************************************
    End Sub

    Private Sub txtDateB_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDateB.Validating
        '**************************************************************************************************
        If txtDateB.Text.Trim = "" Then Exit Sub
        Dim vs As String
        vs = txtDateB.Text.Trim
        If IsDate(vs) = False Then
            lblMsg.Text = _T("日期格式不正確")
            txtDateB.SelectAll()
            e.Cancel = True
        End If
        '**************************************************************************************************
    End Sub

    Private Sub cmdPrint_A_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrint_A.Click
        Dim QStart As Date
        Dim QTotal As Decimal

        Dim msSQL As String
        Dim msTitle As String
        Dim objFit As FitsRS

        Dim mlBeginAdd As Integer
        Dim mlEndAdd As Integer
        Dim pPayRecvAmt As Decimal
        Dim liI As Integer

        On Error GoTo Form_Err
        ' A failed date check goes to Form_End, which also restores the cursor and button
        ' visibility.
        If CheckQryDate(False) = False Then GoTo Form_End
        Me.Cursor = Cursors.WaitCursor
        ' The button stays hidden while the report is built. DoEvents lets the screen repaint, and
        ' Form_End shows the button again after success or error.
        sender.Visible = False
        DoEvents

        '**************************************************
        Dim lFM As New frmView
        ' These ten titles fill columns 0 to 9. Payment columns start at mlBeginAdd, which is
        ' column 10.
        msTitle = _T("日期#客數#銷售總額#折價#折扣#營業淨額#預收#扣抵#溢收#結帳額")
        '****** Begin 檔案項列印 ****
        mlBeginAdd = 10 '開始新增付款列的起始Col
        '**************************************************
        lFM.lblTitle.Text = sender.Text

        ' The caption, store and header rows take rows 0 to 2, so daily rows start at row 3, where
        ' the sums below begin.
        With lFM.fgRpt
            .AddItem(vbTab & sender.Text)
            .AddItem(_T("店代號") & vbTab & gStoreID)
            .AddItem(msTitle.Replace("#", vbTab))
            .Item(.Rows - 1, mlBeginAdd) = _T("現金")

            '取得付款種類與數量
            msSQL = "Select * From xxCode Where CodeType = 'PayType' "
            msSQL = msSQL & " And Code <> ''  And Dscp <> ''  Order By Code "
            ' Each PayType row with a non-empty code and description adds one header column after
            ' column 10, and mlEndAdd ends as their count.
            objFit = goFC.Execute(msSQL, 0)
            mlEndAdd = 0
            Do While objFit.EOF = False
                mlEndAdd = mlEndAdd + 1

                .Item(.Rows - 1, mlBeginAdd + mlEndAdd) = objFit!Dscp
                objFit.MoveNext()
            Loop


            QStart = mdDateB
            Do While QStart <= mdDateE
                .AddItem(Format(QStart, gCalendar) & "(" & CWeekDay(QStart) & ")")

                Dim mcCustQty, mcMarkdown, mcNetAmt, mcItemAmt As Decimal
                Dim mcOverpaid, mcCheckAmt, mcOffset, mcDiscount, mcPrepaid, mcServAmt, mcCost As Decimal

                CalcDailySales(QStart, "", mcCheckAmt, mcItemAmt, mcServAmt, mcPrepaid, mcOffset, mcNetAmt, mcCustQty, mcCost, mcOverpaid, mcDiscount, mcMarkdown)
                ' The gross total adds discount and markdown back onto net sales: net 900,
                ' discount 30 and markdown 70 give 1000.
                QTotal = mcNetAmt + mcDiscount + mcMarkdown

                .Item(.Rows - 1, 1) = mcCustQty
                .Item(.Rows - 1, 2) = QTotal
                .Item(.Rows - 1, 3) = mcMarkdown

                .Item(.Rows - 1, 4) = mcDiscount
                .Item(.Rows - 1, 5) = mcNetAmt
                .Item(.Rows - 1, 6) = mcPrepaid
                .Item(.Rows - 1, 7) = mcOffset
                .Item(.Rows - 1, 8) = mcOverpaid
                .Item(.Rows - 1, 9) = mcCheckAmt

                '取結帳Amt
                If CalcPayTypeAmt(CStr(QStart), "", "", pPayRecvAmt) = False Then
                    .Item(.Rows - 1, mlBeginAdd) = 0
                Else
                    .Item(.Rows - 1, mlBeginAdd) = pPayRecvAmt
                End If

                ' The query is re-run for each day with the same ordering, so liI matches the
                ' header column given to that code.
                msSQL = "Select * From xxCode Where CodeType = 'PayType' "
                msSQL = msSQL & " And Code <> ''  And Dscp <> '' Order By Code "
                objFit = goFC.Execute(msSQL, 0)
                liI = 0
                Do While objFit.EOF = False
                    liI = liI + 1
                    '取結帳Amt
                    If CalcPayTypeAmt(CStr(QStart), "", objFit!Code, pPayRecvAmt) = False Then
                        .Item(.Rows - 1, mlBeginAdd + liI) = 0
                    Else
                        .Item(.Rows - 1, mlBeginAdd + liI) = pPayRecvAmt
                    End If
                    objFit.MoveNext()
                Loop
                ' The end date is inclusive. If the begin date is after the end date, no daily
                ' rows are added.
                QStart = QStart.AddDays(1)
            Loop


            '求和
            .AddItem(_T("合計"))
            ' Each range runs from row 3 to the totals row itself, which is still empty when
            ' summed, so it adds nothing.
            .Item(.Rows - 1, 1) = .Aggregate(AggregateEnum.Sum, 3, 1, .Rows - 1, 1)
            .Item(.Rows - 1, 2) = .Aggregate(AggregateEnum.Sum, 3, 2, .Rows - 1, 2)
            .Item(.Rows - 1, 3) = .Aggregate(AggregateEnum.Sum, 3, 3, .Rows - 1, 3)
            .Item(.Rows - 1, 4) = .Aggregate(AggregateEnum.Sum, 3, 4, .Rows - 1, 4)
            .Item(.Rows - 1, 5) = .Aggregate(AggregateEnum.Sum, 3, 5, .Rows - 1, 5)
            .Item(.Rows - 1, 6) = .Aggregate(AggregateEnum.Sum, 3, 6, .Rows - 1, 6)
            .Item(.Rows - 1, 7) = .Aggregate(AggregateEnum.Sum, 3, 7, .Rows - 1, 7)
            .Item(.Rows - 1, 8) = .Aggregate(AggregateEnum.Sum, 3, 8, .Rows - 1, 8)
            .Item(.Rows - 1, 9) = .Aggregate(AggregateEnum.Sum, 3, 9, .Rows - 1, 9)


            '這堥有多少付款數, 依順序也要求和.
            For liI = mlBeginAdd To mlBeginAdd + mlEndAdd
                .Item(.Rows - 1, liI) = .Aggregate(AggregateEnum.Sum, 3, liI, .Rows - 1, liI)
            Next

        End With
        '**************************************************
        Me.Cursor = Cursors.Arrow
        lFM.ShowForm(msMailTo)
Form_End:
        On Error Resume Next
        Me.Cursor = Cursors.Arrow
        sender.visible = True

        Exit Sub
Form_Err:
        ErrorProc("cmdPrint_A_Click")
        Resume Form_End
        Resume Next
        '**************************************************************************************************
    End Sub

    ''' <summary>
    ''' Errors from the registry write are ignored, so the checkbox change always stands.
    ''' </summary>
    Private Sub chkNoCalcByZero_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoCalcByZero.CheckedChanged
        '************************************************************************
        On Error Resume Next
        If chkNoCalcByZero.Checked Then
            SaveSetting("AP7", App.EXEName, "chkNoCalcByZero", "Y")
        Else
            SaveSetting("AP7", App.EXEName, "chkNoCalcByZero", "N")
        End If
        '************************************************************************
    End Sub

End Class

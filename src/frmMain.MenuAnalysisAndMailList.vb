' Builds a menu profit report that sorts items into four groups by sales share and unit profit,
' keeps the list of report mail recipients, and starts an Excel-based menu report. For the
' on-screen report, each menu item is costed by CalcItemCost and given a quantity sold by
' CalcItemSales, then staged as a row in fgMATmp. The staged rows are then sorted and copied into
' a new frmView grid, which is shown with the current msMailTo list. The add and delete mail
' buttons keep the fgMailList grid and the comma-separated msMailTo string in step, and save it to
' the ini key PARAM/MailTo. The Excel report first checks the registry for Excel, then stores its
' parameters with SaveSetting, and opens a fresh copy of a sample workbook.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ' 6A 利润ABC分析
    Private Sub cmdPrint_6A_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint_6A.Click
        ' On any error, ErrorProc reports it and control resumes at EventExit, which restores the
        ' cursor and shows the clicked button again.
        On Error GoTo EventErr
        Dim ldSalesAmt As Decimal
        Dim ldAvgProfit As Decimal
        Dim ldSumProfit As Decimal
        Dim ldProfit As Decimal
        Dim ldSalesQty As Decimal
        Dim ldSumSalesQty As Decimal
        Dim ldPrice As Decimal
        Dim ldCost As Decimal
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim ldTmp1 As Decimal
        Dim ldTmp2 As Decimal
        Dim ldCostRate As Decimal
        Dim ldSPRate As Decimal
        Dim adoTmp As FitsRS
        Dim lsItemName As String
        Dim liTypeNo As String
        Dim lsTmp As String
        Dim lsLine As String
        Dim lsSetting As String = ""
        Dim lsCostRate As String = ""
        Dim lsTypeName As String

        Dim C1Tmp As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Dim frm As frmView

        If CheckQryDate(False) = False Then GoTo EventExit
        ' Clears the staging grid down to its header row, so rows from an earlier run neither
        ' appear in the report nor trip the duplicate-name check below.
        fgMATmp.Rows = 1
        Me.Cursor = Cursors.WaitCursor
        sender.visible = False
        DoEvents()
        '要排除售價為零的產品
        vSQL = "select Typeno , KPType , ItemName , Price1 "
        vSQL = vSQL & " from MenuItem Where TypeNo < 1000 "
        vSQL = vSQL & " And Price1 > 0 "
        vSQL = vSQL & "Order by TypeNo , ItemNo "
        adoTmp = goFC.Execute(vSQL, 0)
        lsTmp = ""
        '--取出成本率參數
        lsCostRate = getIni("PARAM", "DefCostRate")
        ' A missing or non-positive setting becomes 30, and values above 100 are cut to 100. The
        ' rate is a percent of the selling price, used only for items with no material usage rows.
        ldCostRate = ValFS(lsCostRate)
        If ldCostRate <= 0 Then
            ldCostRate = 30
        End If
        If ldCostRate > 100 Then ldCostRate = 100
        '--取出銷售比調整率參數
        lsCostRate = getIni("PARAM", "SPRate")
        ' The same limits apply to this rate, but its default is 100. It is later divided among
        ' all listed items to set the sales-share threshold.
        ldSPRate = ValFS(lsCostRate)
        If ldSPRate <= 0 Then
            ldSPRate = 100
        End If
        If ldSPRate > 100 Then ldSPRate = 100
        '--------------------   
        ldSumProfit = 0
        ldSumSalesQty = 0
        fgMATmp.ColAlignment(3) = AlignmentSettings.flexAlignRightCenter
        fgMATmp.ColAlignment(4) = AlignmentSettings.flexAlignRightCenter
        fgMATmp.ColAlignment(5) = AlignmentSettings.flexAlignRightCenter
        fgMATmp.ColAlignment(6) = AlignmentSettings.flexAlignRightCenter
        fgMATmp.ColAlignment(7) = AlignmentSettings.flexAlignRightCenter
        Do Until adoTmp.EOF()
            liTypeNo = adoTmp.Field("TypeNo")
            lsItemName = adoTmp.Field("ItemName")
            lsTypeName = getTypeName(liTypeNo)
            lsTmp = adoTmp.Field("KPtype")
            ldPrice = adoTmp.Field("Price1")

            '--有重複才不加入
            If fgMATmp.FindRow(lsItemName, 1, 2, True) > 0 Then
                adoTmp.MoveNext()
                GoTo NextItem
            End If
            '新算法
            ldCost = CalcItemCost(lsItemName, ldPrice, ldCostRate)
            ldCost = Math.Round(ldCost, 0)
            ldProfit = ldPrice - ldCost
            ldProfit = Math.Round(ldProfit, 0)
            '--計算銷售量
            If CalcItemSales(lsItemName, txtDateB.Text, txtDateE.Text, ldSalesQty, ldSalesAmt) = False Then
                ldSalesQty = 0
            End If

            ' Unit profit is weighted by quantity sold, so the average below is quantity-weighted.
            ' For example, profits 20 and 40 with 300 and 100 sold give (6000+4000)/400 = 25.
            ldSumProfit = ldSumProfit + ldProfit * ldSalesQty
            ldSumSalesQty = ldSumSalesQty + ldSalesQty
            lsLine = ""
            lsLine = lsLine & lsTypeName & vbTab
            lsLine = lsLine & lsTmp & vbTab
            lsLine = lsLine & lsItemName & vbTab
            ' AddItem fills only the type, KP type and name columns from the tab-separated line.
            ' The numeric columns are set one by one, and the share column 7 is filled in the next
            ' loop.
            fgMATmp.AddItem(lsLine)
            fgMATmp(fgMATmp.Rows - 1, 3) = ldPrice      '售價
            fgMATmp(fgMATmp.Rows - 1, 4) = ldCost       '單品成本
            fgMATmp(fgMATmp.Rows - 1, 5) = ldSalesQty       '銷售量
            fgMATmp(fgMATmp.Rows - 1, 6) = ldProfit     '單品利潤
            adoTmp.MoveNext()
NextItem:
        Loop
        ' With no sales at all, the divisor becomes 1, so every share and the average profit come
        ' out as zero instead of raising a division by zero.
        If ldSumSalesQty = 0 Then ldSumSalesQty = 1
        For I = 1 To fgMATmp.Rows - 1
            ldSalesQty = fgMATmp(I, 5)  '銷售量
            ' Share of the total quantity sold in percent, to one decimal. For example, 250 of 1000
            ' gives 25.0.
            ldTmp1 = (ldSalesQty / ldSumSalesQty) * 100
            ldTmp1 = Math.Round(ldTmp1, 1)
            fgMATmp(I, 7) = ldTmp1      '銷售佔比
        Next I

        fgMATmp.Row = 0
        '--計算銷售佔比
        K = fgMATmp.Rows - 1
        ' With no products, the divisor becomes 1, as for the sales above, and the report is empty.
        If K = 0 Then K = 1
        ' The threshold is SPRate shared evenly among the items and rounded to two decimals. For
        ' example, SPRate 100 over 40 items gives 2.5, so an item needs a share above 2.5% to
        ' count as high-selling.
        ldTmp2 = Int((ldSPRate / K) * 100 + 0.5) / 100
        ' Int(x + 0.5) rounds the weighted average to the nearest whole unit. Items at or above it
        ' count as high-profit.
        ldAvgProfit = Int(ldSumProfit / ldSumSalesQty + 0.5)     '平均每品利潤
        '-----------------
        fgMATmp.Col = 7
        fgMATmp.Sort = SortSettings.flexSortNumericDescending
        Dim liRow0 As Integer
        Dim liRow1 As Integer
        Dim liRow2 As Integer
        Dim liRow3 As Integer
        ' Each group's row counter starts at 6 and is increased before use, so the first item of
        ' every group lands on row 7 and the groups fill downward on their own.
        liRow0 = 6
        liRow1 = 6
        liRow2 = 6
        liRow3 = 6
        Dim L As Integer
        Dim liC1Col0 As Integer
        Dim liC1Col1 As Integer
        Dim liC1Col2 As Integer
        Dim liC1Col3 As Integer
        ' Each group takes three columns (name, share, profit) starting at these offsets. The dog
        ' group's label sits at 6 and the problem group's at 9, which the branch below relies on.
        liC1Col0 = 0 '明星
        liC1Col1 = 3 '耕馬
        liC1Col2 = 6 '狗
        liC1Col3 = 9 '問題
        frm = New frmView
        frm.lblTitle.Text = sender.Text
        C1Tmp = frm.fgRpt
        C1Tmp.Cols = 15
        C1Tmp.AddItem(sender.Text)
        C1Tmp.AddItem(_T("店代號", "") & vbTab & gStoreID)
        C1Tmp.AddItem(_T("預設成本率:", "") & vbTab & _
                    ldCostRate & "%" & vbTab & "(參數:DefCostRate)")
        C1Tmp.AddItem(_T("銷售比調整率:", "") & vbTab & _
                    ldSPRate & "%" & vbTab & "(參數:SPRate)")
        lsLine = _T("平均銷售比:", "") & vbTab & _
                    ldTmp2 & "%"
        lsLine = lsLine & vbTab & _
                    _T("平均單品利潤:", "") & vbTab & ldAvgProfit
        C1Tmp.AddItem(lsLine)
        C1Tmp.AddItem(vbTab)
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col0) = _T("明星產品組", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col1) = _T("耕馬產品組", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col2) = _T("DOG產品組", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col3) = _T("問題產品組", "")
        C1Tmp.AddItem(vbTab)
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col0) = _T("品名", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col0 + 1) = _T("銷售佔比", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col0 + 2) = _T("利潤額", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col1) = _T("品名", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col1 + 1) = _T("銷售佔比", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col1 + 2) = _T("利潤額", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col2) = _T("品名", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col2 + 1) = _T("銷售佔比", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col2 + 2) = _T("利潤額", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col3) = _T("品名", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col3 + 1) = _T("銷售佔比", "")
        C1Tmp.Item(C1Tmp.Rows - 1, liC1Col3 + 2) = _T("利潤額", "")
        C1Tmp.FixedRows = 1
        C1Tmp.AutoSize(0, 15)

        ' Adds as many rows as the staging grid has, which is enough even if every item falls into
        ' one group.
        C1Tmp.Rows = C1Tmp.Rows + fgMATmp.Rows
        For I = 1 To fgMATmp.Rows - 1
            lsItemName = fgMATmp(I, 2) ' 品名
            ldTmp1 = fgMATmp(I, 7)  ' 銷售佔比
            ldProfit = fgMATmp(I, 6)  ' 單品利潤
            ' A share strictly above the threshold with profit at or above average goes to star,
            ' and with lower profit to plowhorse. Otherwise, a high-profit item goes to problem
            ' and the rest to dog. For example, with a threshold of 2.5 and an average of 50,
            ' share 4.0 and profit 30 goes to the plowhorse columns 3–5.
            If ldTmp1 > ldTmp2 Then '明星/耕馬
                If ldProfit >= ldAvgProfit Then
                    '明星
                    '--確定要不要換行
                    liRow0 = liRow0 + 1
                    L = liRow0
                    J = liC1Col0
                Else
                    '耕馬
                    '
                    liRow1 = liRow1 + 1
                    L = liRow1

                    J = liC1Col1
                End If
            Else
                If ldProfit >= ldAvgProfit Then
                    '問題
                    '--確定要不要換行
                    liRow3 = liRow3 + 1
                    L = liRow3
                    J = liC1Col3
                Else
                    'Dog
                    '--確定要不要換行
                    liRow2 = liRow2 + 1
                    L = liRow2
                    J = liC1Col2
                End If
            End If
            C1Tmp.Item(L, J) = lsItemName
            C1Tmp.Item(L, J + 1) = ldTmp1
            C1Tmp.Item(L, J + 2) = ldProfit
        Next I
        ' Colours the group title row across columns 0–11, and gives the star, plowhorse and
        ' problem columns their own background. The dog columns keep the default colour.
        C1Tmp.Cell(CellPropertySettings.flexcpBackColor, 5, 0, 5, 11) = Color.FromName("Aqua")
        C1Tmp.Cell(CellPropertySettings.flexcpBackColor, 6, liC1Col0, C1Tmp.Rows - 1, liC1Col0 + 2) = Color.FromName("Yellow")
        C1Tmp.Cell(CellPropertySettings.flexcpBackColor, 6, liC1Col1, C1Tmp.Rows - 1, liC1Col1 + 2) = Color.FromName("LightSkyBlue")
        C1Tmp.Cell(CellPropertySettings.flexcpBackColor, 6, liC1Col3, C1Tmp.Rows - 1, liC1Col3 + 2) = Color.FromName("LightPink")
        C1Tmp = Nothing
        Me.Cursor = Cursors.Arrow
        ' The viewer receives the current comma-separated recipient list.
        frm.ShowForm(msMailTo)
EventExit:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        sender.visible = True
        Exit Sub
EventErr:
        ErrorProc("cmdPrint_6A_Click")
        Resume EventExit
        Resume Next
    End Sub


    ''' <summary>
    ''' With material usage rows, the cost is the sum of UQty1 × MatPrice over all of them. For
    ''' example, 2 × 1.255 + 0.5 × 10 = 7.51. With no rows, the cost is price × rate / 100. On an
    ''' error, ErrorProc runs and the function returns the 0 assigned at the start.
    ''' </summary>
    Private Function CalcItemCost(ByVal psItemName As String, ByVal pdPrice As Decimal, ByVal pdCostRate As Decimal) As Decimal
        On Error GoTo EventErr
        Dim ldSum As Decimal
        Dim ldTmp As Decimal
        Dim adoTmp As FitsRS
        Dim lsMatName As String
        Dim lsTmp As String = ""
        Dim lsMatNo As String = ""
        Dim ldUQty As Decimal
        Dim ldMatPrice As Decimal

        CalcItemCost = 0
        vSQL = "select u.matname  , l.matunit , l.matno , u.uqty1 , l.matprice"
        vSQL = vSQL & " from matusage u left join matlist l on u.matname = l.matname"
        ' The item name passes through QuotStr before being joined into the SQL text.
        vSQL = vSQL & " where u.itemname = " & QuotStr(psItemName, False)
        vSQL = vSQL & " order by l.matno "
        adoTmp = goFC.Execute(vSQL, 0)
        If adoTmp.EOF = True Then
            ldTmp = (pdPrice * pdCostRate / 100)
            ' Int(x*100 + 0.5)/100 rounds half up to two decimals, for example 12.345 becomes
            ' 12.35.
            ldTmp = Int(ldTmp * 100 + 0.5) / 100 ' 四捨五入到小數2位
            CalcItemCost = ldTmp
        Else
            ldUQty = 0
            ldMatPrice = 0
            ldSum = 0
            Do Until adoTmp.EOF
                lsMatName = adoTmp.Field("MatName") & ""
                ldUQty = ValFS(adoTmp.Field("UQty1") & "")
                ldMatPrice = ValFS(adoTmp.Field("MatPrice") & "")
                ldTmp = ldUQty * ldMatPrice
                ldSum = ldSum + ldTmp
                adoTmp.MoveNext()
            Loop
            ldSum = Int(ldSum * 100 + 0.5) / 100 ' 四捨五入到小數2位
            CalcItemCost = ldSum
        End If
EventExit:
        On Error Resume Next
        Exit Function
EventErr:
        ErrorProc("CalcItemCost")
        Resume EventExit
        Resume Next
    End Function


    Private Sub cmdAddEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddEmail.Click
        On Error GoTo EventErr
        Dim lsTmp As String
        lsTmp = InputBox(_T("請輸入報表要傳送的郵箱地址", ""))
        ' Blank input adds nothing. Otherwise the entry is appended both to the grid and to
        ' msMailTo, and the list is saved to the ini file at once so it persists.
        If Trim(lsTmp) = "" Then Exit Sub
        fgMailList.AddItem(lsTmp)
        msMailTo = IIf(msMailTo = "", lsTmp, msMailTo & "," & lsTmp)
        putIni("PARAM", "MailTo", msMailTo)
EventExit:
        On Error Resume Next
        Exit Sub
EventErr:
        ErrorProc("cmdAddEmail_Click")
        Resume EventExit
        Resume Next
    End Sub


    Private Sub cmdDelEMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelEMail.Click
        On Error GoTo EventErr
        Dim I As Integer
        Dim lsTmp As String
        I = fgMailList.Row
        ' Row 0 is the header, so a selected row below 1 means nothing to delete.
        If I < 1 Then Exit Sub
        fgMailList.RemoveItem(I)
        ' Rather than editing msMailTo, the string is rebuilt from every remaining grid row in
        ' order, which keeps the two in step. An emptied list saves an empty value.
        If fgMailList.Rows <= 1 Then
            lsTmp = ""
            GoTo SaveData
        End If
        lsTmp = ""
        For I = 1 To fgMailList.Rows - 1
            If I = 1 Then
                lsTmp = fgMailList(I, 0)
            Else
                lsTmp = lsTmp & "," & fgMailList(I, 0)
            End If
        Next I
SaveData:
        msMailTo = lsTmp
        putIni("PARAM", "MailTo", msMailTo)
EventExit:
        On Error Resume Next
        Exit Sub
EventErr:
        ErrorProc("cmdDelEmail_Click")
        Resume EventExit
        Resume Next
    End Sub

    Private Function IsExcelInstalled() As Boolean
        On Error GoTo EventErr
        Dim bRes As Boolean
        Dim regKey As RegistryKey

        IsExcelInstalled = False
        ' Looks for the Excel.Application key under HKEY_CLASSES_ROOT. When the key is absent,
        ' regKey is Nothing and the Close call raises an error. The handler logs it with ErrorSave
        ' and the function returns the False set at the start.
        regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Excel.Application")
        bRes = Not (regKey Is Nothing)
        regKey.Close()
        IsExcelInstalled = bRes
EventExit:
        On Error Resume Next
        Exit Function
EventErr:
        ErrorSave("IsExcelInstalled", "")
        Resume EventExit
        Resume Next
    End Function


    Private Sub cmdPrint_6G_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint_6G.Click
        On Error GoTo EventErr
        Dim ldCostRate As Decimal
        Dim ldSPRate As Decimal
        Dim lsFname As String
        Dim lsRptFname As String
        Dim lsTmp As String = ""
        Dim lsCostRate As String = ""

        If IsExcelInstalled() = False Then
            lsTmp = _T("本程序需安裝MS Excel才能執行", "")
            frmMsg.ShowMsg(lsTmp, "", False)
            GoTo EventExit
        End If
        ' Unlike the Excel check, a failed date check leaves by Exit Sub, skipping EventExit.
        If CheckQryDate(False) = False Then Exit Sub
        '--取出成本率參數
        lsCostRate = getIni("PARAM", "DefCostRate")
        ldCostRate = ValFS(lsCostRate)
        If ldCostRate <= 0 Then
            ldCostRate = 30
        End If
        If ldCostRate > 100 Then ldCostRate = 100
        '--取出銷售比調整率參數
        lsCostRate = getIni("PARAM", "SPRate")
        ldSPRate = ValFS(lsCostRate)
        If ldSPRate <= 0 Then
            ldSPRate = 100
        End If
        If ldSPRate > 100 Then ldSPRate = 100

        '--儲存查詢的開始/結束日期
        SaveSetting("AP7", "BISTORE", "DefCostRate", ldCostRate)
        SaveSetting("AP7", "BISTORE", "SPRate", ldSPRate)
        SaveSetting("AP7", "BISTORE", "DateB", txtDateB.Text)
        SaveSetting("AP7", "BISTORE", "DateE", txtDateE.Text)
        SaveSetting("AP7", "BISTORE", "CntStr", gCntStr)
        SaveSetting("AP7", "BISTORE", "TITLE", sender.Text)
        SaveSetting("AP7", "BISTORE", "STOREID", gStoreID)


        lsFname = App.Path & "\BIMENU_SAMPLE.xls"
        lsRptFname = App.Path & "\BIMENU.xls"
        ' The earlier report is deleted first, because File.Copy without the overwrite flag fails
        ' when the target file already exists. Each run therefore starts from a fresh copy of the
        ' sample workbook.
        If FileExists(lsRptFname) = True Then
            System.IO.File.Delete(lsRptFname)
        End If
        System.IO.File.Copy(lsFname, lsRptFname)

        ' StartDoc opens the newly copied workbook.
        StartDoc(lsRptFname, 1)
EventExit:
        On Error Resume Next
        Exit Sub
EventErr:
        ErrorProc("cmdPrint_6G_Click")
        Resume EventExit
        Resume Next
    End Sub

End Class

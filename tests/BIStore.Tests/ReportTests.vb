Imports System.IO
Imports BIStore
Imports C1.Win.C1FlexGrid.Classic
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Public Class ReportTests
    ''' <summary>Two menu types, four priced or free items in two departments, a set meal (type 1000), and order lines of 2026-11-02..04.</summary>
    Private Shared Sub SeedMenu()
        ' 牛肉麵 has lines on 11-02, 11-03 and 11-04, so a range ending 11-03 leaves out the 750 of
        ' 11-04. 雞肉飯's only line has an empty check number. 冰水 is free. 套餐 under type 1000 has no
        ' orders.
        Sql("insert into menutype (rno, typeno, typename) values (1, 10, '主餐'), (2, 20, '飲料')",
            "insert into menuitem values (10, 1, '牛肉麵', 150, 'K1'), (10, 2, '雞肉飯', 80, 'K1'), (20, 1, '紅茶', 30, 'K2'), (20, 2, '冰水', 0, 'K2'), (1000, 1, '套餐', 200, 'K1')",
            "insert into xxcode values ('KPTYPE', 'K1', '廚房'), ('KPTYPE', 'K2', '吧台')",
            "insert into orderi values ('2026-11-02', '2026-11-02', '12:00:00', '牛肉麵', 2, 300, 150, 'C1'), ('2026-11-02', '2026-11-02', '18:30:00', '牛肉麵', 1, 150, 150, 'C2'), " &
            "('2026-11-03', '2026-11-03', '13:00:00', '牛肉麵', 1, 150, 150, 'C3'), ('2026-11-02', '2026-11-02', '12:00:00', '紅茶', 3, 90, 30, 'C1'), " &
            "('2026-11-02', '2026-11-02', '12:00:00', '雞肉飯', 1, 80, 80, ''), ('2026-11-02', '2026-11-02', '12:00:00', '冰水', 2, 0, 0, 'C1'), ('2026-11-04', '2026-11-04', '12:00:00', '牛肉麵', 5, 750, 150, 'C4')")
    End Sub

    ''' <summary>Three time slots (one past midnight) and checks at their edges on 2026-11-02/03.</summary>
    Private Shared Sub SeedChecks()
        ' C2 at 14:00:30 lies just past lunch's end, C5 at 01:15 falls in the late slot past
        ' midnight, and C6 at 14:01 on 11-03 falls in no slot.
        Sql("insert into rpttimeset values (1, '午餐', '11:00', '14:00'), (2, '晚餐', '17:00', '21:00'), (3, '宵夜', '22:00', '02:00')",
            "insert into m_check (opdate, checkno, checktime, custtotal, orderamt) values ('2026-11-02', 'C1', '12:30:00', 2, 500), ('2026-11-02', 'C2', '14:00:30', 1, 300), " &
            "('2026-11-02', 'C3', '18:00:00', 4, 800), ('2026-11-02', 'C4', '23:30:00', 1, 200), ('2026-11-02', 'C5', '01:15:00', 1, 100), ('2026-11-03', 'C6', '14:01:00', 3, 999)")
    End Sub

    ''' <summary>October (a Saturday and a Monday) and November (2026-11-02, plus a deleted check) of checks, tables and invoices.</summary>
    Private Shared Sub SeedMonths()
        ' Checks C1 and C2 fall in October and C3 in November. Only C4, marked X in ocheck, is
        ' deleted. Of the invoices, one on 11-05 is marked X and one on 11-05 lies outside the
        ' query range but inside November.
        Sql("insert into m_check (opdate, checkno, custtotal, orderamt) values ('2026-10-10', 'C1', 4, 1000), ('2026-10-12', 'C2', 2, 600), ('2026-11-02', 'C3', 9, 2000)",
            "insert into orderh values ('2026-10-10', 'C1'), ('2026-10-12', 'C2'), ('2026-11-02', 'C3'), ('2026-11-02', 'C4')",
            "insert into ocheck (opdate, checkno, delmark) values ('2026-10-10', 'C1', ''), ('2026-10-12', 'C2', ''), ('2026-11-02', 'C3', ''), ('2026-11-02', 'C4', 'X')",
            "insert into invoice values ('2026-10-10', ''), ('2026-10-12', ''), ('2026-11-02', ''), ('2026-11-02', ''), ('2026-11-05', ''), ('2026-11-05', 'X')")
    End Sub

    ''' <summary>The main window with the dates set and the named tab page open (a button on a hidden page does not click).</summary>
    Private Shared Function OpenMain(ByVal psDateB As String, ByVal psDateE As String, Optional ByVal psPage As String = "pagReport") As frmMain
        Dim f = ShowMain()
        f.txtDateB.Text = psDateB : f.txtDateE.Text = psDateE
        ' First throws when no page has that name, so a misspelled page fails the test here.
        f.tabPage.SelectedTab = f.tabPage.TabPages.First(Function(p) p.Name = psPage)
        Return f
    End Function

    ''' <summary>The grid of the report that the button opens, read through TestEnv.Report.</summary>
    Private Shared Function Rpt(ByVal pButton As Button) As C1FlexGridClassic
        Dim g As C1FlexGridClassic = Nothing
        ' g stays Nothing when the button opens no report, which the date-check test relies on.
        NoError(Sub() g = Report(pButton))
        Return g
    End Function

    ''' <summary>Row r, columns 0 to n - 1, joined by "|"; a number as the .xls shows it.</summary>
    Private Shared Function Line(ByVal g As C1FlexGridClassic, ByVal r As Integer, ByVal n As Integer) As String
        ' A Nothing cell becomes "". Numbers go through Double so that a Decimal such as 600.00
        ' reads "600", as the saved sheet shows it.
        Return String.Join("|", Enumerable.Range(0, n).Select(Function(c) If(g(r, c) Is Nothing OrElse TypeOf g(r, c) Is String, g(r, c) & "", CDbl(g(r, c)).ToString())))
    End Function

    ''' <summary>Runs the program from TestDir (its INI and FilePath) with one unattended job and returns the sheet it saved.</summary>
    Private Shared Function RunJob(ByVal psJob As String, ByVal psFile As String) As ISheet
        RunUnattended(psJob)
        ' Fails with the file name when the job ended without saving.
        Assert.True(File.Exists(Path.Combine(TestDir, psFile)), psFile & " not saved")
        Using lStream = File.OpenRead(Path.Combine(TestDir, psFile))
            Return New HSSFWorkbook(lStream).GetSheetAt(0)
        End Using
    End Function

    ''' <summary>Row r of the saved sheet, columns 0 to n - 1, joined by "|".</summary>
    Private Shared Function XlsRow(ByVal s As ISheet, ByVal r As Integer, ByVal piCols As Integer) As String
        ' A missing row or cell reads "", so short rows still give n fields.
        Return String.Join("|", Enumerable.Range(0, piCols).Select(Function(c) If(s.GetRow(r)?.GetCell(c)?.ToString(), "")))
    End Function

    <Fact>
    Public Sub DailySummary_ColumnsFromChecksAndPayments()
        Reset()
        ' The payment with an empty type is counted as cash. The two PayType codes add 信用卡 and 禮券
        ' columns.
        Sql("insert into xxcode values ('PayType', '1', '信用卡'), ('PayType', '2', '禮券')",
            "insert into m_check (opdate, checkno, checktime, custtotal, checkamt, orderamt, discount, markdown, prepaid, offsetamt, overpaid) values ('2026-11-02', 'C1', '12:00:00', 3, 1100, 920, 30, 50, 5, 6, 7)",
            "insert into m_pay values ('2026-11-02', 'C1', '', 600), ('2026-11-02', 'C1', '2', 500)")
        Dim f = ShowMain()
        f.txtDateB.Text = "2026-11-01" : f.txtDateE.Text = "2026-11-02"
        Dim g = Report(f.cmdPrint_A)
        Assert.NotNull(g)
        ' Four heading rows, one day row and one total row. 11-01 has no checks and gets no row.
        Assert.Equal(6, g.Rows)
        Assert.Equal("2026-11-02(一)", g(4, 0))
        ' Row 4 reads: guests 3, sales 1000 (= 920 net + 50 + 30), 50 from markdown, 30 from
        ' discount, net 920, prepaid 5, offset 6, overpaid 7, check amount 1100, cash 600, 信用卡 0
        ' and 禮券 500.
        Assert.Equal({3D, 1000D, 50D, 30D, 920D, 5D, 6D, 7D, 1100D, 600D, 0D, 500D}, Enumerable.Range(1, 12).Select(Function(c) CDec(g(4, c))).ToArray())
        Assert.Equal(1000D, CDec(g(5, 2)))
        f.Close()
    End Sub

    <Fact>
    Public Sub ReportWindow_SaveExcelThroughDialogThenClose()
        Reset()
        SeedChecks()
        Dim f = OpenMain("2026-11-02", "2026-11-02")
        Dim lsFile = Path.Combine(TestDir, "saved.xls")
        Dim lbClosed As Boolean
        WithForm(Of frmView)(Sub() f.cmdPrint_A.PerformClick(),
                             Sub(v)
                                 ' The user types a file name in Mono's save dialog and presses its Save button.
                                 Dim lDialog As FileDialog = v.SaveFileDialog1
                                 ' The dialog's name box and Save button are private fields of
                                 ' Mono's FileDialog, so they are read by reflection.
                                 Dim lFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                                 ' A WinForms timer ticks on the UI thread while the modal
                                 ' dialog's message loop runs. It waits until the name box is
                                 ' visible and then stops itself, so it fills the dialog only
                                 ' once.
                                 Dim lTimer As New Timer With {.Interval = 200}
                                 AddHandler lTimer.Tick, Sub()
                                                             Dim lName As ComboBox = GetType(FileDialog).GetField("fileNameComboBox", lFlags).GetValue(lDialog)
                                                             If lName Is Nothing OrElse Not lName.Visible Then Exit Sub
                                                             lTimer.Stop()
                                                             lName.Text = lsFile
                                                             CType(GetType(FileDialog).GetField("openSaveButton", lFlags).GetValue(lDialog), Button).PerformClick()
                                                         End Sub
                                 lTimer.Start()
                                 ' Returns only after the dialog has closed, so the timer has done
                                 ' its work by the time the message is checked.
                                 v.cmdSaveExcel.PerformClick()
                                 lTimer.Stop()
                                 Assert.Equal("已存檔:" & lsFile, v.lblMsg.Text)
                                 v.cmdExit.PerformClick()
                                 lbClosed = Not v.Visible
                             End Sub)
        Assert.True(lbClosed)
        ' Closing the report window must enable the main window again.
        Assert.True(f.Enabled, "main window left disabled after 關閉")
        Using lStream = File.OpenRead(lsFile)
            Dim s = New HSSFWorkbook(lStream).GetSheetAt(0)
            ' In SeedChecks, 11-02 has 2 + 1 + 4 + 1 + 1 = 9 guests and 500 + 300 + 800 + 200 +
            ' 100 = 1900 in sales.
            Assert.Equal("2026-11-02(一)|9|1900", XlsRow(s, 3, 3))
        End Using
        f.Close()
    End Sub

    <Fact>
    Public Sub ItemsByDay_RankedByAmountWithDayColumnsAndTotals()
        Reset()
        SeedMenu()
        Dim f = OpenMain("2026-11-02", "2026-11-03")
        Dim g = Rpt(f.cmdPrint_B)
        ' Rows are ranked by amount. 牛肉麵's 450 on 11-02 is 300 + 150, and its 11-04 line lies
        ' outside the range.
        Assert.Equal(8, g.Rows)
        Assert.Equal("品名|銷售金額|數量|11-02(一)|11-03(二)|合計", Line(g, 2, 6))
        Assert.Equal("牛肉麵|600|4|450|150|600", Line(g, 3, 6))
        Assert.Equal("紅茶|90|3|90|0|90", Line(g, 4, 6))
        Assert.Equal("雞肉飯|80|1|80|0|80", Line(g, 5, 6))
        Assert.Equal("冰水|0|2|0|0|0", Line(g, 6, 6))
        Assert.Equal("合計|770|10|620|150|770", Line(g, 7, 6))
        f.Close()
    End Sub

    ''' <summary>
    ''' Lunch holds 800 = C1 500 + C2 300, so 14:00:30 still counts as 14:00. C5 at 01:15 adds 100
    ''' to C4's 200 in the late slot. C6 at 14:01 on 11-03 fits no slot, so that day is all 0.
    ''' </summary>
    <Fact>
    Public Sub TimeSlotsByDay_NetSalesPerSlotIncludingPastMidnight()
        Reset()
        SeedChecks()
        Dim f = OpenMain("2026-11-02", "2026-11-03")
        Dim g = Rpt(f.cmdPrint_C)
        Assert.Equal(6, g.Rows)
        Assert.Equal("時段|午餐(11:00-14:00)|晚餐(17:00-21:00)|宵夜(22:00-02:00)|合計", Line(g, 2, 5))
        Assert.Equal("2026-11-02(一)|800|800|300|1900", Line(g, 3, 5))
        Assert.Equal("2026-11-03(二)|0|0|0|0", Line(g, 4, 5))
        Assert.Equal("合計|800|800|300|1900", Line(g, 5, 5))
        f.Close()
    End Sub

    <Fact>
    Public Sub ItemsByMonth_WholeMonthsOfTheRange()
        Reset()
        SeedMenu()
        Sql("insert into orderi values ('2026-10-20', '2026-10-20', '12:00:00', '紅茶', 10, 300, 30, 'C9')")
        Dim f = OpenMain("2026-10-15", "2026-11-03")
        ' The range 10-15..11-03 covers both whole months. 11-04's 牛肉麵 line therefore counts: 600
        ' + 750 = 1350 and qty 4 + 5 = 9. 紅茶 adds October's 300 to November's 90.
        Dim g = Rpt(f.cmdPrint_D)
        Assert.Equal(8, g.Rows)
        Assert.Equal("品名|銷售金額|數量|10月|11月|合計", Line(g, 2, 6))
        Assert.Equal("牛肉麵|1350|9|0|1350|1350", Line(g, 3, 6))
        Assert.Equal("紅茶|390|13|300|90|390", Line(g, 4, 6))
        Assert.Equal("合計|1820|25|300|1520|1820", Line(g, 7, 6))
        f.Close()
    End Sub

    <Fact>
    Public Sub TablesByMonth_FiguresAndGrowthRates()
        Reset()
        SeedMonths()
        Dim f = OpenMain("2026-10-15", "2026-11-03")
        Dim g = Rpt(f.cmdPrint_E)
        Assert.Equal(5, g.Rows)
        ' Each figure is followed by its growth over the previous month, which stays blank for the
        ' first month. The third figure is sales per the second figure, and the last is guests per
        ' the second: 6 / 2 = 3.
        Assert.Equal("10月|1600||6||2||800||2||3|", Line(g, 3, 13))
        ' Growth is (this − previous) / previous, e.g. 2000 against 1600 gives 25%. The fifth
        ' figure 3 counts November's invoices not marked X, including the one on 11-05.
        Assert.Equal("11月|2000|25%|9|50%|1|-50%|2000|150%|3|50%|9|200%", Line(g, 4, 13))
        f.Close()
    End Sub

    <Fact>
    Public Sub RevenueByMonth_PerGuestPerBillAndGrowthRates()
        Reset()
        SeedMonths()
        Dim f = OpenMain("2026-10-15", "2026-11-03")
        Dim g = Rpt(f.cmdPrint_F)
        Assert.Equal(5, g.Rows)
        Assert.Equal("10月|1600||6||266.67||2||800|", Line(g, 3, 11))
        ' Per guest is 1600 / 6 = 266.67 and 2000 / 9 = 222.22, a growth of −16.67%. Per bill is
        ' 1600 / 2 = 800 and 2000 / 1 = 2000.
        Assert.Equal("11月|2000|25%|9|50%|222.22|-16.67%|1|-50%|2000|150%", Line(g, 4, 11))
        ' A mistyped day in Holiday.txt fails the block's query: each block stops there with one message and no figures.
        Dim lsHoliday = Path.Combine(Application.StartupPath, "Holiday.txt"), liMsgs = 0
        ' The date 2026/11/31 does not exist. The file is written to Application.StartupPath
        ' because that is where the in-process program reads it.
        File.WriteAllText(lsHoliday, "2026/11/31" & vbCrLf)
        Dim lTimer As New Timer With {.Interval = 100}
        ' Closes each visible message window as it appears so the report run is not held by them,
        ' and counts the closed windows.
        AddHandler lTimer.Tick, Sub()
                                    For Each lMsg In Application.OpenForms.OfType(Of frmMsg).Where(Function(m) m.Visible).ToList
                                        liMsgs += 1 : lMsg.Close()
                                    Next
                                End Sub
        lTimer.Start()
        Try
            g = Report(f.cmdPrint_F)
        Finally
            ' The file is deleted even if the report throws, so later tests see no holidays.
            lTimer.Stop() : File.Delete(lsHoliday)
        End Try
        ' One message for each of the holiday and weekday blocks.
        Assert.Equal(2, liMsgs)
        Assert.Equal({"10月|||", "平日", "10月|||"}, {Line(g, 8, 4), g(10, 0), Line(g, 12, 4)})
        f.Close()
    End Sub

    <Fact>
    Public Sub EachItemByDay_TypeNameOnFirstItemOfEachType()
        Reset()
        SeedMenu()
        Dim f = OpenMain("2026-11-02", "2026-11-03", "pagMenuItem")
        Dim g = Rpt(f.cmdPrint_1A)
        Assert.Equal(8, g.Rows)
        ' Items follow their type and item number. The type name shows only on the first item of
        ' each type.
        Assert.Equal("主餐|牛肉麵|600|4|450|150", Line(g, 3, 6))
        ' 雞肉飯's only order line has an empty check number and is not counted here, so the total is
        ' 690 and qty 9, against 770 and 10 in cmdPrint_B.
        Assert.Equal("|雞肉飯|0|0|0|0", Line(g, 4, 6))
        Assert.Equal("飲料|紅茶|90|3|90|0", Line(g, 5, 6))
        Assert.Equal("|冰水|0|2|0|0", Line(g, 6, 6))
        Assert.Equal("|合計|690|9|540|150", Line(g, 7, 6))
        f.Close()
    End Sub

    <Fact>
    Public Sub OneItemByTimeSlot_ItemChosenInMenuItemList()
        Reset()
        SeedMenu()
        Sql("insert into rpttimeset values (1, '午餐', '11:00', '14:00'), (2, '晚餐', '17:00', '21:00')")
        Dim f = OpenMain("2026-11-02", "2026-11-03", "pagMenuItem")
        Dim lView As frmView = Nothing
        ' The first button opens fmMenuItem. Choosing 牛肉麵 there and pressing OK opens the frmView
        ' that is returned.
        NoError(Sub() lView = WithForm(Of frmView)(
            Sub() WithForm(Of fmMenuItem)(Sub() f.cmdPrint_1B.PerformClick(),
                                          Sub(m)
                                              m.lvItem.Items.Cast(Of ListViewItem).First(Function(x) x.SubItems(1).Text = "牛肉麵").Selected = True
                                              m.cmdOK.PerformClick()
                                          End Sub)))
        Dim g = lView.fgRpt
        Assert.Equal("牛肉麵", lView.lblTitle.Text)
        Assert.Equal(6, g.Rows)
        Assert.Equal("|統計單品:|牛肉麵", Line(g, 0, 3))
        ' Slots follow the order line's own time: 12:00 (300) is lunch and 18:30 (150) is dinner
        ' on 11-02. 13:00 (150) is lunch on 11-03.
        Assert.Equal("2026-11-02(一)|300|150|450", Line(g, 3, 4))
        Assert.Equal("2026-11-03(二)|150|0|150", Line(g, 4, 4))
        Assert.Equal("合計|450|150|600", Line(g, 5, 4))
        f.Close()
    End Sub

    <Fact>
    Public Sub MenuMargins_RecipeOrCostRateAndShares()
        ' CostRate=40 sets the cost used when an item has no recipe.
        Reset("CostRate=40")
        SeedMenu()
        Sql("insert into matlist values ('M1', '牛肉', 'kg', 200), ('M2', '麵', 'kg', 10)",
            "insert into matusage values ('牛肉麵', '牛肉', 0.2), ('牛肉麵', '麵', 0.5)",
            "insert into ocheck values ('2026-11-02', 'C1', '', 3), ('2026-11-02', 'C2', '', 2), ('2026-11-03', 'C3', 'X', 5)")
        Dim f = OpenMain("2026-11-02", "2026-11-03", "pagMenuItem")
        Dim g = Rpt(f.cmdPrint1_C)
        Assert.Equal({"2", "2", "5"}, {g(2, 2), g(3, 2), g(4, 2)})
        ' 牛肉麵: recipe cost 0.2 x 200 + 0.5 x 10; 雞肉飯: 40% of its price; 4 sold over 2 tables, 2 checks, 5 guests, 2 days.
        Assert.Equal("主餐|1|牛肉麵|150|45.00|105.00|4.0|420.00|80.46%|70%|600.0|77.92%|2000|2000|800|88.24%|2", Line(g, 6, 17))
        ' 雞肉飯 costs 40% × 80 = 32, which leaves 48. Its one unit counts here despite the empty
        ' check number.
        Assert.Equal("主餐|2|雞肉飯|80|32.00|48.00|1.0|48.00", Line(g, 7, 8))
        ' The subtotal adds 420 + 48 = 468 profit on 600 + 80 = 680 sales. 468 / 522 = 89.66% of
        ' all profit, and 468 / 680 = 68.82%.
        Assert.Equal("|小計|||||5.0|468.00|89.66%|68.82%|680.0|88.31%", Line(g, 8, 12))
        ' 紅茶 adds 3 × (30 − 12) = 54, giving 522. Quantity 8 = 4 + 1 + 3 leaves out 冰水's 2, while
        ' sales 770 include it. 522 / 770 = 67.79%.
        Assert.Equal("|總計|||||8.0|522.00|100%|67.79%|770.0|100%", Line(g, 11, 12))
        ' RowData "T" marks the subtotal row. A later block lists the type names from row 15 on.
        Assert.Equal({"T", "主餐", "飲料"}, {g.RowData(8), g(15, 2), g(16, 2)})
        f.Close()
    End Sub

    <Fact>
    Public Sub MenuTypes_SelectedTypesWithSubtotals()
        Reset()
        SeedMenu()
        Sql("insert into menutype (rno, typeno, typename) values (3, 30, '甜點')")
        Dim f = OpenMain("2026-11-02", "2026-11-03", "pagMenuType")
        ' Rows 1 to 3 of fgType select 主餐, 飲料 and the added 甜點.
        f.fgType.IsSelected(1) = True : f.fgType.IsSelected(2) = True : f.fgType.IsSelected(3) = True
        Dim g = Rpt(f.cmdPrint_2A)
        Assert.Equal(11, g.Rows)
        ' 甜點 has no items: its subtotal is 0.
        Assert.Equal({"主餐|牛肉麵|600|4|450|150", "|雞肉飯|0|0|0|0", "|類別合計|600|4|450|150", "飲料|紅茶|90|3|90|0", "|冰水|0|2|0|0", "|類別合計|90|5|90|0", "|類別合計|0|0|0|0", "|合計|690|9|540|150"},
                     Enumerable.Range(3, 8).Select(Function(r) Line(g, r, 6)).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub Departments_SelectedDepartmentWithSubtotal()
        Reset()
        SeedMenu()
        Dim f = OpenMain("2026-11-02", "2026-11-03", "pagKPType")
        ' Rows 2 and 3 of fgKPType select 吧台 and 其它.
        f.fgKPType.IsSelected(2) = True : f.fgKPType.IsSelected(3) = True
        Dim g = Rpt(f.cmdPrint_3A)
        Assert.Equal(8, g.Rows)
        ' 其它 (no department) has no items: its subtotal is 0.
        Assert.Equal({"吧台|冰水|0|2|0|0", "|紅茶|90|3|90|0", "|部門合計|90|5|90|0", "|部門合計|0|0|0|0", "|合計|90|5|90|0"}, Enumerable.Range(3, 5).Select(Function(r) Line(g, r, 6)).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub MenuABC_CostsSharesAndAverages()
        Reset()
        SeedMenu()
        Sql("insert into matlist values ('M1', '牛肉', 'kg', 200), ('M2', '麵', 'kg', 10)",
            "insert into matusage values ('牛肉麵', '牛肉', 0.2), ('牛肉麵', '麵', 0.5)")
        Dim f = OpenMain("2026-11-02", "2026-11-03", "pagMenuAna")
        Dim g = Rpt(f.cmdPrint_6A)
        ' Priced items under type 1000 only; cost from the recipe, else DefCostRate (30%); share of the quantity sold.
        Assert.Equal({"主餐|K1|牛肉麵|150|45|4|105|57.1", "飲料|K2|紅茶|30|9|3|21|42.9", "主餐|K1|雞肉飯|80|24|0|56|0"}, Enumerable.Range(1, 3).Select(Function(r) Line(f.fgMATmp, r, 8)).ToArray())
        Assert.Equal("預設成本率:|30%|(參數:DefCostRate)", Line(g, 2, 3))
        ' Average share 100 / 3 = 33.33%. Average profit is weighted by quantity: (105 × 4 + 21 ×
        ' 3 + 56 × 0) / 7 = 69.
        Assert.Equal("平均銷售比:|33.33%|平均單品利潤:|69", Line(g, 4, 4))
        ' Each group fills three columns per item: name, share and profit.
        Assert.Equal("牛肉麵|57.1|105|紅茶|42.9|21|雞肉飯|0|56", Line(g, 7, 9))
        f.Close()
    End Sub

    <Fact>
    Public Sub Unattended_SavesDailySummaryToFilePathAndEnds()
        Reset()
        Sql("insert into xxcode values ('PayType', '1', '信用卡')",
            "insert into m_check (opdate, checkno, checktime, custtotal, checkamt, orderamt, discount, markdown) values ('2026-11-02', 'C1', '12:00:00', 3, 1000, 920, 30, 50)",
            "insert into m_pay values ('2026-11-02', 'C1', '', 400), ('2026-11-02', 'C1', '1', 600)")
        Dim s = RunJob("cmdPrint_A#2026-11-01#2026-11-02#A#N#daily.xls#", "daily.xls")
        Assert.Equal("|營業日報表", XlsRow(s, 0, 2))
        Assert.Equal("日期|客數|銷售總額|折價|折扣|營業淨額|預收|扣抵|溢收|結帳額|現金|信用卡", XlsRow(s, 2, 12))
        ' The day's 1000 in sales equals 920 + 50 + 30. The empty-type 400 goes to cash and type 1
        ' to 信用卡.
        Assert.Equal("2026-11-02(一)|3|1000|50|30|920|0|0|0|1000|400|600", XlsRow(s, 4, 12))
        Assert.Equal("合計|3|1000|50|30|920|0|0|0|1000|400|600", XlsRow(s, 5, 12))
    End Sub

    ' ---- The rules the reports rest on ----

    <Fact>
    Public Sub CalcDailySales_OutputsInColumnOrderSummedForTheDay()
        Reset()
        ' The columns are positional. C3 lies on 11-03 and stays out of the 11-02 sums.
        Sql("insert into m_check values ('2026-11-02', 'C1', '12:00:00', 7, 1, 2, 3, 4, 5, 6, 8, 9, 10, 11), ('2026-11-02', 'C2', '13:00:00', 70, 10, 20, 30, 40, 50, 60, 80, 90, 100, 110), " &
            "('2026-11-03', 'C3', '12:00:00', 700, 100, 200, 300, 400, 500, 600, 800, 900, 1000, 1100)")
        ' Each amount column holds its output's place (customers 7th): the day's outputs read 1 to 11, times 11.
        Dim v(10) As Decimal
        ' Every output is 1 + 10 times its place, e.g. the 7th output: 7 + 70 = 77.
        Assert.True(CalcDailySales(#11/2/2026#, "", v(0), v(1), v(2), v(3), v(4), v(5), v(6), v(7), v(8), v(9), v(10)))
        Assert.Equal({11D, 22D, 33D, 44D, 55D, 66D, 77D, 88D, 99D, 110D, 121D}, v)
    End Sub

    <Fact>
    Public Sub HolidayFile_SplitsMonthsIntoHolidayAndWeekdayBlocks()
        Reset()
        SeedMonths()
        ' Holiday.txt is read from App.Path, the program's folder (under xunit the runner's own), so the program runs from TestDir.
        File.WriteAllText(Path.Combine(TestDir, "Holiday.txt"), "2026-11-02" & vbCrLf & "2026-10-13" & vbCrLf)
        Dim s = RunJob("cmdPrint_E#2026-10-15#2026-11-03#A#N#e.xls#", "e.xls")
        Assert.Equal({"假日", "平日"}, {XlsRow(s, 6, 1), XlsRow(s, 11, 1)})
        Assert.Equal("10月|1000||4||1||1000||1||4|", XlsRow(s, 8, 13))
        ' Compared with the holiday 10-10 (1000, 4 guests): 2000 is +100% and 9 guests is +125%.
        ' The two invoices of 11-02 against one gives +100%.
        Assert.Equal("11月|2000|100%|9|125%|1|0%|2000|100%|2|100%|9|125%", XlsRow(s, 9, 13))
        Assert.Equal("10月|600||2||1||600||1||2|", XlsRow(s, 13, 13))
        ' November has no weekday checks, so every figure falls by 100%. A ratio over 0 stays
        ' blank. The one unmarked invoice of 11-05, a weekday, remains.
        Assert.Equal("11月|0|-100%|0|-100%|0|-100%||-100%|1|0%||-100%", XlsRow(s, 14, 13))
        s = RunJob("cmdPrint_F#2026-10-15#2026-11-03#A#N#f.xls#", "f.xls")
        ' Per guest is 2000 / 9 = 222.22 against 1000 / 4 = 250, which is −11.11%.
        Assert.Equal("11月|2000|100%|9|125%|222.22|-11.11%|1|0%|2000|100%", XlsRow(s, 9, 11))
        Assert.Equal("11月|0|-100%|0|-100%||-100%|0|-100%||-100%", XlsRow(s, 14, 11))
    End Sub

    <Fact>
    Public Sub MenuABC_GroupThresholdsAreShareAboveSPRatePerItemAndProfitAtLeastAverage()
        Reset()
        putIni("DefCostRate", "50") : putIni("SPRate", "50")
        ' At 50% cost the profits are A 60, B 40, C 100 and D 20. A sold 5, B 2, C 1 and D none, 8
        ' units in all.
        Sql("insert into menuitem values (10, 1, 'A', 120, ''), (10, 2, 'B', 80, ''), (10, 3, 'C', 200, ''), (10, 4, 'D', 40, '')",
            "insert into orderi values ('2026-11-02', '2026-11-02', '12:00:00', 'A', 5, 600, 120, 'C1'), ('2026-11-02', '2026-11-02', '12:00:00', 'B', 2, 160, 80, 'C1'), ('2026-11-02', '2026-11-02', '12:00:00', 'C', 1, 200, 200, 'C1')")
        Dim f = OpenMain("2026-11-02", "2026-11-02", "pagMenuAna")
        Dim g = Rpt(f.cmdPrint_6A)
        ' Threshold share is SPRate over the item count: 50% / 4 = 12.5%. Average profit is (60 ×
        ' 5 + 40 × 2 + 100 × 1) / 8 = 60.
        Assert.Equal("平均銷售比:|12.5%|平均單品利潤:|60", Line(g, 4, 4))
        ' A: share 62.5 and profit = average: star; B: high share, low profit: cash cow; C: share = threshold: problem; D: dog.
        Assert.Equal({"A", "B", "D", "C"}, {g(7, 0), g(7, 3), g(7, 6), g(7, 9)})
        f.Close()
    End Sub

    <Fact>
    Public Sub ZeroPriceOption_LeavesOutFreeItemsAndLines()
        Reset()
        SeedMenu()
        Dim f = OpenMain("2026-11-02", "2026-11-03")
        ' Unchecked, 冰水 (price 0) has its rows in the job tests above; the choice is saved for the next start, so it is undone.
        f.chkNoCalcByZero.Checked = True
        Try
            Dim g = Rpt(f.cmdPrint_B)
            ' With free items left out, 冰水 drops from the ranking and the quantity falls from 10
            ' to 8.
            Assert.Equal({"牛肉麵", "紅茶", "雞肉飯", "合計|770|8|620|150|770"}, {g(3, 0), g(4, 0), g(5, 0), Line(g, 6, 6)})
            f.tabPage.SelectedTab = f.pagMenuItem
            g = Rpt(f.cmdPrint_1A)
            ' cmdPrint_1A lies on pagMenuItem. Without 冰水 its total quantity is 4 + 0 + 3 = 7.
            Assert.Equal({"牛肉麵", "雞肉飯", "紅茶", "|合計|690|7|540|150"}, {g(3, 1), g(4, 1), g(5, 1), Line(g, 6, 6)})
        Finally
            f.chkNoCalcByZero.Checked = False
        End Try
        f.Close()
    End Sub

    <Fact>
    Public Sub QuantityOption_RanksAndFillsDaysByQuantityOrCustomers()
        Reset()
        SeedMenu()
        SeedChecks()
        Dim f = OpenMain("2026-11-02", "2026-11-03")
        f.optQty.Checked = True
        Dim g = Rpt(f.cmdPrint_B)
        Assert.Equal("[統計數量]", g(0, 10))
        ' The day and month columns count the free 冰水 as its quantity column does.
        Assert.Equal({"牛肉麵|600|4|3|1|4", "紅茶|90|3|3|0|3", "冰水|0|2|2|0|2", "雞肉飯|80|1|1|0|1", "合計|770|10|9|1|10"}, Enumerable.Range(3, 5).Select(Function(r) Line(g, r, 6)).ToArray())
        Assert.Equal("冰水|0|2|2|2", Line(Rpt(f.cmdPrint_D), 5, 5))
        g = Rpt(f.cmdPrint_C)
        Assert.Equal("[統計客數]", g(0, 10))
        ' Customers per slot on 11-02: lunch 2 + 1 = 3, dinner 4, late 1 + 1 = 2, total 9.
        Assert.Equal("2026-11-02(一)|3|4|2|9", Line(g, 3, 5))
        f.Close()
    End Sub

    <Fact>
    Public Sub CheckQryDate_MessageAndNoReport()
        Reset()
        Dim f = OpenMain("", "2026-11-03")
        ' Each case holds a start date, an end date and the message expected. 2026-02-30 is not a
        ' date.
        For Each lTry In {New String() {"", "2026-11-03", "請輸入查詢起日"}, New String() {"2026-02-30", "2026-11-03", "查詢起日格式錯誤"},
                           New String() {"2026-11-01", "11/3/x", "查詢迄日格式錯誤"}, New String() {"2026-11-04", "2026-11-03", "查詢迄日晚於查詢起日"}}
            f.txtDateB.Text = lTry(0) : f.txtDateE.Text = lTry(1)
            ' No grid is made for any of the bad inputs.
            Assert.Null(Rpt(f.cmdPrint_B))
            Assert.Equal(lTry(2), f.lblMsg.Text)
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub NothingSelected_TypeAndDepartmentReportsSaySo()
        Reset()
        SeedMenu()
        Dim f = OpenMain("2026-11-02", "2026-11-03", "pagMenuType")
        Dim lsMsg As String = ""
        ' With nothing selected, the report returns Nothing and a message window opens. Its text
        ' is read while it is open.
        Assert.NotNull(WithForm(Of frmMsg)(Sub() Assert.Null(Report(f.cmdPrint_2A)), Sub(m) lsMsg = m.lblMsg.Text))
        Assert.Equal("請先選擇要分析的類別", lsMsg)
        f.tabPage.SelectedTab = f.pagKPType
        Assert.NotNull(WithForm(Of frmMsg)(Sub() Assert.Null(Report(f.cmdPrint_3A)), Sub(m) lsMsg = m.lblMsg.Text))
        Assert.Equal("請先選擇要分析的部門", lsMsg)
        f.Close()
    End Sub
End Class

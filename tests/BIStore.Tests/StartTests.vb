Imports BIStore

Public Class StartTests
    ''' <summary>
    ''' MyApplication_Startup is private and is not raised by the test host, so it is invoked by
    ''' reflection.
    ''' </summary>
    Private Shared Sub RunStartup()
        GetType(Global.BIStore.My.MyApplication).GetMethod("MyApplication_Startup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MyApp, {Nothing, Nothing})
    End Sub

    <Fact>
    Public Sub OneStore_MainWindowShowsStoreListsDatesAndMail()
        ' The empty entry between the two addresses must not become a row.
        Reset("MailTo=a@x.example,,b@y.example")
        ' menutype rows are inserted with rno and typeno in opposite orders, and a PayType row
        ' sits beside the KPTYPE rows.
        Sql("insert into menutype (rno, typeno, typename) values (1, 20, '主餐'), (2, 10, '飲料')",
            "insert into xxcode values ('KPTYPE', 'K2', '吧台'), ('KPTYPE', 'K1', '廚房'), ('PayType', '1', '信用卡')")
        ' Clearing goFC makes the check below show that startup opens the store connection itself.
        goFC = Nothing
        RunStartup()
        Assert.True(goFC.IsOpen)
        Dim f = ShowMain()
        Assert.Equal(3, f.fgType.Rows)
        ' Row 1 holds type 10 even though its rno is 2, so the list follows typeno.
        Assert.Equal("10", f.fgType(1, 1) & "")
        Assert.Equal("飲料", f.fgType(1, 2))
        ' The two KPTYPE codes are sorted by code and followed by 其它, while the PayType row is
        ' left out.
        Assert.Equal(4, f.fgKPType.Rows)
        Assert.Equal("廚房", f.fgKPType(1, 1))
        Assert.Equal("其它", f.fgKPType(3, 1))
        ' The dates start at the first of the current month and end today.
        Assert.Equal(New Date(Today.Year, Today.Month, 1).ToString("yyyy-MM-dd"), f.txtDateB.Text)
        Assert.Equal(Today.ToString("yyyy-MM-dd"), f.txtDateE.Text)
        Assert.Equal(3, f.fgMailList.Rows)
        Assert.Equal("b@y.example", f.fgMailList(2, 0))
        ' In one-store mode the tab at index 4 is hidden.
        Assert.False(f.tabPage.TabPages(4).TabVisible)
        f.Close()
    End Sub

    <Fact>
    Public Sub SeveralStores_StoreListFromBHQAndFirstStoreOpened()
        Reset("BHQCntStr=" & DbBHQ)
        Sql("insert into menutype (rno, typeno, typename) values (1, 10, '飲料')")
        Dim lBHQ As New FitsConnection(DbBHQ)
        lBHQ.Execute("delete from store")
        ' Rows are inserted out of order, and row X has an empty database and flag '0'.
        lBHQ.Execute("insert into store values ('B', 'T02', '1', 2), ('A', 'T01', '1', 1), ('X', '', '0', 0)")
        RunStartup()
        ' X is left out of StoreList; the lowest last column, A, is opened first.
        Assert.Equal("A", gStoreID)
        Assert.Equal(2, MyApp.StoreList.Count)
        Dim f = ShowMain()
        Assert.Equal(1, f.fgType.Rows - 1)
        ' Rows 1 and 2 hold A then B.
        Assert.Equal(3, f.fgStore.Rows)
        Assert.Equal("B", f.fgStore(2, 0))
        Assert.Equal("A", f.lblProgID.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub NoIniBesideProgram_SaysSoAndEnds()
        Reset()
        ' Without the INI beside the program, startup shows a box with an OK button and ends.
        IO.File.Delete(IO.Path.Combine(TestDir, "BIStore.ini"))
        Dim lsBefore = XWindows("OK")
        Dim lProgram = StartProgram()
        Assert.True(ClickNewWindow("OK", lsBefore))
        Assert.True(lProgram.WaitForExit(20000))
        ' The program ends before it writes its log.
        Assert.False(IO.File.Exists(IO.Path.Combine(TestDir, "BIStore.log")))
    End Sub

    <Fact>
    Public Sub StoreDatabaseUnreachable_SaysSoAndEnds()
        Reset()
        ' GCNT names a database that does not exist on the server.
        IO.File.WriteAllText(IO.Path.Combine(TestDir, "BIStore.ini"), "[PARAM]" & vbLf & "GCNT=" & DbT01.Replace("DATABASE=T01", "DATABASE=NOSUCHSTORE") & vbLf)
        Dim lsBefore = XWindows("確定")
        Dim lProgram = StartProgram()
        Assert.True(ClickNewWindow("確定", lsBefore))
        Assert.True(lProgram.WaitForExit(20000))
        ' The log names that database and never reaches Init OK.
        Dim lsLog = IO.File.ReadAllText(IO.Path.Combine(TestDir, "BIStore.log"))
        Assert.Contains("NOSUCHSTORE", lsLog)
        Assert.DoesNotContain("Init OK", lsLog)
    End Sub
End Class

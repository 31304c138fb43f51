''' <summary>
''' Sales figures from the store database. m_check holds one row per check with one amount
''' column per output; m_pay holds the payments of each check.
''' </summary>
Public Module bmBK3
    Private Const msSumCols As String = "sum(checkamt), sum(itemamt), sum(servamt), sum(prepaid), sum(offsetamt), sum(orderamt), sum(custtotal), sum(cost), sum(overpaid), sum(discount), sum(markdown), count(*)"

    ''' <summary>
    ''' The day's totals: checkout amount, item amount, service charge, prepaid, offset, net sales,
    ''' customers, cost, overpaid, discount and markdown. The store is always the open one.
    ''' </summary>
    Public Function CalcDailySales(ByVal pdDate As Date, ByVal psStore As String, ByRef pdCheckAmt As Decimal, ByRef pdItemAmt As Decimal,
                                   ByRef pdServAmt As Decimal, ByRef pdPrepaid As Decimal, ByRef pdOffset As Decimal, ByRef pdNetAmt As Decimal,
                                   ByRef pdCustQty As Decimal, ByRef pdCost As Decimal, ByRef pdOverpaid As Decimal, ByRef pdDiscount As Decimal,
                                   ByRef pdMarkdown As Decimal) As Boolean
        Dim lrs As FitsRS = goFC.Query("select " & msSumCols & " from m_check where opdate = ?", pdDate.Date)
        pdCheckAmt = ValFS(lrs(0)) : pdItemAmt = ValFS(lrs(1)) : pdServAmt = ValFS(lrs(2)) : pdPrepaid = ValFS(lrs(3))
        pdOffset = ValFS(lrs(4)) : pdNetAmt = ValFS(lrs(5)) : pdCustQty = ValFS(lrs(6)) : pdCost = ValFS(lrs(7))
        pdOverpaid = ValFS(lrs(8)) : pdDiscount = ValFS(lrs(9)) : pdMarkdown = ValFS(lrs(10))
        Return True
    End Function

    ''' <summary>
    ''' The same sums for the checks whose checktime falls in the slot; a slot whose start is later
    ''' than its end runs past midnight. The last three outputs are net sales, customers and the
    ''' number of checks.
    ''' </summary>
    Public Function CalcTimeSales(ByVal pdDate As Date, ByVal psTimeB As String, ByVal psTimeE As String, ByRef pdCheckAmt As Decimal,
                                  ByRef pdItemAmt As Decimal, ByRef pdServAmt As Decimal, ByRef pdPrepaid As Decimal, ByRef pdOffset As Decimal,
                                  ByRef pdCost As Decimal, ByRef pdNetAmt As Decimal, ByRef pdCustQty As Decimal, ByRef pdChecks As Decimal) As Boolean
        Dim lsSQL As String = "select " & msSumCols & " from m_check where opdate = ? and (checktime >= ? " & If(psTimeB > psTimeE, "or", "and") & " checktime <= ?)"
        Dim lrs As FitsRS = goFC.Query(lsSQL, pdDate.Date, psTimeB & ":00", psTimeE & ":59")
        pdCheckAmt = ValFS(lrs(0)) : pdItemAmt = ValFS(lrs(1)) : pdServAmt = ValFS(lrs(2)) : pdPrepaid = ValFS(lrs(3))
        pdOffset = ValFS(lrs(4)) : pdNetAmt = ValFS(lrs(5)) : pdCustQty = ValFS(lrs(6)) : pdCost = ValFS(lrs(7))
        pdChecks = ValFS(lrs(11))
        Return True
    End Function

    ''' <summary>The day's payments of one pay type; pay type "" is cash.</summary>
    Public Function CalcPayTypeAmt(ByVal pvDate As Object, ByVal psStore As String, ByVal psPayType As String, ByRef pdAmt As Decimal) As Boolean
        Dim lrs As FitsRS = goFC.Query("select sum(payamt) from m_pay where opdate = ? and paytype = ?", CVDate(pvDate).Date, psPayType & "")
        pdAmt = ValFS(lrs(0))
        Return True
    End Function

    Public Function getTypeName(ByVal pvTypeNo As Object) As String
        Dim lrs As FitsRS = goFC.Query("select typename from menutype where typeno = ?", CInt(ValFS(pvTypeNo)))
        If lrs.EOF Then Return ""
        Return lrs(0) & ""
    End Function

    ''' <summary>Runs once the store connection is open.</summary>
    Public Sub initBK3()
        If gStoreID = "" Then gStoreID = goFC.Param("StoreID", "")
        gCustName = goFC.Param("CustName", "")
    End Sub
End Module

''' <summary>The ledger that F5-F8 build, read from gdtbMain.</summary>
Public Class LedgerTests

    <Fact>
    Public Sub Ledger_WithItemLinesAndStoreTotals()
        subFreshSettings()
        RunProgram(Ranges("100", "200", "2026/11/01", "2026/11/30"),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)), ReadReport(New List(Of String)))
        ' TYPE 0 is a carry-forward, 1 an item line and 2 a slip total; blank KUBNNM or JANNM
        ' leave double spaces.
        Dim rows As List(Of String) = LedgerRows()
        ' carry-forward: everything before 11/01 (sale 5,000 less payment 3,000; store 2 sale 1,500)
        Assert.Contains("1 100 0 0 0 0   0 0 0 2000", rows)
        Assert.Contains("2 100 0 0 0 0   0 0 0 1500", rows)
        ' Store 99999 gathers both stores: 2,000 + 1,500 = 3,500.
        Assert.Contains("99999 100 0 0 0 0   0 0 0 3500", rows)
        ' A customer with nothing before the range still gets a zero carry-forward row.
        Assert.Contains("1 200 0 0 0 0   0 0 0 0", rows)
        ' slips: sale, return, payment named from its kind
        Assert.Contains("1 100 2 20261103 1101 1 売上  8000 0 0 0", rows)
        Assert.Contains("1 100 2 20261110 1102 2 返品  0 1000 0 0", rows)
        ' Slip rows keep ZAN at 0 here while the CSV shows a running balance, so the balance is
        ' worked out at output.
        Assert.Contains("1 100 2 20261115 1103 32 振込入金  0 0 4000 0", rows)
        Assert.Contains("99999 200 2 20261130 1106 31 現金入金  0 0 2000 0", rows)
        ' item lines: product name, department name without a product, unknown product
        Assert.Contains("1 100 1 20261103 1101 0  りんごジュース 5000 0 0 0", rows)
        Assert.Contains("1 100 1 20261103 1101 0  日用品 3000 0 0 0", rows)
        Assert.Contains("1 100 1 20261125 1104 0  商品未登録 2000 0 0 0", rows)
        Assert.Contains("99999 100 1 20261112 2101 0  フェイスタオル 2500 0 0 0", rows)
        ' 5 opening rows, 14 slip totals, 12 item lines: each store and customer once, and again under 99999
        Assert.Equal({5, 12, 14}, {"0", "1", "2"}.Select(Function(strType) rows.Where(Function(r) r.Split(" "c)(2) = strType).Count))
        Assert.Equal("1 100 0", rows(0).Substring(0, 7))
    End Sub

    <Fact>
    Public Sub ClosingDayMode_TakesEachClosingCustomersPeriod()
        subFreshSettings()
        RunProgram(Ranges("0", "9999999999999", "0", "99999999", "2026/11", "20", blnItemTenpo:=True, blnAllTenpo:=False, blnItem:=False),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)), ReadReport(New List(Of String)))
        Assert.Equal(1, gKyaku_Max)
        Assert.Equal(100L, gKyaku_Item(0).lngKyaku)
        ' The period runs from the day after October's 20th to November's 20th.
        Assert.Equal(20261021, gKyaku_Item(0).intSime_DateS)
        Assert.Equal(20261120, gKyaku_Item(0).intSime_DateE)
        Dim rows As List(Of String) = LedgerRows()
        ' The 3,000 payment of 10/25 now falls inside the period, so the carry-forward is 5,000;
        ' slip 1104 of 11/25 lies after the 20th, and unticked boxes leave out item rows and store
        ' 99999.
        Assert.Equal({"1 100 0 0 0 0   0 0 0 5000", "1 100 2 20261025 1002 31 現金入金  0 0 3000 0", "1 100 2 20261103 1101 1 売上  8000 0 0 0",
                      "1 100 2 20261110 1102 2 返品  0 1000 0 0", "1 100 2 20261115 1103 32 振込入金  0 0 4000 0",
                      "2 100 0 0 0 0   0 0 0 1500", "2 100 2 20261112 2101 1 売上  2500 0 0 0"}, rows)
    End Sub

    <Fact>
    Public Sub ClosingDay99AndASecondSlot_TakeTheMonthAndTheDaysAfterTheFirstSlot()
        subFreshSettings()
        Dim intPeriods As New List(Of Integer)
        RunProgram(Ranges("0", "9999999999999", "0", "99999999", "2026/11", "99", blnAllTenpo:=False),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)), ReadReport(New List(Of String)),
                   Act(Sub() intPeriods.AddRange({CInt(gKyaku_Item(0).lngKyaku), gKyaku_Item(0).intSime_DateS, gKyaku_Item(0).intSime_DateE})),
                   Act(Sub() gFrmプリント範囲.txtレポートFrom.Text = "25"),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)), ReadReport(New List(Of String)),
                   Act(Sub() intPeriods.AddRange({CInt(gKyaku_Item(0).lngKyaku), gKyaku_Item(0).intSime_DateS, gKyaku_Item(0).intSime_DateE})))
        ' Customer 200 gets the calendar month; customer 300 starts on 11/11, the day after its
        ' earlier closing slot, not after October 25.
        Assert.Equal({200, 20261101, 20261130, 300, 20261111, 20261125}, intPeriods)
    End Sub

    <Fact>
    Public Sub CancelledStepOfTheFirstCustomer_StopsTheRunWithNoOutput()
        subFreshSettings()
        Dim intShown As Integer = 0
        RunProgram(Ranges("100", "200", "2026/11/01", "2026/11/30"),
                   Act(Sub() AddHandler gFrm買掛売掛明細.FormClosed, Sub()
                                                                      intShown += 1
                                                                      If intShown = 1 Then gFrm買掛売掛明細.gblnCancel = True
                                                                  End Sub),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)), CloseMessage(), CloseMessage())
        ' The cancel first raises the error message, and then the run ends with no records.
        Assert.Equal({"エラーが発生しましたので、処理を中止してください。", "該当レコードがありません。"}, Messages)
        ' The form closed only once, so the second customer was never reached.
        Assert.Equal(1, intShown)
        Assert.Equal(0, gdtbMain.Rows.Count)
    End Sub

    <Fact>
    Public Sub NoCustomerInRangeOrNoStoreTicked_BuildsNothing()
        subFreshSettings()
        Dim strMsg As String = Nothing
        ' No customer lies in 500-600, and with no SaveAs step F8 must stop before any save
        ' dialog; the second run unticks both store boxes.
        RunProgram(Ranges("500", "600", "2026/11/01", "2026/11/30"),
                   Act(Sub() Program.gFrmプリント範囲_Out(8)),
                   Act(Sub() Assert.Equal(0, gdtbMain.Rows.Count)),
                   Ranges("100", "200", "2026/11/01", "2026/11/30", blnItemTenpo:=False, blnAllTenpo:=False),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)),
                   Act(Sub() strMsg = gFrmプリント範囲.CntFP.mcntFPstrMsg))
        Assert.Equal("プリント店舗を選択してください。", strMsg)
        Assert.Equal(0, gdtbMain.Rows.Count)
    End Sub

End Class

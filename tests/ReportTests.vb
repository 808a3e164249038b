''' <summary>F5 表示, F6 即印字 and F7 ＰＤＦ through the report RptMT0904_Out and the report form.</summary>
Public Class ReportTests

    <Fact>
    Public Sub Display_ShowsOneGroupPerStoreAndCustomerWithRunningBalance()
        ' Each test starts from fresh settings so that a print number, staff or printer saved by
        ' an earlier test cannot change what is asserted here.
        subFreshSettings()
        Dim lstPages As New List(Of String)
        RunProgram(Ranges("100", "200", "2026/11/01", "2026/11/30"),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)), ReadReport(lstPages))
        ' Each store-and-customer group gets one page. Store 1 has customers 100 and 200, store 2
        ' has one page, and the 店舗合計 section repeats both customers.
        Assert.Equal(5, lstPages.Count)
        Dim strFirst As String = lstPages(0)
        ' The balance runs from 前残 2,000 through each slip: +8,000 = 10,000, −1,000 return =
        ' 9,000, −4,000 payment = 5,000, +2,000 = 7,000. The 合計 line sums each column: 10,000
        ' sales, 1,000 returns and 4,000 payments.
        For Each strText As String In {"売 掛 元 帳", "MT0904", "Ver 1.0.0.0", "SEQ:|1|1|/|5|頁", "店舗コード: |0|～|99999", "基準日付|2026/11/01|～|2026/11/30",
                                        "得意先:     |100|～|200", "伝票日付|伝票番号|取引区分|明細部（商・部）|売掛売上|売掛返品|売掛入金|残高|備考",
                                        "店舗|1|本店|得意先|100|山田商店",
                                        "<<　前残　>>|2,000", "りんごジュース|5,000|日用品|3,000",
                                        "2026/11/03|1101|1|売上|伝票計|8,000|0|0|10,000", "2026/11/10|1102|2|返品|伝票計|0|1,000|0|9,000|破損",
                                        "2026/11/15|1103|32|振込入金|伝票計|0|0|4,000|5,000", "2026/11/25|1104|1|売上|伝票計|2,000|0|0|7,000",
                                        "合　計|10,000|1,000|4,000"}
            Assert.Contains(strText, strFirst)
        Next
        Assert.Contains("鈴木商事", lstPages(1))
        Assert.Contains("店舗|2|駅前店|", lstPages(2))
        ' The store-total group merges both stores in date order: 3,500 + 8,000 − 1,000 + 2,500 =
        ' 13,000 at slip 2101. This shows that store 1's slips of 11/03 and 11/10 are counted
        ' before the 11/12 slip.
        Assert.Contains("店舗|店舗合計|得意先|100|山田商店", lstPages(3))
        Assert.Contains("<<　前残　>>|3,500", lstPages(3))
        Assert.Contains("2026/11/12|2101|1|売上|伝票計|2,500|0|0|13,000", lstPages(3))
        Assert.Contains("店舗|店舗合計|得意先|200|鈴木商事", lstPages(4))
        ' SEQ numbers pages within this output, so the second page reads 2 of 5.
        Assert.Contains("SEQ:|1|2|/|5|頁", lstPages(1))
    End Sub

    <Fact>
    Public Sub Display_ConditionsShowTheClosingDayAndNoClosingCustomerShowsMessage15()
        subFreshSettings()
        Dim lstPages As New List(Of String)
        Dim strMsg As String = Nothing
        RunProgram(Ranges("0", "9999999999999", "0", "99999999", "2026/11", "20", blnAllTenpo:=False),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)), ReadReport(lstPages),
                   Act(Sub() gFrmプリント範囲.txtレポートFrom.Text = "15"),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)), CloseMessage(),
                   Act(Sub() strMsg = gFrmプリント範囲.CntFP.mcntFPstrMsg))
        ' no customer closes on the 15th
        Assert.Equal({"該当レコードがありません。"}, Messages)
        Assert.Equal("該当レコードがありません。", strMsg)
        ' The closing day given in Ranges appears among the printed conditions.
        Assert.Contains("|締日|20|", lstPages(0))
        ' 5,000 − 3,000 = 2,000. An October slip appears for month 2026/11, so the month and
        ' closing day, not the calendar month, bound the rows.
        Assert.Contains("<<　前残　>>|5,000|2026/10/25|1002|31|現金入金|伝票計|0|0|3,000|2,000|10月分", lstPages(0))
        ' When the range is a month and closing day, the 基準日付 range line is left out of the
        ' conditions.
        Assert.DoesNotContain("基準日付", lstPages(0))
    End Sub

    <Fact>
    Public Sub Print_SendsEveryPageWholeAndLandscapeAndCountsTheSequence()
        subFreshSettings()
        Dim strOut As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Directory.CreateDirectory(strOut)
        ' The start time is one second early so that a file whose timestamp is rounded down still
        ' counts as this run's.
        Dim dtmStart As Date = Date.Now.AddSeconds(-1)
        Dim intSeq As Integer
        RunProgram(Ranges("100", "200", "2026/11/01", "2026/11/30"),
                   Act(Sub() Program.gFrmプリント範囲_Out(6)), Act(Sub() intSeq = gobjCommDB.mintPrintSEQ_999))
        ' After one print from fresh settings the sequence is 1, and the same number is saved as
        ' XmlPrintNo, which is checked at the end.
        Assert.Equal(1, intSeq)
        ' cups-pdf writes each job as a PDF file into $HOME/PDF
        Dim strJob As String = ""
        Dim swWait As Stopwatch = Stopwatch.StartNew
        ' A job counts as complete only once it ends with %%EOF. A file still being written fails
        ' that check, so the loop polls every half second for up to 30 seconds.
        Do Until strJob.TrimEnd.EndsWith("%%EOF") OrElse swWait.Elapsed.TotalSeconds > 30
            Threading.Thread.Sleep(500)
            Dim strFile As String = Directory.GetFiles(strOut).Where(Function(strName) File.GetLastWriteTime(strName) >= dtmStart).
                                    OrderBy(Function(strName) File.GetLastWriteTime(strName)).LastOrDefault
            ' ISO-8859-1 maps every byte to exactly one character, so binary streams survive
            ' decoding and the text markers can still be searched.
            If strFile IsNot Nothing Then strJob = Text.Encoding.GetEncoding("ISO-8859-1").GetString(File.ReadAllBytes(strFile))
        Loop
        Assert.True(strJob.TrimEnd.EndsWith("%%EOF"), "no job reached the printer")
        ' five pages, none turned, each wider than high
        Dim mtcBoxes = Text.RegularExpressions.Regex.Matches(strJob, "/MediaBox \[0 0 ([\d.]+) ([\d.]+)\]")
        ' The job has one MediaBox per page, so five matches means five pages.
        Assert.Equal(5, mtcBoxes.Count)
        ' Width (group 1) must exceed height (group 2) on every page.
        Assert.All(mtcBoxes.Cast(Of Text.RegularExpressions.Match), Sub(mtc) Assert.True(CDbl(mtc.Groups(1).Value) > CDbl(mtc.Groups(2).Value)))
        Assert.DoesNotContain("/Rotate 90", strJob)
        Assert.Contains("<XmlPrintNo>1</XmlPrintNo>", File.ReadAllText(SettingsFile, Text.Encoding.GetEncoding("Shift_JIS")))
    End Sub

    <Fact>
    Public Sub Pdf_WritesTheChosenFileOrStopsWithMessage23()
        subFreshSettings()
        Dim strFile As String = Path.Combine(Path.GetTempPath, "mt0904_test.pdf")
        ' File.Delete does not throw when the file is absent. Removing any earlier file makes the
        ' %PDF check prove that this run wrote it.
        File.Delete(strFile)
        Dim strMsg As String = Nothing
        RunProgram(Ranges("100", "200", "2026/11/01", "2026/11/30"),
                   Act(Sub() Program.gFrmプリント範囲_Out(7)), SaveAs(strFile),
                   Act(Sub() Program.gFrmプリント範囲_Out(7)), SaveAs(Nothing),
                   Act(Sub() strMsg = gFrmプリント範囲.CntFP.mcntFPstrMsg))
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(File.ReadAllBytes(strFile), 0, 4))
        ' The second export's save dialog is cancelled, which stops the export and leaves this
        ' footer message.
        Assert.Equal("ＰＤＦ書出しを中止しました。", strMsg)
    End Sub

End Class

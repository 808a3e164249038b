''' <summary>F8 ＣＳＶ through the save dialog and the line writer of clsCommDB.</summary>
Public Class CsvTests

    ''' <summary>
    ''' Shift_JIS matches the encoding the CSV writer and the settings file use, so the Japanese
    ''' text reads back unchanged.
    ''' </summary>
    Private Shared ReadOnly mShift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    <Fact>
    Public Sub Csv_WritesHeaderOpeningSlipsAndStoreTotals()
        subFreshSettings()
        Dim strFile As String = Path.Combine(Path.GetTempPath, "mt0904_test.csv")
        ' Removing an old file keeps the save dialog from asking to overwrite, a prompt that no
        ' step answers.
        File.Delete(strFile)
        Dim strSeen As New List(Of String)
        Dim strMsg As String = Nothing
        ' The dialog step records the starting folder and default name while the dialog is still
        ' open, and the screen message is read only after it closes.
        RunProgram(Ranges("100", "200", "2026/11/01", "2026/11/30"),
                   Act(Sub() Program.gFrmプリント範囲_Out(8)),
                   SaveAs(strFile, Sub(frm) strSeen.AddRange({gobjCommDB.mstrCSV_Write_Path, gobjCommDB.mstrCSV_Write_Name})),
                   Act(Sub() strMsg = gFrmプリント範囲.CntFP.mcntFPstrMsg))
        Assert.Equal({"/tmp", "売掛元帳_MT0904.csv"}, strSeen)
        Assert.Equal("ＣＳＶ書出しが完了しました。", strMsg)
        Dim strLines() As String = File.ReadAllLines(strFile, mShift_JIS)
        Assert.Equal("売掛元帳(MT0904)", strLines(0))
        Assert.Equal("店舗,店舗名称,得意先,得意先名称,,伝票日付,伝票番号,取引区分,,明細名（商・部）,売掛売上,売掛返品,売掛入金,残高,備考", strLines(1))
        Assert.Equal(15, strLines(1).Split(","c).Length)
        ' The balance starts from the 2,000 carry-forward: the 8,000 sale gives 10,000, the 1,000
        ' return 9,000 and the 4,000 payment 5,000; item lines come before their slip total and
        ' carry no balance.
        Assert.Equal({"1,本店,100,山田商店,前残,,,,,,,,,2000,,",
                      "1,本店,100,山田商店,明細,,,,,りんごジュース,5000,,,,,",
                      "1,本店,100,山田商店,明細,,,,,日用品,3000,,,,,",
                      "1,本店,100,山田商店,伝票計,20261103,1101,1,売上,,8000,0,0,10000,,",
                      "1,本店,100,山田商店,明細,,,,,台所用洗剤,0,,,,,",
                      "1,本店,100,山田商店,伝票計,20261110,1102,2,返品,,0,1000,0,9000,破損,",
                      "1,本店,100,山田商店,伝票計,20261115,1103,32,振込入金,,0,0,4000,5000,,"}, strLines.Skip(2).Take(7))
        Assert.Contains("1,本店,200,鈴木商事,前残,,,,,,,,,0,,", strLines)
        Assert.Contains(",店舗合計,100,山田商店,前残,,,,,,,,,3500,,", strLines)
        ' Store totals merge both stores by date: 3,500 + 8,000 = 11,500, less the 1,000 return on
        ' 11/10 gives 10,500, and store 2's 2,500 on 11/12 gives 13,000.
        Assert.Contains(",店舗合計,100,山田商店,伝票計,20261112,2101,1,売上,,2500,0,0,13000,,", strLines)
    End Sub

    <Fact>
    Public Sub Csv_WrongNameCancelAndFailedWrite_ShowTheirMessages()
        subFreshSettings()
        Dim lstMsg As New List(Of String)
        ' Three F8 runs: a .txt name fails the extension check (status 1), Cancel gives status 2,
        ' and no file can be created under /proc, so the write fails.
        RunProgram(Ranges("100", "100", "2026/11/01", "2026/11/30"),
                   Act(Sub() Program.gFrmプリント範囲_Out(8)), SaveAs(Path.Combine(Path.GetTempPath, "mt0904_test.txt")),
                   Act(Sub() lstMsg.Add(gFrmプリント範囲.CntFP.mcntFPstrMsg)),
                   Act(Sub() Program.gFrmプリント範囲_Out(8)), SaveAs(Nothing),
                   Act(Sub() lstMsg.Add(gFrmプリント範囲.CntFP.mcntFPstrMsg)),
                   Act(Sub() Program.gFrmプリント範囲_Out(8)), SaveAs("/proc/mt0904_test.csv"), CloseMessage())
        Assert.Equal({"ファイル名が正しくありません。", "ＣＳＶ書出しを中止しました。"}, lstMsg)
        ' Only the write error comes as a message box; the other two appear as the range screen's
        ' message text.
        Assert.Equal({"書込みエラーが発生しました。"}, Messages)
    End Sub

    <Fact>
    Public Sub Csv_WithLastFolderOn_StartsInTheFolderJustUsedAndKeepsIt()
        subFreshSettings()
        ' Turning XmlCSV_WRITE_Last on in the file before the run makes the program reuse the
        ' folder last chosen.
        File.WriteAllText(SettingsFile, File.ReadAllText(SettingsFile, mShift_JIS).Replace("<XmlCSV_WRITE_Last>0<", "<XmlCSV_WRITE_Last>1<"), mShift_JIS)
        Dim strDir As String = Path.Combine(Path.GetTempPath, "mt0904_csv")
        Directory.CreateDirectory(strDir)
        File.Delete(Path.Combine(strDir, "a.csv"))
        Dim strSeen As New List(Of String)
        ' The second dialog is cancelled after recording where it starts.
        RunProgram(Ranges("100", "100", "2026/11/01", "2026/11/30"),
                   Act(Sub() Program.gFrmプリント範囲_Out(8)), SaveAs(Path.Combine(strDir, "a.csv")),
                   Act(Sub() Program.gFrmプリント範囲_Out(8)), SaveAs(Nothing, Sub(frm) strSeen.Add(gobjCommDB.mstrCSV_Write_Path)))
        Assert.Equal({strDir}, strSeen)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & strDir & "<", File.ReadAllText(SettingsFile, mShift_JIS))
    End Sub

End Class

''' <summary>The start: settings, screen definition, range screen and its entry checks.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ShowsTheRangeScreenFromTheDefinitionAndSettings()
        subFreshSettings()
        ' The checks run while the range screen is up, reading the state built from the definition
        ' and settings.
        RunProgram(Act(Sub()
                           With gFrmプリント範囲
                               Assert.Equal("MT0904売掛元帳", .Text)
                               ' Controls exist on the form only where the definition places them,
                               ' so the product range and the upper report field are absent.
                               Assert.True(.Controls.Contains(.txt得意先From) AndAlso .Controls.Contains(.txtレポートFrom))
                               Assert.False(.Controls.Contains(.txt商品From) OrElse .Controls.Contains(.txtレポートTo))
                               ' The customer upper bound starts at its widest value.
                               Assert.Equal("9999999999999", .txt得意先To.Text)
                               Assert.True(.chk1_2.Checked)
                               Assert.False(.chk1_1.Checked)
                               Assert.Equal("明細行プリントする", .chk2_1.Text)
                               ' Header slots are filled from the definition and settings, and
                               ' slot 8 holds the staff code padded to five digits.
                               Assert.Equal({"売 掛 元 帳", "NNS_MATE", "店舗番号:", "1", "担当者:", "00001"},
                                            {.CntHP.mcntHP_NAME(0), .CntHP.mcntHP_NAME(1), .CntHP.mcntHP_NAME(3), .CntHP.mcntHP_NAME(4),
                                             .CntHP.mcntHP_NAME(7), .CntHP.mcntHP_NAME(8)})
                               ' The enabled flags are checked by function-key index: three are on
                               ' and one is off.
                               Assert.True(.CntFP.mcntFPintF_FUNC(8) AndAlso .CntFP.mcntFPintF_FUNC(13) AndAlso .CntFP.mcntFPintF_FUNC(17))
                               Assert.False(.CntFP.mcntFPintF_FUNC(12))
                           End With
                       End Sub))
        ' The definition file exists after the first start, and the second half of this test edits
        ' and rereads it.
        Assert.True(File.Exists(ScreenFile))
        ' These values are loaded into globals at start.
        Assert.Equal(99, gint締日)
        Assert.Equal(4, gint期首)

        ' The definition written at the first start is read at the next: a changed caption shows.
        File.WriteAllText(ScreenFile, File.ReadAllText(ScreenFile, Text.Encoding.GetEncoding("Shift_JIS")).Replace("得意先*:", "顧客*:"),
                          Text.Encoding.GetEncoding("Shift_JIS"))
        Dim strCaption As String = Nothing
        RunProgram(Act(Sub() strCaption = gFrmプリント範囲.lbl得意先.Text))
        Assert.Equal("顧客*:", strCaption)
    End Sub

    <Fact>
    Public Sub BrokenScreenDefinition_ShowsMessage90AndCloses()
        subFreshSettings()
        ' "<broken" is not a complete document, so reading the definition fails.
        File.WriteAllText(ScreenFile, "<broken")
        RunProgram(CloseMessage())
        Assert.Equal({"画面定義ファイルが読めません。"}, Messages)
        ' This holds whether the form was never created or was created and then hidden.
        Assert.False(gFrmプリント範囲 IsNot Nothing AndAlso gFrmプリント範囲.Visible)
    End Sub

    <Fact>
    Public Sub EntryChecks_KeepTheErrorAndItsGuideUntilMended()
        subFreshSettings()
        Dim lstSeen As New List(Of String)
        Dim intTxtIn As New List(Of Integer)
        RunProgram(Act(Sub()
                           ' Every value the form raises through Frmプリント範囲_TxtIn is recorded, so
                           ' the final assertion fixes both how many are raised and their order.
                           AddHandler gFrmプリント範囲.Frmプリント範囲_TxtIn, Sub(n) intTxtIn.Add(n)
                           gFrmプリント範囲.txt得意先From.Text = "900"
                           gFrmプリント範囲.txt得意先To.Text = "100"
                           subEnter(gFrmプリント範囲.txt得意先To)
                           ' A reversed customer range, 900 to 100, sets the error flag and puts
                           ' the guide with the allowed range in the footer.
                           lstSeen.Add(gFrmプリント範囲.mblnERR_On & " " & gFrmプリント範囲.CntFP.mcntFPstrMsg)
                       End Sub),
                   Act(Sub() Program.gFrmプリント範囲_Out(5)),
                   Act(Sub()
                           ' With the error still set, F5 leaves the main table empty, shown as a
                           ' row count of 0.
                           lstSeen.Add(gdtbMain.Rows.Count.ToString)
                           gFrmプリント範囲.txt店舗From.Text = "1a"
                           subEnter(gFrmプリント範囲.txt店舗From)
                           ' The range 900 to 1000 is now in order, but the store field still
                           ' holds 1a, so the flag stays on and the message now names the store.
                           gFrmプリント範囲.txt得意先To.Text = "1000"
                           subEnter(gFrmプリント範囲.txt得意先To)
                           lstSeen.Add(gFrmプリント範囲.mblnERR_On & " " & gFrmプリント範囲.CntFP.mcntFPstrMsg)
                           gFrmプリント範囲.txt店舗From.Text = "1"
                           subEnter(gFrmプリント範囲.txt店舗From)
                           gFrmプリント範囲.txt日付From.Text = "2026/11/01"
                           subEnter(gFrmプリント範囲.txt日付From)
                           ' Once every field is mended, the flag is False and the message is
                           ' empty.
                           lstSeen.Add(gFrmプリント範囲.mblnERR_On & " " & gFrmプリント範囲.CntFP.mcntFPstrMsg)
                       End Sub))
        Assert.Equal({"True 得意先を設定してください。　０－９９９９９９９９９", "0", "True 店舗を設定してください。　０－９９９９９", "False "}, lstSeen)
        Assert.Equal({20, 1, 5}, intTxtIn)
    End Sub

End Class

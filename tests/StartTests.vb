Public Class StartTests

    <Fact>
    Public Sub Start_ShowsTheRangeScreenFromTheDefinitionAndSettings()
        subFreshSettings()
        Dim frm As Frmプリント範囲.mFrmプリント範囲 = Nothing
        RunProgram(Act(Sub()
                           frm = gFrmプリント範囲
                           Assert.Equal("MT0904売掛元帳", frm.Text)
                           Assert.True(frm.Controls.Contains(frm.txt得意先From))
                           Assert.Equal("9999999999999", frm.txt得意先To.Text)
                           Assert.True(frm.chk1_2.Checked)
                           Assert.False(frm.chk1_1.Checked)
                           Assert.Equal("明細行プリントする", frm.chk2_1.Text)
                           Assert.Equal(1L, frm.glngIni担当者)
                           Assert.Equal("00001", frm.CntHP.mcntHP_NAME(8))
                           Assert.True(frm.Fkey(8) AndAlso frm.Fkey(13) AndAlso frm.Fkey(17) AndAlso Not frm.Fkey(12))
                       End Sub))
        Assert.True(File.Exists(ScreenFile))
        Assert.Equal(99, gint締日)
    End Sub

End Class

''' <summary>Shift+F5 設定 (the report's printer) and Shift+F1 担当者 (the staff change).</summary>
Public Class SettingsTests

    <Fact>
    Public Sub Settings_ChosenPrinterGoesToTheHeaderAndStaysAfterARestart()
        subFreshSettings()
        Dim strHeader As New List(Of String)
        ' The press is expected to open the printer form, which the next step waits for and
        ' handles.
        RunProgram(Act(Sub() subPress(17)),
                   OnForm(Of FrmMT0904_設定)(Sub(frm)
                                                 frm.cmbプリンター.SelectedItem = "PDF"
                                                 frm.btnOK.PerformClick()
                                             End Sub),
                   Act(Sub() strHeader.Add(gFrmプリント範囲.CntHP.mcntHP_NAME(11) & " " & gstrPrinterNm)))
        ' The second run makes no choice, so its PDF can only come from what the first run saved.
        RunProgram(Act(Sub() strHeader.Add(gFrmプリント範囲.CntHP.mcntHP_NAME(11) & " " & gstrPrinterNm)))
        ' Header slot 11 and the global printer name agree in both runs.
        Assert.Equal({"PDF PDF", "PDF PDF"}, strHeader)
    End Sub

    <Fact>
    Public Sub StaffChange_KnownCodeAndPasswordBecomeTheStaffAndAreKept()
        subFreshSettings()
        Dim strHeader As New List(Of String)
        RunProgram(Act(Sub() subPress(13)),
                   OnForm(Of cls共通.mFrmPassWord)(Sub(frm)
                                                      frm.txtTanto.Text = "2"
                                                      frm.txtPassWord.Text = "2222"
                                                      frm.btnOK.PerformClick()
                                                  End Sub),
                   Act(Sub() strHeader.Add(gFrmプリント範囲.CntHP.mcntHP_NAME(8))))
        ' The staff code is saved padded to five digits, so 2 becomes 00002.
        Assert.Contains("<Xml担当者>00002<", File.ReadAllText(SettingsFile, Text.Encoding.GetEncoding("Shift_JIS")))
        RunProgram(Act(Sub() strHeader.Add(gFrmプリント範囲.CntHP.mcntHP_NAME(8))))
        Assert.Equal({"00002", "00002"}, strHeader)
    End Sub

    <Fact>
    Public Sub StaffChange_WrongPasswordKeepsTheStaffWithAMessage()
        subFreshSettings()
        Dim strSeen As New List(Of String)
        RunProgram(Act(Sub() subPress(13)),
                   OnForm(Of cls共通.mFrmPassWord)(Sub(frm)
                                                      frm.txtTanto.Text = "2"
                                                      frm.txtPassWord.Text = "1111"
                                                      frm.btnOK.PerformClick()
                                                      ' The message is read right after OK because a
                                                      ' failed check leaves the dialog open. Close then
                                                      ' ends the dialog so the run can go on.
                                                      strSeen.Add(frm.lblMsg.Text)
                                                      frm.Close()
                                                  End Sub),
                   Act(Sub() strSeen.Add(gFrmプリント範囲.glngIni担当者 & " " & gFrmプリント範囲.CntHP.mcntHP_NAME(8))))
        ' glngIni担当者 keeps the bare number 1 while the header shows it padded, and neither takes
        ' the rejected code 2.
        Assert.Equal({"担当者コードかパスワードが違います。", "1 00001"}, strSeen)
    End Sub

End Class

' Stand-in for the maker's shared range screen Frmプリント範囲: lays out the entry rows, check-box and
' radio groups that the program hands it, checks the entries, and passes function keys back.
Imports System.Data.OracleClient
Imports System.Reflection

Namespace Frmプリント範囲

    Public Class mFrmプリント範囲
        Inherits Form

        Public Structure Command項目
            Dim mstrConnand As String
        End Structure

        Public Structure 項目
            Dim mstrName As String
            Dim mintFlag As Integer
            Dim mintKey As Integer
            Dim mintPosX As Integer
            Dim mintPosY As Integer
            Dim mintIndex As Integer
            Dim mintTabStop As Integer
            Dim mintHome As Integer
            Dim mintOrder As Integer
            Dim mintNoteFlag As Integer
            Dim mstrNoteContents As String
            Dim mintToTxtFlag As Integer
            Dim mlngInitFrom As Long
            Dim mlngInitTo As Long
            Dim mintNnsMaxByte As Integer
            Dim mintCopyFlag As Integer
            Dim mstrMemo1 As String
            Dim mstrMemo2 As String
        End Structure

        Public Structure チェックボックス項目
            Dim mintFlag As Integer
            Dim mstrGbxNm As String
            Dim mintLocationX As Integer
            Dim mintLocationY As Integer
            Dim mintSizeWidth As Integer
            Dim mintSizeHeight As Integer
            Dim mblnchkNm1Flag As Boolean
            Dim mintchkNm1_X As Integer
            Dim mintchkNm1_Y As Integer
            Dim mstrchkNm1 As String
            Dim mblnchkNm1_Chk As Boolean
            Dim mblnchkNm2Flag As Boolean
            Dim mintchkNm2_X As Integer
            Dim mintchkNm2_Y As Integer
            Dim mstrchkNm2 As String
            Dim mblnchkNm2_Chk As Boolean
            Dim mblnchkNm3Flag As Boolean
            Dim mintchkNm3_X As Integer
            Dim mintchkNm3_Y As Integer
            Dim mstrchkNm3 As String
            Dim mblnchkNm3_Chk As Boolean
            Dim mblnchkNm4Flag As Boolean
            Dim mintchkNm4_X As Integer
            Dim mintchkNm4_Y As Integer
            Dim mstrchkNm4 As String
            Dim mblnchkNm4_Chk As Boolean
            Dim mblnchkNm5Flag As Boolean
            Dim mintchkNm5_X As Integer
            Dim mintchkNm5_Y As Integer
            Dim mstrchkNm5 As String
            Dim mblnchkNm5_Chk As Boolean
            Dim mblnchkNm6Flag As Boolean
            Dim mintchkNm6_X As Integer
            Dim mintchkNm6_Y As Integer
            Dim mstrchkNm6 As String
            Dim mblnchkNm6_Chk As Boolean
        End Structure

        ''' <summary>The entry items by number; 年月 (2) and 日付 (3) also take "/".</summary>
        Private Shared ReadOnly mstrItem() As String = {"", "店舗", "年月", "日付", "大分類", "分類", "部門", "仕入先", "メーカー",
                                                         "商品", "得意先", "担当者", "クラス", "委託", "レポート", "レジ"}

        Public Event Frmプリント範囲_Out(intKey As Integer)
        Public Event Frmプリント範囲_TxtIn(intTxt As Integer)
        Public Event Frmプリント範囲_ShownGo()

        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public mstr画面定義_File As String
        Public gudtCommandData() As Command項目
        Public gudt項目Data() As 項目
        Public gudtチェックボックス項目Data() As チェックボックス項目
        Public gudtラジオボックス項目Data() As チェックボックス項目
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean
        Public mblnERR_On As Boolean
        Public glngIni担当者 As Long

        Public ReadOnly CntHP As New cntHeaderPanel.cntHeaderPanel With {.Dock = DockStyle.Top}
        Public ReadOnly CntFP As New cntFkeyPanel.cntFkeyPanel With {.Dock = DockStyle.Bottom}
        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To,
               txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo,
               txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo,
               txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo As NnsTextBox.NnsTextBox
        Public lbl店舗, lbl年月, lbl日付, lbl大分類, lbl分類, lbl部門, lbl仕入先, lblメーカー, lbl商品, lbl得意先, lbl担当者,
               lblクラス, lbl委託, lblレポート, lblレジ As Label
        Public chk1_1, chk1_2, chk2_1 As CheckBox

        Private ReadOnly mtxtFrom(15), mtxtTo(15) As NnsTextBox.NnsTextBox
        Private ReadOnly mchkBox(2, 6) As CheckBox
        Private ReadOnly mblnItemErr(15) As Boolean

        Public Sub New()
            ClientSize = New Size(1000, 720)
            StartPosition = FormStartPosition.CenterScreen
            KeyPreview = True
            For intI As Integer = 1 To 15
                mtxtFrom(intI) = New NnsTextBox.NnsTextBox With {.Tag = intI}
                mtxtTo(intI) = New NnsTextBox.NnsTextBox With {.Tag = intI}
                For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(intI), mtxtTo(intI)}
                    AddHandler txt.KeyDown, AddressOf txt_KeyDown
                    AddHandler txt.Leave, Sub(sender As Object, e As EventArgs) subItem_Check(CInt(CType(sender, Control).Tag))
                Next
                FncField("txt" & mstrItem(intI) & "From").SetValue(Me, mtxtFrom(intI))
                FncField("txt" & mstrItem(intI) & "To").SetValue(Me, mtxtTo(intI))
                FncField("lbl" & mstrItem(intI)).SetValue(Me, New Label With {.AutoSize = True})
            Next
            For intG As Integer = 1 To 2
                For intN As Integer = 1 To 6
                    mchkBox(intG, intN) = New CheckBox With {.AutoSize = True}
                Next
            Next
            chk1_1 = mchkBox(1, 1)
            chk1_2 = mchkBox(1, 2)
            chk2_1 = mchkBox(2, 1)
            Controls.Add(CntHP)
            Controls.Add(CntFP)
            AddHandler CntFP.FkeyClick, AddressOf subFkey_Out
        End Sub

        Private Function FncField(strName As String) As FieldInfo
            Return GetType(mFrmプリント範囲).GetField(strName)
        End Function

        ''' <summary>Enables the keys as Fkey says and draws them.</summary>
        Public Sub subFkey_Function()
            For intI As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
            For intI As Integer = 1 To Math.Min(15, UBound(gudt項目Data))
                If gudt項目Data(intI).mintFlag = 1 Then subItem_Layout(intI)
            Next
            For intG As Integer = 1 To Math.Min(2, UBound(gudtチェックボックス項目Data))
                Dim intGroup As Integer = intG
                If gudtチェックボックス項目Data(intG).mintFlag = 1 Then
                    subGroup_Layout(gudtチェックボックス項目Data(intG), Function(intN) mchkBox(intGroup, intN))
                End If
            Next
            For intG As Integer = 1 To UBound(gudtラジオボックス項目Data)
                If gudtラジオボックス項目Data(intG).mintFlag = 1 Then
                    subGroup_Layout(gudtラジオボックス項目Data(intG), Function(intN) New RadioButton With {.AutoSize = True})
                End If
            Next
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        Private Sub subItem_Layout(intI As Integer)
            Dim udt As 項目 = gudt項目Data(intI)
            Dim lbl As Label = CType(FncField("lbl" & mstrItem(intI)).GetValue(Me), Label)
            Dim intX As Integer = udt.mintPosX + 130
            lbl.Text = udt.mstrName.Trim
            lbl.Location = New Point(udt.mintPosX, udt.mintPosY + 3)
            Controls.Add(lbl)
            For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(intI), mtxtTo(intI)}
                If txt Is mtxtTo(intI) Then
                    If udt.mintToTxtFlag <> 1 Then Exit For
                    Controls.Add(New Label With {.Text = "～", .AutoSize = True, .Location = New Point(intX + 4, udt.mintPosY + 3)})
                    intX += 26
                End If
                ' 年月 and 日付 may carry their "/" separators beside the digits that the limit counts.
                txt.mintMaxByte = udt.mintNnsMaxByte + If(intI = 2 OrElse intI = 3, 2, 0)
                txt.Text = CStr(If(txt Is mtxtFrom(intI), udt.mlngInitFrom, udt.mlngInitTo))
                txt.Location = New Point(intX, udt.mintPosY)
                txt.Width = txt.mintMaxByte * 9 + 12
                txt.TabStop = udt.mintTabStop = 1
                txt.TabIndex = udt.mintIndex * 2 + If(txt Is mtxtFrom(intI), 0, 1)
                Controls.Add(txt)
                intX += txt.Width
            Next
            If udt.mintNoteFlag <> 0 Then
                Controls.Add(New Label With {.Text = udt.mstrNoteContents.Trim, .AutoSize = True, .Location = New Point(intX + 12, udt.mintPosY + 3)})
            End If
        End Sub

        Private Sub subGroup_Layout(udt As チェックボックス項目, fncBox As Func(Of Integer, ButtonBase))
            Dim gbx As New GroupBox With {.Text = udt.mstrGbxNm.Trim, .Location = New Point(udt.mintLocationX, udt.mintLocationY),
                                          .Size = New Size(udt.mintSizeWidth, udt.mintSizeHeight)}
            Dim blnFlag() As Boolean = {False, udt.mblnchkNm1Flag, udt.mblnchkNm2Flag, udt.mblnchkNm3Flag, udt.mblnchkNm4Flag, udt.mblnchkNm5Flag, udt.mblnchkNm6Flag}
            Dim intX() As Integer = {0, udt.mintchkNm1_X, udt.mintchkNm2_X, udt.mintchkNm3_X, udt.mintchkNm4_X, udt.mintchkNm5_X, udt.mintchkNm6_X}
            Dim intY() As Integer = {0, udt.mintchkNm1_Y, udt.mintchkNm2_Y, udt.mintchkNm3_Y, udt.mintchkNm4_Y, udt.mintchkNm5_Y, udt.mintchkNm6_Y}
            Dim strName() As String = {"", udt.mstrchkNm1, udt.mstrchkNm2, udt.mstrchkNm3, udt.mstrchkNm4, udt.mstrchkNm5, udt.mstrchkNm6}
            Dim blnChk() As Boolean = {False, udt.mblnchkNm1_Chk, udt.mblnchkNm2_Chk, udt.mblnchkNm3_Chk, udt.mblnchkNm4_Chk, udt.mblnchkNm5_Chk, udt.mblnchkNm6_Chk}
            For intN As Integer = 1 To 6
                If blnFlag(intN) Then
                    Dim box As ButtonBase = fncBox(intN)
                    box.Text = strName(intN).Trim
                    box.Location = New Point(intX(intN), intY(intN))
                    If TypeOf box Is CheckBox Then CType(box, CheckBox).Checked = blnChk(intN) Else CType(box, RadioButton).Checked = blnChk(intN)
                    gbx.Controls.Add(box)
                End If
            Next
            Controls.Add(gbx)
        End Sub

        ''' <summary>
        ''' Checks item intI: digits only ("/" too in 年月 and 日付) and From not above To. While an
        ''' item is wrong, mblnERR_On stays set and its guide text stands in the message line.
        ''' </summary>
        Private Function FncItem_Check(intI As Integer) As Boolean
            Dim strAllowed As String = If(intI = 2 OrElse intI = 3, "0123456789/", "0123456789")
            Dim blnOk As Boolean = True
            Dim decValue(1) As Decimal
            For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(intI), mtxtTo(intI)}
                Dim strValue As String = txt.Text.Replace("/", "")
                If txt Is mtxtTo(intI) AndAlso gudt項目Data(intI).mintToTxtFlag <> 1 Then Exit For
                If txt.Text.Trim(strAllowed.ToCharArray).Length > 0 OrElse strValue = "" Then
                    blnOk = False
                Else
                    decValue(If(txt Is mtxtFrom(intI), 0, 1)) = CDec(strValue)
                End If
            Next
            If blnOk AndAlso gudt項目Data(intI).mintToTxtFlag = 1 AndAlso decValue(0) > decValue(1) Then blnOk = False
            Return blnOk
        End Function

        Private Sub subItem_Check(intI As Integer)
            If gudt項目Data(intI).mintFlag <> 1 Then Exit Sub
            mblnItemErr(intI) = Not FncItem_Check(intI)
            Dim intWrong As Integer = If(mblnItemErr(intI), intI, Array.IndexOf(mblnItemErr, True))
            mblnERR_On = intWrong >= 0
            CntFP.mcntFPstrMsg = If(mblnERR_On, gudt項目Data(intWrong).mstrMemo1.Trim, "")
            CntFP.cntsubFP_Disp(5)
        End Sub

        Private Sub txt_KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode <> Keys.Enter Then Exit Sub
            Dim txt As NnsTextBox.NnsTextBox = CType(sender, NnsTextBox.NnsTextBox)
            Dim intI As Integer = CInt(txt.Tag)
            e.SuppressKeyPress = True
            subItem_Check(intI)
            If mblnItemErr(intI) Then Exit Sub
            RaiseEvent Frmプリント範囲_TxtIn(intI * 2 - If(txt Is mtxtFrom(intI), 1, 0))
            SelectNextControl(txt, True, True, False, True)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
                Dim intKey As Integer = e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0)
                e.Handled = True
                If Fkey(intKey) Then subFkey_Out(intKey)
            End If
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>Hands an enabled key to the program; F3 also marks a cancel, Shift+F1 changes the staff.</summary>
        Private Sub subFkey_Out(intKey As Integer)
            If intKey = 3 Then mblnChk_Cancel = True
            RaiseEvent Frmプリント範囲_Out(intKey)
            If intKey = 13 Then sub担当者変更()
        End Sub

        Private Sub sub担当者変更()
            Using frm As New cls共通.mFrmPassWord With {.mcnnMate = mcnnMate, .mintKaisya = CInt(gobjCommDB.Xml初期設定.Xml会社)}
                If frm.ShowDialog(Me) = DialogResult.OK Then
                    glngIni担当者 = frm.mlngTanto
                    CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                    CntHP.mcntHP_Disp()
                End If
            End Using
        End Sub

    End Class

End Namespace

' Stand-in for the maker's shared library cls共通: the closing-period calculator and the staff
' sign-in form, checked against the staff master (table tanto).
Imports System.Data.OracleClient

Namespace cls共通

    Public Class mCls日付管理
        Public mint期首 As Integer
        Public mint締日 As Integer
        Public mintStart年月度 As Integer
        Public mintEnd年月度 As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer

        ''' <summary>
        ''' Sets the first day of month mintStart年月度 and the last day of month mintEnd年月度
        ''' (yyyyMM), both as closed on mint締日: 0 or 99 is the calendar month, else the period
        ''' runs from the day after the previous month's closing day to this month's closing day.
        ''' </summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtmStart As New Date(mintStart年月度 \ 100, mintStart年月度 Mod 100, 1)
            Dim dtmEnd As New Date(mintEnd年月度 \ 100, mintEnd年月度 Mod 100, 1)
            If mint締日 = 0 OrElse mint締日 = 99 Then
                dtmEnd = dtmEnd.AddMonths(1).AddDays(-1)
            Else
                dtmStart = FncClosingDay(dtmStart.AddMonths(-1)).AddDays(1)
                dtmEnd = FncClosingDay(dtmEnd)
            End If
            mintStart月日付 = CInt(Format(dtmStart, "yyyyMMdd"))
            mintEnd月日付 = CInt(Format(dtmEnd, "yyyyMMdd"))
            Return True
        End Function

        Private Function FncClosingDay(dtmMonth As Date) As Date
            Return dtmMonth.AddDays(Math.Min(mint締日, Date.DaysInMonth(dtmMonth.Year, dtmMonth.Month)) - 1)
        End Function
    End Class

    ''' <summary>Asks for a staff code and its password and checks them against the staff master.</summary>
    Public Class mFrmPassWord
        Inherits Form

        Public mcnnMate As OracleConnection
        Public mintKaisya As Integer
        ''' <summary>The staff code signed in, once OK closed the form.</summary>
        Public mlngTanto As Long
        Public ReadOnly txtTanto As New TextBox With {.Left = 120, .Top = 16, .Width = 120, .MaxLength = 5}
        Public ReadOnly txtPassWord As New TextBox With {.Left = 120, .Top = 48, .Width = 120, .UseSystemPasswordChar = True}
        Public ReadOnly lblMsg As New Label With {.Left = 16, .Top = 80, .Width = 300, .ForeColor = Color.Red}
        Public ReadOnly btnOK As New Button With {.Text = "OK", .Left = 80, .Top = 110}
        Private ReadOnly btnCancel As New Button With {.Text = "キャンセル", .Left = 170, .Top = 110, .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "担当者"
            ClientSize = New Size(330, 150)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            Controls.AddRange(New Control() {New Label With {.Text = "担当者コード", .Left = 16, .Top = 19},
                                             New Label With {.Text = "パスワード", .Left = 16, .Top = 51},
                                             txtTanto, txtPassWord, lblMsg, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
            AddHandler btnOK.Click, AddressOf btnOK_Click
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs)
            Dim lngTanto As Long
            If Long.TryParse(txtTanto.Text, lngTanto) AndAlso
               FncFirst(mcnnMate, "SELECT tanto_nm FROM tanto WHERE kaisya = :k AND tanto_cd = :c AND password = :p",
                        "k", mintKaisya, "c", lngTanto, "p", txtPassWord.Text) IsNot Nothing Then
                mlngTanto = lngTanto
                DialogResult = DialogResult.OK
            Else
                lblMsg.Text = "担当者コードかパスワードが違います。"
                txtPassWord.SelectAll()
            End If
        End Sub
    End Class

End Namespace

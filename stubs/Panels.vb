' Stand-ins for the maker's shared controls: NnsTextBox (a text box limited in Shift_JIS bytes),
' cntFkeyPanel (the function-key panel with its message line and progress bar) and the header
' panel that the range screen shows as CntHP.
Imports System.Text

Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox

        Private Shared ReadOnly mShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
        ''' <summary>The most Shift_JIS bytes the box takes; 0 for no limit.</summary>
        Public mintMaxByte As Integer

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If mintMaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) AndAlso
               mShift_JIS.GetByteCount(Text.Remove(SelectionStart, SelectionLength) & e.KeyChar) > mintMaxByte Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class
End Namespace

Namespace cntFkeyPanel
    ''' <summary>A button per enabled key (1-12 F1-F12, 13-24 Shift+F1-F12), a message line and a progress bar.</summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        ''' <summary>(0) the maximum, (1) the value.</summary>
        Public mcntFPintPbar(1) As Integer
        ''' <summary>Raised with the key's number when its button is clicked.</summary>
        Public Event FkeyClick(intKey As Integer)

        Private ReadOnly mbtnKey(24) As Button
        Private ReadOnly mlblMsg As New Label With {.Left = 4, .Top = 88, .Width = 700, .Height = 20, .ForeColor = Color.Blue}
        Private ReadOnly mpbrBar As New ProgressBar With {.Left = 720, .Top = 88, .Width = 270, .Height = 18}

        Public Sub New()
            Height = 112
            For intI As Integer = 1 To 24
                mbtnKey(intI) = New Button With {.Left = 4 + ((intI - 1) Mod 12) * 82, .Top = 2 + ((intI - 1) \ 12) * 42,
                                                  .Width = 80, .Height = 40, .Tag = intI, .Visible = False}
                AddHandler mbtnKey(intI).Click, Sub(sender As Object, e As EventArgs) RaiseEvent FkeyClick(CInt(CType(sender, Button).Tag))
                Controls.Add(mbtnKey(intI))
            Next
            Controls.Add(mlblMsg)
            Controls.Add(mpbrBar)
        End Sub

        Public Sub mcntFP_Init()
            For intI As Integer = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        ''' <summary>1 draws the keys, 5 the message line, 6 the progress bar.</summary>
        Public Sub cntsubFP_Disp(intPart As Integer)
            Select Case intPart
                Case 1
                    For intI As Integer = 1 To 24
                        With mbtnKey(intI)
                            .Visible = mcntFPintF_FUNC(intI)
                            .Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                            .BackColor = mcntFPcolBColor(intI)
                            .ForeColor = mcntFPcolFColor(intI)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    mlblMsg.Refresh()
                Case 6
                    mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 1)
                    mpbrBar.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), mpbrBar.Maximum))
                    mpbrBar.Refresh()
            End Select
        End Sub
    End Class
End Namespace

Namespace cntHeaderPanel
    ''' <summary>
    ''' The screen's header: (0) title, (1) system name, (2) version, (3)/(4) store, (5)/(6)
    ''' terminal, (7)/(8) staff, (11) printer.
    ''' </summary>
    Public Class cntHeaderPanel
        Inherits UserControl

        Public mcntHP_NAME(11) As String
        Private ReadOnly mlblName(11) As Label

        Public Sub New()
            Height = 72
            BackColor = Color.Navy
            For intI As Integer = 0 To 11
                mlblName(intI) = New Label With {.AutoSize = True, .ForeColor = Color.White}
                Controls.Add(mlblName(intI))
            Next
            mlblName(0).Font = New Font(Font.FontFamily, 18, FontStyle.Bold)
            mlblName(0).Location = New Point(8, 8)
            mlblName(1).Location = New Point(8, 48)
            mlblName(2).Location = New Point(120, 48)
            For intI As Integer = 3 To 10
                mlblName(intI).Location = New Point(400 + ((intI - 3) \ 2) * 130 + ((intI - 3) Mod 2) * 70, 12)
            Next
            mlblName(11).Location = New Point(400, 48)
        End Sub

        Public Sub mcntHP_Init()
            For intI As Integer = 0 To 11
                mcntHP_NAME(intI) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 11
                mlblName(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub
    End Class
End Namespace

Imports System.Drawing.Printing
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' 設定フォーム: この帳票のプリンターを選び、画面定義ファイル（Xmlプリンター）、gstrPrinterNm と
''' ヘッダーパネルに反映します。キャンセルでは何も変えません。
''' </summary>
Public Class FrmMT0904_設定
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DropDownList limits the choice to the installed printer names listed at Load, so the Text
    ''' saved at OK is one of them or is empty.
    ''' </summary>
    Public ReadOnly cmbプリンター As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(100, 20), .Width = 260}
    Public WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(190, 60)}
    Private ReadOnly btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(280, 60), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.Text = gstrPGMID & " 設定"
        Me.ClientSize = New Size(380, 100)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Controls.AddRange(New Control() {New Label With {.Text = "プリンター", .Location = New Point(16, 23), .AutoSize = True}, cmbプリンター, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub FrmMT0904_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        For Each strPrinter As String In PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strPrinter)
        Next
        ' With no saved name, the system default printer is preselected. A saved name that is no
        ' longer installed matches no item and leaves the list unselected.
        cmbプリンター.SelectedItem = If(Len(gstrPrinterNm) > 0, gstrPrinterNm, New PrinterSettings().PrinterName)

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim serializer As New XmlSerializer(GetType(mFrmMT0904.XmlData))
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim udtXml As mFrmMT0904.XmlData

        ' The whole definition file is read and then written back as Shift_JIS, so only Xmlプリンター
        ' changes and every other saved setting keeps its value.
        Using sr As New StreamReader(strFile, Shift_JIS)
            udtXml = serializer.Deserialize(sr)
        End Using
        ' With nothing selected, Text is empty, and an empty name later makes Document.Print use
        ' the default printer.
        udtXml.Xmlプリンター = cmbプリンター.Text
        Using sw As New StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(sw, udtXml)
        End Using

        gstrPrinterNm = udtXml.Xmlプリンター
        ' Entry 11 of the header panel shows the printer, and mcntHP_Disp redraws the panel so the
        ' new name appears at once.
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        ' btnOK has no DialogResult of its own, so the dialog closes with OK only after the file,
        ' gstrPrinterNm and the header are updated.
        Me.DialogResult = DialogResult.OK

    End Sub

End Class

Imports DataDynamics.ActiveReports

''' <summary>
''' 帳票出力フォーム: gdtbMain の帳票 RptMT0904_Out を作成し、gintPrintType に従って
''' 1:画面表示 2:即印字 3:ＰＤＦ書出し を行います。
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    Private mrptOut As RptMT0904_Out
    Private ReadOnly mViewer As New Viewer.Viewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Me.Size = New Size(1200, 860)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(mViewer)
    End Sub

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Full-width and half-width spaces are removed from the header title before it is appended
        ' to the program ID.
        Me.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

        ' プリント番号（SEQ）は 1～999 で一巡し、設定ファイルの XmlPrintNo に残します。
        gintIniPrintNo = gintIniPrintNo Mod 999 + 1
        ' The new number goes both to the shared DB object and to the initial-settings data. For
        ' example, 998 becomes 999, and 999 Mod 999 + 1 wraps to 1.
        gobjCommDB.mintPrintSEQ_999 = gintIniPrintNo
        gobjCommDB.Xml初期設定.XmlPrintNo = gintIniPrintNo

        ' 帳票は gdtbMain の件数を生成時に取るので、抽出が済んだここで作成します。
        mrptOut = New RptMT0904_Out
        mrptOut.Run()

    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' The report has already run in Load. Types 2 and 3 close the form once printing or export
        ' is done, and any value outside 1 to 3 leaves the viewer empty.
        Select Case gintPrintType
            Case 1  '画面表示
                mViewer.Document = mrptOut.Document
            Case 2  '即印字
                mrptOut.Document.Print(gstrPrinterNm)
                Me.Close()
            Case 3  'ＰＤＦ
                mrptOut.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
        End Select

    End Sub

End Class

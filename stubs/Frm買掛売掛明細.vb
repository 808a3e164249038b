' Stand-in for the maker's shared extraction form Frm買掛売掛明細 (and the master look-up form
' frmMASTER_GET, which the program only declares): runs one query over the sales slips (urtzt)
' and their lines (urtzm) as its parameters ask, into gudtOutTable_1.
Imports System.Data.OracleClient
Imports System.Text

Namespace Frm買掛売掛明細

    Public Class mFrm買掛売掛明細
        Inherits Form

        Public Structure 基本項目
            Dim blnWhereFlag As Boolean
            Dim lngFrom As Long
            Dim lngTo As Long
            ''' <summary>Place in the grouping, from 0; -1 when not grouped.</summary>
            Dim intGroup As Integer
        End Structure

        Public Structure 明細項目
            Dim blnGetFlag As Boolean
        End Structure

        Public Structure 取得項目
            Dim blnGetFlag As Boolean
            ''' <summary>1: the item's amount is added into TOT1_KURI (取得 41).</summary>
            Dim intTotal41 As Integer
        End Structure

        Public Structure ソート項目
            Dim intSort As Integer
        End Structure

        Public Structure ヒント項目
            Dim strHinto As String
        End Structure

        ''' <summary>Columns of the key items (gPara基本): the expression and the name it is grouped under.</summary>
        Private Shared ReadOnly mstr基本列(,) As String = {{"", ""}, {"t.gdate", "GDATE"}, {"t.tenpo", "GTENPO"}, {"", ""},
            {"t.tokui", "GTOKUI"}, {"t.denp", "GDENP"}, {"t.gkubn", "GKUBN"}, {"", ""}, {"t.gdkubn", "GDKUBN"},
            {"t.regno", "GREGNO"}, {"m.gyo", "GGYO"}}
        ''' <summary>取得 13 (the slips): the columns that gPara明細 asks for.</summary>
        Private Shared ReadOnly mstr伝票列 As New Dictionary(Of Integer, String) From {
            {3, "SUM(t.uri) AS U_MEISAI_URI"}, {7, "SUM(t.henpin) AS U_MEISAI_HENPIN"}, {8, "SUM(t.nyukin) AS U_MEISAI_NYUKIN"},
            {16, "MAX(t.bikou) AS U_MEISAI_BIKOU"}, {17, "MAX(t.bikou1) AS U_MEISAI_BIKOU1"}}
        ''' <summary>取得 14 (the slip lines): the columns that gPara明細 asks for.</summary>
        Private Shared ReadOnly mstr明細列 As New Dictionary(Of Integer, String) From {
            {3, "SUM(m.uri) AS U_URTZM_URI"}, {7, "SUM(m.henpin) AS U_URTZM_HENPIN"}, {9, "MAX(m.jan) AS U_URTZM_JAN"},
            {10, "MAX(m.bumon) AS U_URTZM_BUMON"}, {11, "SUM(m.kosu) AS U_URTZM_KOSU"}}
        ''' <summary>Amounts of 取得 11 (sales less returns) and 12 (less payments), which intTotal41 adds into TOT1_KURI.</summary>
        Private Shared ReadOnly mstr繰越列 As New Dictionary(Of Integer, String) From {{11, "t.uri - t.henpin"}, {12, "-t.nyukin"}}

        Public gcnnMate As OracleConnection
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gblnCancel As Boolean
        Public gPara基本(20) As 基本項目
        Public gPara明細(50) As 明細項目
        Public gPara取得(50) As 取得項目
        Public gParaソート(5) As ソート項目
        Public gParaヒント(10) As ヒント項目
        Public gudtOutTable_1 As New DataTable

        Private ReadOnly mlblMsg As New Label With {.Text = "データ抽出中", .Location = New Point(16, 16), .AutoSize = True}
        Private ReadOnly mbtnCancel As New Button With {.Text = "F3" & vbCrLf & "中止", .Location = New Point(220, 40), .Size = New Size(80, 40)}
        Private mblnCancelAsked As Boolean

        Public Sub New()
            Text = "データ抽出"
            ClientSize = New Size(320, 96)
            StartPosition = FormStartPosition.CenterScreen
            KeyPreview = True
            Controls.Add(mlblMsg)
            Controls.Add(mbtnCancel)
            AddHandler mbtnCancel.Click, Sub() mblnCancelAsked = True
        End Sub

        ''' <summary>Clears every parameter: nothing filtered, grouped or fetched.</summary>
        Public Sub subPara_new()
            For intI As Integer = 0 To UBound(gPara基本)
                gPara基本(intI) = New 基本項目 With {.intGroup = -1}
            Next
            Array.Clear(gPara明細, 0, gPara明細.Length)
            Array.Clear(gPara取得, 0, gPara取得.Length)
            Array.Clear(gParaソート, 0, gParaソート.Length)
            Array.Clear(gParaヒント, 0, gParaヒント.Length)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.F3 Then mblnCancelAsked = True
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>Each time the form is shown it runs its query and closes itself.</summary>
        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Exit Sub
            If gblnFrmDisp Then WindowState = FormWindowState.Normal
            BeginInvoke(New MethodInvoker(Sub()
                                              Refresh()
                                              sub抽出()
                                              Close()
                                          End Sub))
        End Sub

        ''' <summary>Builds the SELECT that the parameters ask for, with its values as parameters.</summary>
        Friend Function FncSQL(cmdPrm As List(Of KeyValuePair(Of String, Object))) As String
            Dim blnKuri As Boolean = gPara取得(41).blnGetFlag
            Dim blnLines As Boolean = gPara取得(14).blnGetFlag
            Dim strSelect As New List(Of String)
            Dim strWhere As New List(Of String)
            Dim intItems As IEnumerable(Of Integer) = Enumerable.Range(1, UBound(mstr基本列, 1)).Where(Function(intI) mstr基本列(intI, 0) <> "")
            Dim strGroup As List(Of String) = (From intI In intItems Where gPara基本(intI).intGroup >= 0
                                              Order By gPara基本(intI).intGroup Select mstr基本列(intI, 0)).ToList
            For Each intI As Integer In intItems
                If gPara基本(intI).intGroup >= 0 Then strSelect.Add(mstr基本列(intI, 0) & " AS " & mstr基本列(intI, 1))
                If Not gPara基本(intI).blnWhereFlag Then Continue For
                cmdPrm.Add(New KeyValuePair(Of String, Object)("f" & intI, gPara基本(intI).lngFrom))
                If intI = 1 AndAlso blnKuri Then
                    ' The carried balance takes everything dated before the period.
                    strWhere.Add("t.gdate < :f1")
                Else
                    strWhere.Add(String.Format("{0} BETWEEN :f{1} AND :t{1}", mstr基本列(intI, 0), intI))
                    cmdPrm.Add(New KeyValuePair(Of String, Object)("t" & intI, gPara基本(intI).lngTo))
                End If
            Next
            If blnKuri Then
                Dim strSum As List(Of String) = (From kv In mstr繰越列 Where gPara取得(kv.Key).blnGetFlag AndAlso gPara取得(kv.Key).intTotal41 = 1
                                                Select kv.Value).ToList
                strSelect.Add("SUM(" & If(strSum.Count = 0, "0", String.Join(" + ", strSum)) & ") AS TOT1_KURI")
            End If
            For Each kv In If(blnLines, mstr明細列, If(gPara取得(13).blnGetFlag, mstr伝票列, New Dictionary(Of Integer, String)))
                If gPara明細(kv.Key).blnGetFlag Then strSelect.Add(kv.Value)
            Next
            Dim sb As New StringBuilder("SELECT ")
            For Each udt As ヒント項目 In gParaヒント
                sb.Append(udt.strHinto)
            Next
            sb.Append(String.Join(", ", strSelect)).Append(" FROM urtzt t")
            If blnLines Then sb.Append(" JOIN urtzm m ON m.tenpo = t.tenpo AND m.gdate = t.gdate AND m.regno = t.regno AND m.denp = t.denp")
            If strWhere.Count > 0 Then sb.Append(" WHERE ").Append(String.Join(" AND ", strWhere))
            If strGroup.Count > 0 Then
                sb.Append(" GROUP BY ").Append(String.Join(", ", strGroup)).Append(" ORDER BY ").Append(String.Join(", ", strGroup))
            End If
            Return sb.ToString
        End Function

        Private Sub sub抽出()
            Dim cmdPrm As New List(Of KeyValuePair(Of String, Object))
            gblnCancel = True
            mblnCancelAsked = False
            gudtOutTable_1 = New DataTable
            Try
                Dim cmd As New OracleCommand(FncSQL(cmdPrm), gcnnMate)
                For Each kv In cmdPrm
                    cmd.Parameters.Add(New OracleParameter(kv.Key, kv.Value))
                Next
                Using rdr As IDataReader = cmd.ExecuteReader()
                    For intI As Integer = 0 To rdr.FieldCount - 1
                        gudtOutTable_1.Columns.Add(rdr.GetName(intI).ToUpper, rdr.GetFieldType(intI))
                    Next
                    Dim objValues(rdr.FieldCount - 1) As Object
                    While rdr.Read()
                        rdr.GetValues(objValues)
                        gudtOutTable_1.Rows.Add(objValues)
                        If gudtOutTable_1.Rows.Count Mod 100 = 0 Then
                            mlblMsg.Text = "データ抽出中 " & gudtOutTable_1.Rows.Count & " 件"
                            Application.DoEvents()
                        End If
                        If mblnCancelAsked Then Exit Sub
                    End While
                End Using
                gblnCancel = False
            Catch ex As Exception
                gudtOutTable_1.Clear()
            End Try
        End Sub

    End Class

End Namespace

Namespace frmMASTER_GET
    ''' <summary>The master look-up form: the program only hands it the connection.</summary>
    Public Class mfrmMASTER_GET
        Inherits Form

        Public mcnnMate As OracleConnection
    End Class
End Namespace

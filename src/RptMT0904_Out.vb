''' <summary>
''' Prints a statement of sales, returns, payments and a running balance for each store and
''' customer, feeding rows of the shared table gdtbMain to ActiveReports through unbound fields.
''' DataInitialize writes the search conditions and column captions, declares the fields and stamps
''' program, sequence and print time. FetchData then walks the table by index, fills fields by each
''' row's TYPE, and keeps a running balance and group sums in instance fields. Detail_Format
''' bookmarks and shades each row from what FetchData left, and GrpFTK_Format prints the sums and
''' clears them.
''' </summary>
Public Class RptMT0904_Out
    Inherits DataDynamics.ActiveReports.ActiveReport
    ''' <summary>
    ''' Index of the next gdtbMain row FetchData reads; it starts at zero, is advanced once per
    ''' fetched row and is also the value reported to the progress display.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Row counter for alternating detail shading; subChangeColor reads and advances it, and it is
    ''' set back to zero by DataInitialize, by GrpFTK_Format and on opening-balance and slip-total
    ''' rows.
    ''' </summary>
    Private i As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' The row count is captured by the field initializer when the report object is built, so
    ''' gdtbMain must already hold its rows at construction; FetchData stops after this many rows
    ''' and the progress total uses the same number.
    ''' </summary>
    Dim mintDitailMax As Integer = gdtbMain.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer

    Dim mbln1LinePrint As Boolean
    ''' <summary>
    ''' Running balance: taken from the ZAN column of each type 0 row and moved by every type 2 row,
    ''' so each balance printed continues from the one printed before it.
    ''' </summary>
    Private mdecMae_Zan As Decimal = 0
    ''' <summary>
    ''' TYPE of the row fetched last; FetchData sets it and subChangeColor reads it when that same
    ''' record's Detail section formats.
    ''' </summary>
    Private intKUBN As Integer
    ''' <summary>
    ''' Sales, returns and payments summed over type 2 rows since the last GrpFTK footer, which
    ''' prints and then zeroes all three.
    ''' </summary>
    Private mdecSum_Uriage As Decimal = 0
    Private mdecSum_Henpin As Decimal = 0
    Private mdecSum_Nyukin As Decimal = 0

    ''' <summary>
    ''' Row currently being copied into the fields; only FetchData reads it.
    ''' </summary>
    Private mRow_Main As DataRow
#Region " ActiveReports デザイナによって生成されたコード "

    ''' <summary>
    ''' The layout is loaded during construction, so every section and control field is bound before
    ''' any event handler below can run.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    ''' <summary>
    ''' Sections are declared WithEvents so the Handles clauses below attach to the objects
    ''' InitializeReport takes from the loaded layout.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpHTK As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GrpFTK As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing
    'メモ: 以下の手続きは、DataDynamics.ActiveReports のデザインに必要です。
    'DataDynamics.ActiveReports を使用して変更できます。
    'コード エディタを使って変更しないでください。
    Private lblH_KYAKU_NM As DataDynamics.ActiveReports.Label
    Private lblH_KYAKU_CD As DataDynamics.ActiveReports.Label
    Private Label As DataDynamics.ActiveReports.Label
    Private lblH19 As DataDynamics.ActiveReports.Label
    Private lblH20 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    Private lblH21 As DataDynamics.ActiveReports.Label
    Private lblH22 As DataDynamics.ActiveReports.Label
    Private lblH23 As DataDynamics.ActiveReports.Label
    Private lblH24 As DataDynamics.ActiveReports.Label
    Private lblH25 As DataDynamics.ActiveReports.Label
    Private lblH26 As DataDynamics.ActiveReports.Label
    Private lblH27 As DataDynamics.ActiveReports.Label
    Private lblH28 As DataDynamics.ActiveReports.Label
    Private lblH29 As DataDynamics.ActiveReports.Label
    Private lblH30 As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private txtJANNM As DataDynamics.ActiveReports.TextBox
    Private txtTK_KEY As DataDynamics.ActiveReports.TextBox
    Private txtKUBNNM As DataDynamics.ActiveReports.TextBox
    Private txtKUBN As DataDynamics.ActiveReports.TextBox
    Private txtSDATE As DataDynamics.ActiveReports.TextBox
    Private txtDENP As DataDynamics.ActiveReports.TextBox
    Private txtMEMO As DataDynamics.ActiveReports.TextBox
    Private txtNYUKIN As DataDynamics.ActiveReports.TextBox
    Private txtHENPIN As DataDynamics.ActiveReports.TextBox
    Private txtURIAGE As DataDynamics.ActiveReports.TextBox
    Private txtZAN As DataDynamics.ActiveReports.TextBox
    Private txtTK_NYUKIN As DataDynamics.ActiveReports.TextBox
    Private txtTK_HENPIN As DataDynamics.ActiveReports.TextBox
    Private txtTK_URIAGE As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    Private txtTOTAL_M_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Line4 As DataDynamics.ActiveReports.Line

    ''' <summary>
    ''' Loads the embedded layout resource MT0904.RptMT0904_Out.rpx, then binds each section field
    ''' by section name and each control field by its position in that section's Controls
    ''' collection.
    ''' </summary>
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "MT0904.RptMT0904_Out.rpx")
        '初期化
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = CType(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHTK = CType(Me.Sections("GrpHTK"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFTK = CType(Me.Sections("GrpFTK"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        ' These positions must follow the control order saved in the layout: if controls are
        ' added, removed or reordered there, a CType here throws InvalidCastException when the
        ' type differs, or the field points at a different control of the same type.
        Me.lblH_KYAKU_NM = CType(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblH_KYAKU_CD = CType(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label = CType(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblH19 = CType(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblH20 = CType(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblH18 = CType(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblH5 = CType(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblH8 = CType(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lblH3 = CType(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.txtHead = CType(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_CD = CType(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_NM = CType(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lblH21 = CType(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lblH22 = CType(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lblH23 = CType(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lblH24 = CType(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lblH25 = CType(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lblH26 = CType(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lblH27 = CType(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lblH28 = CType(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lblH29 = CType(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lblH30 = CType(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHead.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHead.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHead.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHead.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHead.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHead.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHead.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHead.Controls(72), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHead.Controls(73), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHead.Controls(74), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHead.Controls(75), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHead.Controls(76), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHead.Controls(77), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHead.Controls(78), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHead.Controls(79), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHead.Controls(80), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHead.Controls(81), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHead.Controls(82), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHead.Controls(83), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHead.Controls(84), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHead.Controls(85), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHead.Controls(86), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHead.Controls(87), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHead.Controls(88), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.GrpHead.Controls(89), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHead.Controls(90), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHead.Controls(91), DataDynamics.ActiveReports.Label)
        ' Detail controls 0 to 10 are the per-row boxes whose Visible flags FetchData switches for
        ' each row type.
        Me.txtJANNM = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTK_KEY = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtKUBNNM = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtKUBN = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtSDATE = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtDENP = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtMEMO = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtNYUKIN = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtHENPIN = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtURIAGE = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtZAN = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        ' Group-footer boxes into which GrpFTK_Format writes its three sums.
        Me.txtTK_NYUKIN = CType(Me.GrpFTK.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTK_HENPIN = CType(Me.GrpFTK.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTK_URIAGE = CType(Me.GrpFTK.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.TextBox1 = CType(Me.GrpFTK.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.Line2 = CType(Me.GrpFTK.Controls(4), DataDynamics.ActiveReports.Line)
        ' Report-footer controls; DataInitialize hides the ReportFooter, so nothing in these boxes
        ' is printed.
        Me.txtTOTAL_M_ZENNEN = CType(Me.ReportFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KINGAKU = CType(Me.ReportFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KOSU = CType(Me.ReportFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_ZENNEN = CType(Me.ReportFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KINGAKU = CType(Me.ReportFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KOSU = CType(Me.ReportFooter.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_ZENNEN = CType(Me.ReportFooter.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KINGAKU = CType(Me.ReportFooter.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KOSU = CType(Me.ReportFooter.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.Label7 = CType(Me.ReportFooter.Controls(9), DataDynamics.ActiveReports.Label)
        Me.Line4 = CType(Me.ReportFooter.Controls(10), DataDynamics.ActiveReports.Line)
    End Sub

#End Region

    ''' <summary>
    ''' Runs once before the first FetchData. The order of steps matters: the store check changes a
    ''' flag that sub検索条件設定処理 reads, and every field must be added before a value is assigned to it.
    ''' </summary>
    Private Sub RptMT0904_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        ' Unless the processed store is 99999, the same code FetchData prints as the store total,
        ' item 1 has its To flag cleared, so its condition line shows only the From value.
        If gintIni処理店舗 <> 99999 Then   '計３以外の場合 
            gFrmプリント範囲.gudt項目Data(1).mintToTxtFlag = 0
        End If

        ' With gintIniTotalPage equal to 1, txtPage and Label5 are hidden, txtTotalPage becomes a
        ' running summary over the whole report, and Label6 is moved to 9.66 in report units to
        ' match.
        If gintIniTotalPage = 1 Then    'トータルページ数不要の場合
            Label6.Left = 9.66F
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If

        '検索条件を出力
        Call sub検索条件設定処理()

        'Header項目を設定
        Call subヘッダー項目設定処理()

        ' GrpFTK is forced on so the slip sums print at the end of every group whatever the layout
        ' says, while the report footer is forced off, so its totals boxes never appear.
        GrpFTK.Visible = True               'フッダーは常にOn

        ReportFooter.Visible = False        ' ﾚﾎﾟｰﾄフッダーは常にOFF

        'データフィールドの設定
        Me.Fields.Add("PGMID")              'PGMID
        ' Like PGMID above, each Add creates an unbound field that layout controls read by name;
        ' FetchData fills the row fields for each record, and a field keeps its value until
        ' something assigns it again.
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")               'システム日付
        Me.Fields.Add("TITLE")              'タイトル
        Me.Fields.Add("H_TENPO_CD")
        Me.Fields.Add("H_TENPO_NM")
        Me.Fields.Add("H_KYAKU_CD")
        Me.Fields.Add("H_KYAKU_NM")
        Me.Fields.Add("TK_KEY")
        Me.Fields.Add("SDATE")
        Me.Fields.Add("DENP")
        Me.Fields.Add("KUBN")
        Me.Fields.Add("KUBNNM")
        Me.Fields.Add("JANNM")
        Me.Fields.Add("URIAGE")
        Me.Fields.Add("HENPIN")
        Me.Fields.Add("NYUKIN")
        Me.Fields.Add("ZAN")
        Me.Fields.Add("MEMO")

        ' Row-banding counter, restarted for the new run.
        i = 0

        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' PGMID, VER, SEQ and DATE are set once here and never touched by FetchData, so every page
        ' carries the same values.
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER


        ' The #######0 mask prints at least one digit and adds no leading zeros, so a sequence of
        ' 0 prints as 0 and 42 prints as 42.
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")   'シーケンス
        ' Now is read only once, so every page shows the time data initialization ran rather than
        ' the time the page was rendered.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' The progress total is the same row count that ends FetchData, so slot 1 reaching it
        ' means every row has been fetched.
        gcntFP.mcntFPintPbar(0) = mintDitailMax     'プログレスバー表示用

    End Sub
    '---------------------------------------
    '　機能：データフェッチ時イベント処理
    '
    '　引数：sender  :イベント発生源
    '　　　：eArgs   :イベント発生源
    '
    '　戻値：なし
    '
    '　備考：
    '---------------------------------------
    Private Sub RptMT0904_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData


        ' Rows are read by index from zero and the test is true once mintI equals the row count:
        ' an empty table ends the report on the first call, and a table of 3 rows gives records
        ' for indexes 0, 1 and 2 and EOF on the fourth call.
        If mintI > mintDitailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If
        ' mintI is advanced only at the end, after every field is filled, so the EOF test above
        ' always looks at the next unread row.
        mRow_Main = gdtbMain.Rows(mintI)

        ' The title is copied from gHeaderTitle on every row, so the value current at fetch time
        ' is what prints.
        Me.Fields("TITLE").Value = gHeaderTitle

        ' Both parts are zero-padded to fixed widths, 5 and 13 digits, so each store and customer
        ' pair gives a distinct key: store 1 with customer 23 gives 00001 followed by
        ' 0000000000023, while store 12 with customer 3 gives 00012 followed by 0000000000003,
        ' where plain joining would give 123 for both.
        Me.Fields("TK_KEY").Value = Format(mRow_Main("TENPO"), "00000") & Format(mRow_Main("KYAKUCD"), "0000000000000")
        ' Store 99999 marks store-total rows: they print a blank store code and the fixed name
        ' 店舗合計 instead of a name lookup.
        If CInt(mRow_Main("TENPO")) = 99999 Then
            Me.Fields("H_TENPO_CD").Value = ""              '店舗CD
            Me.Fields("H_TENPO_NM").Value = "店舗合計"      '　　店舗名
        Else
            ' The ####0 mask drops leading zeros, so store 12 prints as 12 while the key above
            ' carries 00012.
            Me.Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")             '店舗CD
            Me.Fields("H_TENPO_NM").Value = gFnc店舗名称取得(CInt(mRow_Main("TENPO")))             '　　店舗名
        End If
        ' The customer name is looked up again on every row, even when the customer is the same as
        ' on the previous row.
        Me.Fields("H_KYAKU_CD").Value = Format(mRow_Main("KYAKUCD"), "############0")           '得意先CD
        Me.Fields("H_KYAKU_NM").Value = gFnc顧客名称取得(CLng(mRow_Main("KYAKUCD")))                             '　　得意先名

        '----------details型
        '   TYPE = 0 : 前残
        '        = 1 : 商品行
        '        = 2 : 日付行
        intKUBN = CInt(mRow_Main("TYPE"))

        ' Fields keep their last value between fetches, so each case hides the controls whose
        ' fields it does not set; otherwise values from an earlier row would reappear on this one.
        Select Case intKUBN
            Case 0                          '前残
                txtSDATE.Visible = False
                txtDENP.Visible = False
                txtKUBN.Visible = False
                txtKUBNNM.Visible = True
                txtJANNM.Visible = False

                txtURIAGE.Visible = False
                txtHENPIN.Visible = False
                txtNYUKIN.Visible = False
                txtZAN.Visible = True
                txtMEMO.Visible = False

                mdecMae_Zan = 0

                ' Opening-balance row: only the caption and the balance show, and the balance
                ' becomes the start of the running total carried by the slip totals that follow.
                Me.Fields("KUBNNM").Value = "<<　前残　>>"
                Me.Fields("ZAN").Value = Format(mRow_Main("ZAN"), "###,###,##0")

                ' CDec needs a numeric ZAN here; a DBNull value raises InvalidCastException rather
                ' than starting from zero.
                mdecMae_Zan = CDec(mRow_Main("ZAN"))


            Case 1              '' 商品行(部課品種商品) (orseq<600000) 

                ' Item lines print only when gblnItem is True, showing the item name and its sales
                ' amount; they add nothing to the group sums or to the running balance.
                If gblnItem = True Then     '商品行選択ありの場合(商品行・伝票計処理)
                    txtSDATE.Visible = False
                    txtDENP.Visible = False
                    txtKUBN.Visible = False
                    txtKUBNNM.Visible = False
                    txtJANNM.Visible = True
                    txtURIAGE.Visible = True
                    txtHENPIN.Visible = False
                    txtNYUKIN.Visible = False
                    txtZAN.Visible = False
                    txtMEMO.Visible = False

                    Me.Fields("JANNM").Value = (mRow_Main("JANNM"))
                    Me.Fields("URIAGE").Value = Format(mRow_Main("URIAGE"), "###,###,##0")
                End If

            ' Slip-total row: every column shows, and its sales, returns and payments are added
            ' both to the group sums that GrpFTK_Format prints and to the running balance.
            Case 2          ' 計(orseq=600000) の処理
                txtSDATE.Visible = True
                txtDENP.Visible = True
                txtKUBN.Visible = True
                txtKUBNNM.Visible = True
                txtJANNM.Visible = True
                txtURIAGE.Visible = True
                txtHENPIN.Visible = True
                txtNYUKIN.Visible = True
                txtZAN.Visible = True
                txtMEMO.Visible = True

                ' The 0000/00/00 mask inserts a slash after the fourth and sixth digits of a
                ' numeric value and zero-fills it to at least eight digits.
                Me.Fields("SDATE").Value = Format(mRow_Main("SDATE"), "0000/00/00")
                Me.Fields("DENP").Value = Format(mRow_Main("DENP"), "#######0")
                Me.Fields("KUBN").Value = Format(mRow_Main("KUBN"), "#0")
                Me.Fields("KUBNNM").Value = mRow_Main("KUBNNM")
                ' The item-name column carries the fixed caption 伝票計 on these rows instead of a
                ' value from the table.
                Me.Fields("JANNM").Value = ("伝票計")
                Me.Fields("URIAGE").Value = Format(mRow_Main("URIAGE"), "###,###,##0")
                ' The sums use the unformatted column values; two slips with sales of 1,200 and
                ' 800 leave mdecSum_Uriage at 2,000 for the footer.
                mdecSum_Uriage = mdecSum_Uriage + CDec(mRow_Main("URIAGE"))
                Me.Fields("HENPIN").Value = Format(mRow_Main("HENPIN"), "###,###,##0")
                mdecSum_Henpin = mdecSum_Henpin + CDec(mRow_Main("HENPIN"))
                Me.Fields("NYUKIN").Value = Format(mRow_Main("NYUKIN"), "###,###,##0")
                mdecSum_Nyukin = mdecSum_Nyukin + CDec(mRow_Main("NYUKIN"))

                ' Returns and payments arrive as positive amounts and are both subtracted, as in
                ' the CSV. Example: opening 10,000, then a slip with URIAGE 3,000, HENPIN 500 and
                ' NYUKIN 2,000 prints 10,500. The next slip continues from 10,500 until another
                ' type 0 row resets it.
                mdecMae_Zan = mdecMae_Zan + CDec(mRow_Main("URIAGE")) - CDec(mRow_Main("HENPIN")) - CDec(mRow_Main("NYUKIN"))
                ' The balance uses the same thousands mask as the amounts, so 1234567 prints as
                ' 1,234,567 and a negative balance keeps its leading minus sign.
                Me.Fields("ZAN").Value = Format(mdecMae_Zan, "###,###,##0")
                Me.Fields("MEMO").Value = (mRow_Main("MEMO"))

        End Select

        ' The index moves past this row only after it is fully filled, so the progress slot counts
        ' rows already handed to the report.
        mintI = mintI + 1
        gcntFP.mcntFPintPbar(1) = mintI         'プログレスバー表示用

        ' The progress display is refreshed once per fetched row.
        gcntFP.cntsubFP_Disp(6)

        ' Clearing EOF hands the filled fields to the report as one more record.
        eArgs.EOF = False

    End Sub
    ''' <summary>
    ''' Each detail adds a bookmark whose backslash splits it into two levels, a store entry with a
    ''' customer entry beneath it, built from the header labels' text at the moment this row
    ''' formats.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        Me.Detail.AddBookmark("(店舗：" & lblH_TENPO_CD.Text & ")" & lblH_TENPO_NM.Text &
            "\(得意先：" & lblH_KYAKU_CD.Text & ")" & lblH_KYAKU_NM.Text)

        ' Shading is chosen after FetchData has already set intKUBN for this same record.
        Call subChangeColor()

    End Sub
    Private Sub subChangeColor()
        ' gblnItem picks the banding scheme: with item lines the item rows alternate while opening
        ' and slip-total rows have fixed colors; without them the slip totals alternate instead.
        If gblnItem = True Then   'フォーマットに価格が含まれる場合？条件でこの場合のみ１行となる
            Select Case intKUBN
                Case 0
                    ' Resetting i after the opening balance makes the first item row that follows
                    ' print White.
                    Me.Detail.BackColor = Color.WhiteSmoke
                    i = 0       'インデックスを0
                Case 1
                    ' i starts at 0, so the first item row is White; opening balance, three item
                    ' lines and a slip total shade as WhiteSmoke, White, WhiteSmoke, White,
                    ' Gainsboro, and the next slip's item lines start again at White.
                    If i Mod 2 = 0 Then
                        Me.Detail.BackColor = Color.White
                    Else
                        Me.Detail.BackColor = Color.WhiteSmoke
                    End If
                    i = i + 1

                Case 2
                    Me.Detail.BackColor = Color.Gainsboro
                    i = 0       'インデックスを0

            End Select
        Else
            ' Type 1 rows have no case in this branch, so they keep the color of the row before
            ' and do not advance i.
            Select Case intKUBN
                Case 0
                    Me.Detail.BackColor = Color.WhiteSmoke
                    i = 0       'インデックスを0

                Case 2
                    ' Opening balance then three slip totals shade as WhiteSmoke, White,
                    ' WhiteSmoke, White.
                    If i Mod 2 = 0 Then
                        Me.Detail.BackColor = Color.White
                    Else
                        Me.Detail.BackColor = Color.WhiteSmoke
                    End If
                    i = i + 1
            End Select
        End If
    End Sub

    '*********************************************************************************
    '   機能：　ヘッダー項目設定処理
    '   引数：  なし
    '   戻値：  なし
    '*********************************************************************************
    Private Sub subヘッダー項目設定処理()

        ' Only element 1 of the header caption table is used.
        Dim IntLcount As Integer = 1

        ' The 30 captions go to lblH1 through lblH30 in number order, matching the HeaderNm member
        ' with the same number.
        lblH1.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm1
        lblH2.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm2
        lblH3.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm3
        lblH4.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm4
        lblH5.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm5
        lblH6.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm6
        lblH7.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm7
        lblH8.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm8
        lblH9.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm9
        lblH10.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm10
        lblH11.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm11
        lblH12.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm12
        lblH13.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm13
        lblH14.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm14
        lblH15.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm15
        lblH16.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm16
        lblH17.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm17
        lblH18.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm18
        lblH19.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm19
        lblH20.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm20
        lblH21.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm21
        lblH22.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm22
        lblH23.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm23
        lblH24.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm24
        lblH25.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm25
        lblH26.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm26
        lblH27.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm27
        lblH28.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm28
        lblH29.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm29
        lblH30.Text = gudt帳票ヘッダー項目Data(IntLcount).mstrHeaderNm30

    End Sub
    '*********************************************************************************
    '   機能：検索条件に関する設定
    '*********************************************************************************
    Private Sub sub検索条件設定処理()
        ' Two passes: the first gathers the From and To text of every enabled range item into
        ' udtFromTo, and the second writes those texts into the condition labels according to each
        ' item's layout index.
        Dim intROOP As Integer = 0
        Dim intKBN As Integer = 0

        Dim udtFromTo() As FromToData
        ' Slot 0 is never filled; slots start at 1 and grow by one per enabled item, so slot n
        ' holds the nth enabled item, not item n. With items 1, 3 and 5 enabled, slot 1 holds item
        ' 1, slot 2 item 3 and slot 3 item 5.
        ReDim udtFromTo(0)

        ' Items are visited in number order from 1 to 15, which fixes the order of the slots.
        For intROOP = 1 To 15

            With gFrmプリント範囲
                Select Case intROOP
                    Case 1      '店舗範囲From-To
                        ' mintFlag equal to 1 marks an enabled item; each case copies the From and
                        ' To text boxes for that item from gFrmプリント範囲.
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ' ReDim Preserve keeps the slots filled so far while adding one more
                            ' at the end.
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt店舗From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt店舗To.Text
                        End If
                    Case 2      '年月From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt年月From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt年月To.Text
                        End If
                    Case 3      '日付From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt日付From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt日付To.Text
                        End If
                    Case 4      '大分類From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt大分類From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt大分類To.Text
                        End If
                    Case 5      '分類From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt分類From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt分類To.Text
                        End If
                    Case 6      '部門From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt部門From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt部門To.Text
                        End If
                    Case 7      '仕入先From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt仕入先From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt仕入先To.Text
                        End If
                    Case 8      'メーカーFrom-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txtメーカーFrom.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txtメーカーTo.Text
                        End If
                    Case 9      '商品From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt商品From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt商品To.Text
                        End If
                    Case 10     '得意先From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt得意先From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt得意先To.Text
                        End If
                    Case 11     '担当者From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt担当者From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt担当者To.Text
                        End If
                    Case 12     'クラスFrom-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txtクラスFrom.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txtクラスTo.Text
                        End If
                    Case 13     '委託From-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txt委託From.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txt委託To.Text
                        End If
                    Case 14     'レポートFrom-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txtレポートFrom.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txtレポートTo.Text
                        End If
                    Case 15     'レジFROM-To
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            intKBN = intKBN + 1
                            ReDim Preserve udtFromTo(intKBN)
                            udtFromTo(intKBN).strFrom = gFrmプリント範囲.txtレジFrom.Text
                            udtFromTo(intKBN).strTo = gFrmプリント範囲.txtレジTo.Text
                        End If
                End Select
            End With
        Next


        ' レイアウトに合わせて検索条件を出力
        For intROOP = 1 To 15

            With gFrmプリント範囲
                ' The label set is chosen by mintIndex, not by item number, so an item's place on
                ' the page comes from its data; indexes other than 1, 3, 4 and 5 write nothing
                ' here.
                Select Case .gudt項目Data(intROOP).mintIndex
                    Case 1
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            ' The separator and To label show only when mintToTxtFlag is 1;
                            ' DataInitialize clears that flag for item 1 unless the processed
                            ' store is 99999.
                            If .gudt項目Data(intROOP).mintToTxtFlag = 1 Then
                                lbl1Kara.Visible = True
                                lbl1To.Visible = True
                                ' Index 1 always reads slot 1, the first enabled item, whichever
                                ' item that is.
                                lbl1To.Text = udtFromTo(1).strTo
                            End If
                            lbl1.Visible = True
                            lbl1From.Visible = True
                            ' Asterisks are removed from the item name before it becomes the
                            ' caption.
                            lbl1.Text = Replace(.gudt項目Data(intROOP).mstrName, "*", "")
                            lbl1From.Text = udtFromTo(1).strFrom
                        End If

                    Case 3, 4
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            If .gudt項目Data(intROOP).mintToTxtFlag = 1 Then
                                ' The From text of slot 5 chooses the form: when it converts to 0
                                ' the base date range of slot 3 is shown with its To part,
                                ' otherwise the closing day of slot 5 is shown alone, with
                                ' separator and To hidden.
                                If CInt(udtFromTo(5).strFrom) = 0 Then
                                    lbl2Kara.Visible = True
                                    lbl2To.Visible = True
                                    lbl2To.Text = udtFromTo(3).strTo

                                Else
                                    lbl2Kara.Visible = False
                                    lbl2To.Visible = False
                                    lbl2To.Text = udtFromTo(5).strTo
                                End If
                            End If
                            lbl2.Visible = True     'タイトル
                            lbl2From.Visible = True

                            ' 基準日付 captions the slot 3 range and 締日 the slot 5 value; cases 3 and
                            ' 4 write the same labels from the same slots, so when both are
                            ' present the later item overwrites the title and From text with equal
                            ' values.
                            If CInt(udtFromTo(5).strFrom) = 0 Then    '締日指定がなければ
                                lbl2.Text = "基準日付"
                                lbl2From.Text = udtFromTo(3).strFrom

                            Else
                                lbl2.Text = "締日"
                                lbl2From.Text = udtFromTo(5).strFrom
                            End If
                        End If


                    ' Index 5 prints slot 4, the fourth enabled item, on the third label set, with
                    ' its To part shown only when mintToTxtFlag is 1.
                    Case 5
                        If .gudt項目Data(intROOP).mintFlag = 1 Then
                            If .gudt項目Data(intROOP).mintToTxtFlag = 1 Then
                                lbl3Kara.Visible = True
                                lbl3To.Visible = True
                                lbl3To.Text = udtFromTo(4).strTo
                            End If
                            lbl3.Visible = True
                            lbl3From.Visible = True
                            lbl3.Text = Replace(.gudt項目Data(intROOP).mstrName, "*", "")
                            lbl3From.Text = udtFromTo(4).strFrom
                        End If
                End Select
            End With

        Next

    End Sub


    ''' <summary>
    ''' Prints the sums gathered from slip-total rows since the previous footer, so slips with sales
    ''' of 3,000 and 1,500 print 4,500 in the sales box.
    ''' </summary>
    Private Sub GrpFTK_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTK.Format
        txtTK_URIAGE.Text = Format(mdecSum_Uriage, "###,###,##0")                   '売上
        txtTK_HENPIN.Text = Format(mdecSum_Henpin, "###,###,##0")                   '返品
        txtTK_NYUKIN.Text = Format(mdecSum_Nyukin, "###,###,##0")                   '入金

        ' Zeroing here is what makes the sums per group; without it each footer would show the
        ' total of all groups printed so far.
        mdecSum_Uriage = 0
        mdecSum_Henpin = 0
        mdecSum_Nyukin = 0

        ' Banding restarts with the next group, so its first alternating row prints White.
        i = 0       'インデックスを0

    End Sub

End Class

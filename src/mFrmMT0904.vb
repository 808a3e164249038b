' Builds a receivables ledger for each customer, with sales, returns, payments and a running
' balance. The form loads settings, shares one database connection with the helper objects, and
' turns the screen-definition XML into item, check-box, radio and header arrays, writing a default
' file first when none exists. It then hands those arrays to the modal range dialog gFrmプリント範囲.
' Function keys pressed there come back through gFrmプリント範囲_Out, which picks customers and date
' ranges, fetches balances, slip totals and optional item lines through gFrm買掛売掛明細 into gdtbMain,
' sorts it, then outputs it. mdecRec_Cnt carries success between these steps.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization

Imports clsCOMMDB
Imports clsSystm
Imports System.Text
Imports Frm買掛売掛明細

''' <summary>
''' The form itself is only a host and has no input of its own. All user input happens in
''' gFrmプリント範囲, and this form closes as soon as that dialog returns.
''' </summary>
Public Class mFrmMT0904
    Inherits System.Windows.Forms.Form

#Region "フォーム 定数定数"
    '/*-----------------------------------*/
    '/ フォーム 定数定数                  /
    '/*-----------------------------------*/
    Private mblnDBOpen As Boolean
    '画面定義 XML ﾌｧｲﾙ 設定
    Private mstr画面定義_File As String = "\INI\MT0904_売掛元帳.xml"    '画面定義XMLﾌｧｲﾙ
    Private mstrXml画面定義_File As String                                            'XML画面定義ファイル名(フルパス)
    ''' <summary>
    ''' Used both when reading and when writing the definition file, so that the Japanese labels and
    ''' captions read back exactly as they were written.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = _
    System.Text.Encoding.GetEncoding("Shift_JIS")    'XMLﾌｧｲﾙ 文字ｺｰﾄﾞ:Shift_JIS
    ''' <summary>
    ''' Holds the deserialized definition rows. Each field is one comma-separated string, which
    ''' subXml_to_項目Data splits into the global item arrays.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData                                 '
    ''' <summary>
    ''' Bound to XmlData. Serialize and Deserialize therefore map each public field of that
    ''' structure to an XML element of the same name.
    ''' </summary>
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Acts as a go/stop flag, not a row count. It is set to the selected-customer count, then to 1
    ''' after each fetch step that finishes, and to 0 on cancel or when no customers are found.
    ''' Callers test it for &gt; 0 before any output.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0
    Dim mTxtBox As NnsTextBox.NnsTextBox
    '
    Dim mintTag As Integer
    ''' <summary>
    ''' Raw command-line text captured in Load before the definition is read. subXml_to_項目Data
    ''' splits it on commas into gudtCommandData(1) to (5).
    ''' </summary>
    Dim mstrCommand As String
    Dim mintStepCo As Integer
    Dim mintZan_S As Integer
    Dim mintSiire As Integer
    Dim mintHenpin As Integer
    Dim mintTax As Integer
    Dim mintSonota As Integer
    Dim mintHarai As Integer
    Dim mintZan_E As Integer

#End Region
#Region "項目定数定義 "
    '/*-----------------------------------*/
    '/ 項目定数定義                      /
    '/*-----------------------------------*/

    'フェンクションキー定数
    Const C_F終了 = 1
    ''' <summary>
    ''' These values index the CntFP arrays and Fkey, and the same numbers come back as the argument
    ''' e of gFrmプリント範囲_Out. C_F担当 and C_F設定 are captioned F1 and F5 although their indexes are 13
    ''' and 17.
    ''' </summary>
    Const C_F中止 = 3
    Const C_F印刷 = 5
    Const C_F即印刷 = 6
    Const C_FＰＤＦ = 7
    Const C_FＣＳＶ = 8
    Const C_F実行 = 12
    Const C_F担当 = 13
    Const C_F設定 = 17


    'ラヂオボックス
    Const C_RBN1_1 = 31
    Const C_RBN1_2 = 32
    Const C_RBN1_3 = 33
    Const C_RBN1_4 = 34
    Const C_RBN1_5 = 35
    Const C_RBN1_6 = 36
    Const C_RBN2_1 = 41
    Const C_RBN2_2 = 42
    Const C_RBN2_3 = 43
    Const C_RBN2_4 = 44
    Const C_RBN2_5 = 45
    Const C_RBN2_6 = 46
    Const C_RBN3_1 = 51
    Const C_RBN3_2 = 52
    Const C_RBN3_3 = 53
    Const C_RBN3_4 = 54
    Const C_RBN3_5 = 55
    Const C_RBN3_6 = 56
    '項目定数
    Const C_店舗 = 1
    ''' <summary>
    ''' Slot numbers in gudt項目Data, filled by sub各項目定義変換処理. Slot 0 holds the title row, whose Memo1
    ''' becomes gHeaderTitle. C_担当者変更 is not a slot that the converter fills.
    ''' </summary>
    Const C_年月 = 2
    Const C_日付 = 3
    Const C_大分 = 4
    Const C_分類 = 5
    Const C_部門 = 6
    Const C_仕入先 = 7
    Const C_メーカー = 8
    Const C_商品 = 9
    Const C_得意先 = 10
    Const C_担当者 = 11
    Const C_担当者変更 = 91
    Const C_クラス = 12
    Const C_委託 = 13
    Const C_レポート = 14
    Const C_レジ = 15
    Const C_締日 = 16
    'Ｆｒｏｍ項目定数定数
    Const C_店舗F = 1
    ''' <summary>
    ''' Each From/To pair follows the item number n as 2n-1 and 2n. For example, 店舗 (1) gives From 1
    ''' and To 2, and 得意先 (10) gives From 19 and To 20.
    ''' </summary>
    Const C_年月F = 3
    Const C_日付F = 5
    Const C_大分F = 7
    Const C_分類F = 9
    Const C_部門F = 11
    Const C_仕入先F = 13
    Const C_メーカーF = 15
    Const C_商品F = 17
    Const C_得意先F = 19
    Const C_担当者F = 21
    Const C_クラスF = 23
    Const C_委託F = 25
    Const C_レポートF = 27
    Const C_レジF = 29
    'Ｔｏ項目定数定数
    Const C_店舗T = 2
    Const C_年月T = 4
    Const C_日付T = 6
    Const C_大分T = 8
    Const C_分類T = 10
    Const C_部門T = 12
    Const C_仕入先T = 14
    Const C_メーカーT = 16
    Const C_商品T = 18
    Const C_得意先T = 20
    Const C_担当者T = 22
    Const C_クラスT = 24
    Const C_委託T = 26
    Const C_レポートT = 28
    Const C_レジT = 30
    'チェック項目定数定数
    Const C_チェック1 = 1
    ''' <summary>
    ''' Slots in gudtチェックボックス項目Data. Slot 1 holds the store-output choice (individual stores or
    ''' store total), and slot 2 holds the item-line choice.
    ''' </summary>
    Const C_チェック2 = 2
    'ラヂオボックス項目定数定数
    Const C_ラジオ1 = 1
    Const C_ラジオ2 = 2
    Const C_ラジオ3 = 3
    'ヘッダー項目定数定数
    Const C_ヘッダー1 = 1
    ''' <summary>
    ''' Slots in gudt帳票ヘッダー項目Data. Slot 4 is filled from a row whose names are all empty.
    ''' </summary>
    Const C_ヘッダー2 = 2
    Const C_ヘッダー3 = 3
    Const C_ヘッダー4 = 4
    '帳票名称定数
    Const C_基本 = 0
    Const C_バラ = 1
    'ＰＧＭ関連定数定数
    Const C_P部門売上 = 1
    Const C_P商品売上 = 1
    Const C_Pメーカー売上 = 1


#End Region

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment. Application.Run keeps the process alive
    ''' until this form closes, which Shown does once the range dialog returns.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New mFrmMT0904)
    End Sub

#Region "フォームを閉じる処理 "

    '/*-----------------------------------*/
    '/ フォームを閉じる処理                /
    '/*-----------------------------------*/
    Private Sub mFrmMT0904_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Staff code and level are written back in fixed formats, so staff 42 is stored as
        ' "00042". The last CSV folder is also stored, so the next run can start there when
        ' XmlCSV_WRITE_Last is 1.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        ' The common shutdown runs before the connection is closed and before the shared objects
        ' are dropped, so it can still use them.
        gobjCommDB.psb共通終了()

        ' The connection is closed only when Load opened it here. A connection that was already
        ' open when Load ran is left to whoever opened it.
        If mblnDBOpen Then '20150714
            gobjCommDB.mcnnMate.Close()
        End If

        ' All shared objects are released, so nothing below can be used once the form has closed.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjSystm = Nothing
        gobjSname = Nothing
        gFrmMs_Get = Nothing
        gFrm買掛売掛明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub


#End Region
#Region "フォームロード "

    '/*-----------------------------------*/
    '/ フォームロード                      /
    '/*-----------------------------------*/
    Private Sub mFrmMT0904_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                            Handles Me.Load
        'フォームロード時処理


        gstrVER = "Ver " & Me.ProductVersion
        ' The startup folder is the base for the screen-definition path and is handed to
        ' gobjCommDB before the common start routine runs.
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath

        gobjCommDB.mstrPATH = gstrAPL_PATH                    'プログラムのある場所

        '共通開始処理
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            ' End stops the process at once, so FormClosed and its settings write-back do not run
            ' on this path.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        'データベースをオープン 
        If mcnnMate.State = ConnectionState.Closed Then
            ' If the global connection is closed, gobjCommDB opens one and this form adopts and
            ' owns it. Otherwise the open connection is lent to gobjCommDB and marked as not
            ' owned.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True '20150714
        Else
            '20150714
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
            '20150714
        End If

        'インスタンスにもセット
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every helper and sub-form gets the same connection. This must happen before the master
        ' lookups further down in Load (other names, system master) and before any fetch step.
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm買掛売掛明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        'インスタンスにもセット
        gobjTenpo.mobjcommDB = gobjCommDB
        ' The helpers also get the common object itself, so their messages and paths come from the
        ' same settings.
        gobjBumon.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSname.mobjCommDB = gobjCommDB
        gobjKmf.mobjCommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '共通の日付をセットします。
        gobjCommDB.pfcGetSysdate()

        'スタート時刻等の取得
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time


        'Config(INI)情報を読み込み
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Settings are copied into globals once. Later code, such as the CSV folder choice, the
        ' processing-store restriction and the printer, reads these globals rather than Xml初期設定.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者

        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動

        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level

        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック

        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord

        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        'その他名称から商品店舗ロックを取得
        gintSyohnTenpoLock = 0
        ' The lock value defaults to 0 and takes VALUE1 from the other-name record only when the
        ' lookup succeeds. The keys set here select that record.
        With gobjSname                           'その他名称取得
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40

            If .fncその他名_get() Then
                gintSyohnTenpoLock = .mudtSNAME(0).mdecVALUE1
            End If
        End With
        ' Passed to the product helper so that product-name lookups for item lines use the same
        ' lock.
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock

        ' Must be read before subXml_画面定義_Read, because the conversion at the end of that routine
        ' splits mstrCommand into gudtCommandData.
        mstrCommand = Command()
        'XMLから設定を取得します
        subXml_画面定義_Read()
        If Me.IsDisposed Then Exit Sub      '画面定義ファイルが読めずに閉じた

        ' The system master is cleared, keyed by company and read. Its start month and closing day
        ' are kept in gint期首 and gint締日 for subDate_get.
        gobjSystm.subシステム_Clear_All()               'システムマスター
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' Builds the empty gdtbMain schema once. Later runs only remove rows or swap in a clone,
        ' so the columns and the key stay the same.
        Call subMainDataTable_Set()

    End Sub
#End Region
#Region "印刷範囲オープン処理 "

    '/*-----------------------------------*/
    '/ gFrmプリント範囲 イベント          /
    '/*-----------------------------------*/
    Private Sub gFrmプリント範囲_ShownGo()
        ' A fixed processing store (anything but 99999) turns off the store item's To-box flag. It
        ' also selects the year-month From text, so typing replaces it.
        If gintIni処理店舗 <> 99999 Then
            gFrmプリント範囲.gudt項目Data(C_店舗).mintToTxtFlag = 0
            gFrmプリント範囲.txt年月From.SelectAll()
        End If
    End Sub
    '/*-----------------------------------*/
    '/ Form_Show                         /
    '/*-----------------------------------*/
    Private Sub FrmMT0904_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Loop index used to copy the first 24 key flags into Fkey.
        Dim i As Integer

        If Me.IsDisposed Then Exit Sub      '画面定義ファイルが読めずに閉じた
        With gFrmプリント範囲
            ' Wires the dialog's events back to this form. Shown is raised only once per form, so
            ' each handler is added once.
            AddHandler .Frmプリント範囲_Out, AddressOf Me.gFrmプリント範囲_Out                      'プリント範囲 e

            AddHandler .Frmプリント範囲_TxtIn, AddressOf Me.gFrmプリント範囲_TxtIn                  'プリント範囲 e
            AddHandler .Frmプリント範囲_ShownGo, AddressOf Me.gFrmプリント範囲_ShownGo              'プリント範囲 e

            .mstr画面定義_File = mstr画面定義_File

            ' Arrays are reference types, so the assignment after each ReDim makes the dialog
            ' share this form's array rather than the newly allocated one. Changes made on either
            ' side, such as the default check below, are seen by both.
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            .gudtCommandData = gudtCommandData

            'チェックボックス
            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            'ラジオボックス
            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data

            ' With the default title "売 掛 元 帳", trailing spaces are trimmed, then full- and
            ' half-width spaces are removed. The window text becomes gstrPGMID followed by "売掛元帳".
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            ' Header panel slots 0 to 8 carry the title, name, version, store, terminal and staff.
            ' Slot 11 gets the printer only when the definition names one.
            .CntHP.mcntHP_Init()                                '
            .CntHP.mcntHP_NAME(0) = gHeaderTitle      '
            .CntHP.mcntHP_NAME(1) = gstrName   '
            .CntHP.mcntHP_NAME(2) = gstrVER            '
            .CntHP.mcntHP_NAME(3) = "店舗番号:"        '
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0") '
            .CntHP.mcntHP_NAME(5) = "端末番号:"                  '
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0") '
            .CntHP.mcntHP_NAME(7) = "担当者:"                    '
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0") '
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター    '
            End If
            .CntHP.mcntHP_Disp()                                '

            ' For each key the panel holds an enabled flag, a key label, a button caption and two
            ' colours. F5 is captioned 表示 (preview) and F6 即印字 (direct print).
            .CntFP.mcntFP_Init()
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True                                       'F1
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black

            ' F3, F8, F12, F13 and F17 start disabled in the panel arrays. Some of them are
            ' switched on again further down through Fkey.
            .CntFP.mcntFPintF_FUNC(C_F中止) = False                                      'F3
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red

            .CntFP.mcntFPintF_FUNC(C_F印刷) = True                                       'F5
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示

            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True                                     'F6
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True                                     'F7
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ


            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = False                                   'F8
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(C_F実行) = False                                     'F12
            .CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
            .CntFP.mcntFPstrB_NAME(C_F実行) = "実行"
            .CntFP.mcntFPcolBColor(C_F実行) = System.Drawing.Color.White               '背景色：白
            .CntFP.mcntFPcolFColor(C_F実行) = System.Drawing.Color.Black               '前景色：黒

            .CntFP.mcntFPintF_FUNC(C_F担当) = False                                      'F1
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(C_F設定) = False                                      'F5
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = System.Drawing.Color.Black
            '
            For i = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next i

            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            ' The staff number is shown again in five-digit form, so 7 first appears as "7" and
            ' then as "00007".
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")   '
            .CntHP.mcntHP_Disp()

            ' After the first display these overrides enable F1, F3, F5, F6, F7, F8, F13 and F17.
            ' F12 keeps the False copied above, and subFkey_Function applies the new state.
            .Fkey(C_F終了) = True            '       

            .Fkey(C_F中止) = True            '       
            .Fkey(C_F印刷) = True            '      
            .Fkey(C_F即印刷) = True            '      
            .Fkey(C_FＰＤＦ) = True            '      
            .Fkey(C_FＣＳＶ) = True            '      
            .Fkey(C_F担当) = True            '      

            .Fkey(C_F設定) = True            '      
            .subFkey_Function()

            ' The store-total option of the first check box starts checked. Fnc実行条件チェック later
            ' reads it as gblnTenpo_All.
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True

            ' The range form is the working screen. This form stays disabled and tiny, and closes
            ' as soon as that dialog returns (enabled first: Mono ignores Close on a disabled form).
            .ShowDialog()
            Me.Enabled = True
            Me.Close()

        End With

    End Sub
#End Region
#Region "起動パラメータ処理 "
    '/*-----------------------------------*/
    '/ 起動パラメータ処理                  /
    '/*-----------------------------------*/
    Private Sub subCommand_処理()
        ' Works only when the second radio group is in use (Flag 1). The first command parameter
        ' picks which of its six options is checked: "3" checks option 3. A missing, non-numeric,
        ' zero or out-of-range value checks option 6.
        With gFrmプリント範囲
            If .gudtラジオボックス項目Data(C_ラジオ2).mintFlag = 1 Then
                ' Comparing a String to Nothing with = treats Nothing as an empty string, so an
                ' empty first parameter also falls through to option 6.
                If gudtCommandData(1).mstrConnand = Nothing Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                Else
                    If IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                    Else
                        If CInt(gudtCommandData(1).mstrConnand) = 0 Then
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                        Else
                            Select Case CInt(gudtCommandData(1).mstrConnand)
                                Case 1
                                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm1_Chk = True

                                Case 2
                                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm2_Chk = True

                                Case 3
                                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True

                                Case 4
                                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm4_Chk = True

                                Case 5
                                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm5_Chk = True

                                Case 6
                                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True

                                Case Else
                                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True

                            End Select
                        End If
                    End If
                End If
            End If

        End With

    End Sub
#End Region
#Region "画面定義ファイルの読み込み "

    '/*-----------------------------------*/
    '/ 画面定義ファイルの読み込み          /
    '/*-----------------------------------*/

    Private Sub subXml_画面定義_Read()

        ' With the default relative path, the file is <startup folder>\INI\MT0904_売掛元帳.xml.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        ' An existing file is deserialized. A missing file is first written with defaults by
        ' subXML_NoFile, and both paths end in the same conversion.
        If System.IO.File.Exists(mstrXml画面定義_File) Then

            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' Deserialize returns Object, and Option Strict Off lets it be assigned to the
                ' XmlData field without a cast.
                Me.mXml画面定義 = serializer.Deserialize(sr)

                ' The reader is closed before the conversion. A conversion that throws, for
                ' example on a row with too few comma fields, also lands in the Catch, which shows
                ' a message and closes the form. Load and Shown then stop on IsDisposed.
                sr.Close()
                'XMLファイルを読込フィールドに移し変える
                subXml_to_項目Data()
            Catch ex As Exception

                With gobjCommDB
                    ' The message is shown only when message 90 can be looked up. The form is
                    ' closed either way.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                sr.Close()
                Me.Enabled = True       'Mono ignores Close on a disabled form
                Me.Close()

            End Try
        Else
            'XMLファイルのない時の処理をいれます。
            Call subXML_NoFile()
            'XMLファイルを読込フィールドに移し変える
            subXml_to_項目Data()

        End If
    End Sub
    '/*-----------------------------------*/
    '/ ＸＭＬダミーファイル作成(1回のみ)   /
    '/*-----------------------------------*/
    Private Sub subXML_NoFile()

        '   /*------------------------------------------*/
        '   /  項目定義                               /
        '   /* Dummy:使用:プリント名称:Flag:Key:ラベル名称: */
        '   /*:間隔X:間隔Y:初期表示位置X:初期表示位置Y*/
        '   /*:タブストップ:タブオーダー:キー設定:備考設定 */
        '   /* Caption:Memo:Font:ForeColor:BackColor  */
        '   /*------------------------------------------*/
        With mXml画面定義
            ' Each item row is comma-separated. Field 0 is a label the converter skips, and fields
            ' 1 to 18 follow the header row: Name, Flag, Key, PosX, PosY and so on up to Memo2.
            ' For 店舗 this gives Flag 1, Key 1, InitTo 99999 and MaxByte 5 once the zero-padded
            ' text is converted to numbers.
            .Xml名称 = "Dummy,Name              ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
            ' The title row's Memo1 field (field 17) is the report title that Shown reads back as
            ' gHeaderTitle.
            .Xmlタイトル = "Use   ,             ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,売 掛 元 帳                                ,                  ,"
            .Xml店舗 = "Use   　　,店舗コード*: ,0001,001,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
            .Xml年月 = "Use       ,基準年月*:   ,0001,002,0220,0176,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
            .Xml日付 = "Use       ,基準日付*:   ,0001,003,0220,0201,0003,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000099999999,0000000008,00000000,日付を設定してください。                                   ,                  ,"
            .Xml大分類 = "Notuse  ,大分類*:     ,0000,004,0220,0232,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
            .Xml分類 = "Notuse    ,分類*:       ,0000,005,0220,0232,0000,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
            .Xml部門 = "Notuse    ,部門*:       ,0000,006,0220,0282,0000,0001,0005,00001,0000,部門                  ,000000000,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
            .Xml仕入先 = "NotUse  ,仕入先*:     ,0000,007,0220,0293,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
            .Xmlメーカー = "Notuse,メーカー*:   ,0000,008,0220,0382,0000,0001,0009,00001,0000,メーカー              ,000000000,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
            .Xml商品 = "Notuse    ,商品*:       ,0000,009,0220,0332,0000,0001,0101,00001,0000,商品　　              ,000000000,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
            .Xml得意先 = "Use     ,得意先*:     ,0001,010,0220,0293,0005,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
            .Xml担当者 = "Notuse  ,担当者*:   　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
            .Xmlクラス = "Notuse  ,クラス*:   　,0000,012,0220,0432,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
            .Xml委託 = "Notuse    ,委託   :     ,0000,013,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
            ' Its From box is read by sub対象得意先条件取得 as the closing-day selector. 0 keeps the date
            ' range as typed, and any other value makes each customer's range come from its
            ' closing days.
            .Xmlレポート = "Use　 ,締日 :    　 ,0001,015,0220,0236,0004,0001,0999,00001,0001,00-基準日付 ??-締日基準 ,000000000,0000000000000,0000000009999,0000000002,00000001,締日を設定してください。０＝基準日付範囲　？？＝締日　９９＝月末,                  ,"
            .Xmlレジ = "NotUse    ,レジ番号 :   ,0000,015,0220,0480,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
            ' Check-box row layout: use flag, group caption, X, Y, width, height, then six groups
            ' of (flag, X, Y, caption). Only 個別店舗 and 店舗合計 of the first row are enabled.
            .Xmlチェック1 = "Use     ,1,プリント店舗  ,220,430,590,062,1,152,024,個別店舗  ,1,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"   'チェックボックス
            .Xmlチェック2 = "Use     ,1,明細プリント  ,220,500,590,062,1,152,024,明細行プリントする,0,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"   'チェックボックス
            'ラジオボックス
            .Xmlラジオ1 = "　使用禁止,0,対象項目  　  ,020,114,190,180,1,040,040,部門別    ,1,040,080,商品別    ,1,040,120,メーカー別,0,040,150,クラス別  ,0,588,024,NotUse    ,0,588,024,NotUse  ,,,"                 'ラジオボックス
            ' Every default radio row has 0 in field 1, so with these defaults no radio group is
            ' in use and subCommand_処理 changes nothing.
            .Xmlラジオ2 = "　使用禁止,0,対象カレンダー,020,114,190,220,1,040,040,部　門    ,1,040,080,商　品    ,1,040,120,メーカー  ,0,040,160,４半期    ,0,040,200,年　次    ,1,040,240,期間指定,,," 'ラジオボックス
            .Xmlラジオ3 = "　使用禁止,0,月範囲は      ,220,480,590,062,1,152,024,カレンダー,1,338,024,締日単位  ,0,040,110,NotUse    ,0,040,150,NotUse    ,0,040,190,NotUse    ,0,060,240,NotUse  ,,,"                 'ラジオボックス
            '各ヘッダー名
            .Xml帳票ヘッダーA = "Dummy,伝票日付,伝票番号,取引区分,明細部（商・部）,売掛売上,売掛返品,売掛入金,残高,備考,,,,,,,,,,,,,,,,,,,,,,,"
            ' Header rows skip field 0 and are read from field 1 to field 30. Each header string
            ' therefore needs at least 31 comma-separated fields.
            .Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーC = "Dummy,商品,商品名称,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
            ' An empty printer leaves header slot 11 unset and gstrPrinterNm empty.
            .Xmlプリンター = ""
        End With
        'XMLファイルを書き込む
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' The default definition is written with the same encoding as the reader, replacing any
        ' file at that path. Later runs then load it instead of rebuilding it.
        serializer.Serialize(sw, Me.mXml画面定義)
        sw.Close()


    End Sub
    '/*-----------------------------------*/
    '/XMLファイルを読込項目Dataに移し変える/
    '/*-----------------------------------*/
    Private Sub subXml_to_項目Data()
        Dim strXmlData() As String

        gudt項目Data(0).mintHome = 14

        '項目定義名
        strXmlData = Split(mXml画面定義.Xmlタイトル, ",")

        ' Each row is split and stored into the slot given by its constant. Only the command line,
        ' handled last, depends on state set elsewhere (mstrCommand from Load).
        Call sub各項目定義変換処理(strXmlData, 0)
        strXmlData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strXmlData, C_店舗)

        strXmlData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strXmlData, C_年月)

        strXmlData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strXmlData, C_日付)

        strXmlData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strXmlData, C_大分)

        strXmlData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strXmlData, C_分類)

        strXmlData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strXmlData, C_部門)

        strXmlData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strXmlData, C_仕入先)

        strXmlData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strXmlData, C_メーカー)

        strXmlData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strXmlData, C_商品)

        strXmlData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strXmlData, C_得意先)

        strXmlData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strXmlData, C_担当者)

        strXmlData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strXmlData, C_クラス)

        strXmlData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strXmlData, C_委託)

        strXmlData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strXmlData, C_レポート)

        strXmlData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strXmlData, C_レジ)

        'チェックボックス定義変換
        strXmlData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strXmlData, C_チェック1)

        strXmlData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strXmlData, C_チェック2)

        'ラジオボックス定義変換
        strXmlData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strXmlData, C_ラジオ1)

        strXmlData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strXmlData, C_ラジオ2)

        strXmlData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strXmlData, C_ラジオ3)

        '帳票ヘッダー変換
        strXmlData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strXmlData, C_ヘッダー1)

        strXmlData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strXmlData, C_ヘッダー2)

        strXmlData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strXmlData, C_ヘッダー3)

        'ダミー用
        strXmlData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strXmlData, C_ヘッダー4)

        ' The definition's printer name is copied to the global used for output.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'Command(起動パラメータ)
        strXmlData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strXmlData)

    End Sub
    '/*-----------------------------------*/
    '/ Command項目定義変換処理        /
    '/*-----------------------------------*/
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        ' Fields 0 to 4 go to slots 1 to 5, and anything past the fifth field is ignored. A
        ' shorter list leaves the later slots as they were, so "2,X" sets only slots 1 and 2.
        For intI = 0 To UBound(strData)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next


    End Sub
    '/*-----------------------------------*/
    '/ 帳票ヘッダー項目定義変換処理       /
    '/*-----------------------------------*/
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Field 0 is skipped and fields 1 to 30 are copied in order. A row with fewer than 31
        ' fields throws, which during a read ends in the error path of subXml_画面定義_Read.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)

        End With


    End Sub
    '/*-----------------------------------------*/
    '/ チェックボックス定義変換処理            /
    '/*-----------------------------------------*/
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)


        ' Option Strict Off converts the text on assignment: "0220" becomes 220, and "1"/"0"
        ' become True/False for the Flag members. Captions keep their padding, such as "個別店舗  ".
        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)
        End With

    End Sub
    '/*-----------------------------------------*/
    '/ ラジオボックス定義変換処理              /
    '/*-----------------------------------------*/
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)


        ' Same layout and conversions as the check-box rows, so a change in the row shape has to
        ' be made in both converters and in the default strings.
        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)
        End With

    End Sub
    '/*-----------------------------------------*/
    '/ 項目定義変換処理                        /
    '/*-----------------------------------------*/
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' The target slot comes from intI, not from the Key field.
        With gudt項目Data(intI)
            ' Fields 1 to 18 are converted on assignment, so leading zeros drop. For 日付, ToTxtFlag
            ' "000000001" becomes 1 and InitTo "0000099999999" becomes 99999999. An empty or
            ' non-numeric numeric field throws here.
            .mstrName = strData(1)
            .mintFlag = strData(2)
            .mintKey = strData(3)
            .mintPosX = strData(4)
            .mintPosY = strData(5)
            .mintIndex = strData(6)
            .mintTabStop = strData(7)
            .mintHome = strData(8)
            .mintOrder = strData(9)
            .mintNoteFlag = strData(10)
            .mstrNoteContents = strData(11)
            .mintToTxtFlag = strData(12)
            .mlngInitFrom = strData(13)
            .mlngInitTo = strData(14)
            .mintNnsMaxByte = strData(15)
            .mintCopyFlag = strData(16)
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)

        End With

    End Sub

#End Region
#Region "ＣＳＶ書出し処理 "
    '/*-----------------------------------*/
    '/ ＣＳＶ書出し処理 　                /
    '/*-----------------------------------*/
    Private Sub subＣＳＶ書出処理()

        Dim intStatus As Integer

        ' Message 26 is shown before the save-file dialog opens.
        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Title, start folder, file name and filter are set on gobjCommDB before
        ' pfcCSV_Write_Main, which reports through mintCSV_Write_Status. With the default title
        ' the name is "売掛元帳_" & gstrPGMID & ".csv".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' When XmlCSV_WRITE_Last is 1 the dialog starts in the folder last used. Otherwise it
        ' starts in the fixed CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"

        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status

        ' Status 0 writes the head and then the rows. Only when both succeed are message 27 shown
        ' and the chosen folder remembered for FormClosed to save. Statuses 1 and 2 and any other
        ' value show messages 21, 22 and 20.
        Select Case intStatus

            Case 0 'OK
                If fncCSV_Write_Head() = True Then
                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        '20150821
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If

            Case 1 'ファイル名エラー
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2 'ユーザーキャンセル
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else

                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        End Select
    End Sub

    '/*-----------------------------------*/
    '/ ＣＳＶファイルヘッドタイトル書込み　/
    '/*-----------------------------------*/
    Private Function fncCSV_Write_Head() As Boolean

        ' The first line is the title and program ID followed by a line break. This call passes
        ' False as the second argument, and every later write passes True.
        Dim strWKNote As String

        strWKNote = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWKNote) = True Then
            'ＣＳＶタイトル項目を書き込みます。
            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If

    End Function
    '/*-----------------------------------*/
    '/ ＣＳＶファイルヘッドタイトル書込み　/
    '/*-----------------------------------*/
    Private Function fncCSV_Write_Title() As Boolean
        Dim strWKhead As String

        ' Fifteen columns, matching the row builder field for field: store, store name, customer,
        ' customer name, row kind, date, slip, kind code, kind name, item name, sales, returns,
        ' payment, balance, memo.
        strWKhead = "店舗,店舗名称,得意先,得意先名称,,"
        strWKhead = strWKhead & "伝票日付,伝票番号,取引区分,,明細名（商・部）,"
        strWKhead = strWKhead & "売掛売上,売掛返品,売掛入金,残高,備考"

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWKhead) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If


    End Function
    '/*-----------------------------------*/
    '/ ＣＳＶ項目出力                     /
    '/*-----------------------------------*/
    Private Function fncCSV_Write_Item() As Boolean

        Dim intRecCnt As Integer
        Dim strData As String

        Dim decZaryo As Decimal


        ' The progress bar runs from 0 to the row count of gdtbMain.
        intRecCnt = 0
        decZaryo = 0

        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count        '１():最終値(最大値)          
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRecCnt                  '２():現在の値
        ' The result starts True. The first failed write shows message 20 and returns False, and
        ' rows written before it stay in the file.
        fncCSV_Write_Item = True
        For Each objRow As DataRow In gdtbMain.Rows

            intRecCnt = intRecCnt + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRecCnt
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            strData = ""
            ' Rows with store 99999 are the all-store totals created when 店舗合計 is checked. They
            ' print an empty store column and the name 店舗合計.
            If CInt(objRow("TENPO")) = 99999 Then
                strData += ","
                strData += "店舗合計,"
            Else
                strData = strData & objRow("TENPO").ToString & ","
                strData = strData & gFnc店舗名称取得(CInt(objRow("TENPO"))) & ","
            End If

            strData = strData & objRow("KYAKUCD").ToString & ","
            strData = strData & gFnc顧客名称取得(CLng(objRow("KYAKUCD"))) & ","
            Select Case CInt(objRow("TYPE"))

                ' The opening-balance row resets the running balance. gdtbMain is sorted with
                ' SDATE 0 first in each store/customer group, so every group starts from its own
                ' ZAN. Its balance lands in column 14, after eight empty fields.
                Case 0
                    decZaryo = 0
                    strData += "前残,"
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData = strData & objRow("ZAN").ToString & ","
                    strData += ","
                    decZaryo = CDec(objRow("ZAN"))

                Case 1
                    ' Item rows (TYPE 1) exist only when item lines were requested for the query.
                    ' They print the item name in column 10 and the sales amount in column 11.
                    If gblnItem = True Then
                        strData += "明細,"
                        strData += ","
                        strData += ","
                        strData += ","
                        strData += ","
                        strData = strData & objRow("JANNM").ToString & ","
                        strData = strData & objRow("URIAGE").ToString & ","
                        strData += ","
                        strData += ","
                        strData += ","
                        strData += ","

                    End If
                Case 2
                    strData += "伝票計,"
                    strData = strData & objRow("SDATE").ToString & ","
                    strData = strData & objRow("DENP").ToString & ","
                    strData = strData & objRow("KUBN").ToString & ","
                    strData = strData & objRow("KUBNNM").ToString & ","
                    strData += ","
                    strData = strData & objRow("URIAGE").ToString & ","
                    strData = strData & objRow("HENPIN").ToString & ","
                    strData = strData & objRow("NYUKIN").ToString & ","
                    ' The running balance adds sales, subtracts returns and payments, and prints
                    ' the result in column 14. For example, a ZAN of 10000 followed by a slip with
                    ' 3000 / 500 / 2000 gives 10500.
                    decZaryo = decZaryo + CDec(objRow("URIAGE")) - CDec(objRow("HENPIN")) - CDec(objRow("NYUKIN"))
                    strData = strData & decZaryo & ","
                    strData = strData & objRow("MEMO").ToString & ","

            End Select       '
            '
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Item = False
                Exit Function
            End If

        Next

    End Function

#End Region
#Region "DataTable設定 Data set "

    '/*-----------------------------------*/
    '/  Main                          　 /
    '/*-----------------------------------*/
    Private Sub subMainDataTable_Set()

        ' Clear removes rows only. Columns.Add throws on a column name that already exists, so
        ' this schema is built once, from Load.
        gdtbMain.Clear()

        'column の定義
        Dim dclCol(7) As DataColumn

        ' The first eight columns form the composite key that every Rows.Find uses, in the same
        ' order. TYPE is 0 for an opening balance, 1 for an item line and 2 for a slip total.
        dclCol(0) = gdtbMain.Columns.Add("TENPO", System.Type.GetType("System.Int32"))
        gdtbMain.Columns("TENPO").DefaultValue = 0
        dclCol(1) = gdtbMain.Columns.Add("KYAKUCD", System.Type.GetType("System.Int64"))
        gdtbMain.Columns("KYAKUCD").DefaultValue = 0
        dclCol(2) = gdtbMain.Columns.Add("SDATE", System.Type.GetType("System.Int32"))
        gdtbMain.Columns("SDATE").DefaultValue = 0
        dclCol(3) = gdtbMain.Columns.Add("DENP", System.Type.GetType("System.Int32"))
        gdtbMain.Columns("DENP").DefaultValue = 0
        dclCol(4) = gdtbMain.Columns.Add("TYPE", System.Type.GetType("System.Int32"))
        gdtbMain.Columns("TYPE").DefaultValue = 0
        dclCol(5) = gdtbMain.Columns.Add("SEQ", System.Type.GetType("System.Int32"))
        gdtbMain.Columns("SEQ").DefaultValue = 0
        dclCol(6) = gdtbMain.Columns.Add("LINE", System.Type.GetType("System.Int64"))
        gdtbMain.Columns("LINE").DefaultValue = 0
        dclCol(7) = gdtbMain.Columns.Add("KUBN", System.Type.GetType("System.Int64"))
        gdtbMain.Columns("KUBN").DefaultValue = 0
        ' With the key set, adding a row whose key already exists throws. Every _Set method
        ' therefore looks the key up first and updates the row it finds.
        gdtbMain.PrimaryKey = dclCol
        gdtbMain.Columns.Add("KUBNNM", System.Type.GetType("System.String"))
        gdtbMain.Columns("KUBNNM").DefaultValue = ""
        gdtbMain.Columns.Add("JAN", System.Type.GetType("System.Int64"))
        gdtbMain.Columns("JAN").DefaultValue = 0
        gdtbMain.Columns.Add("JANNM", System.Type.GetType("System.String"))
        gdtbMain.Columns("JANNM").DefaultValue = ""
        gdtbMain.Columns.Add("KOSU", System.Type.GetType("System.Int64"))
        gdtbMain.Columns("KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("URIAGE", System.Type.GetType("System.Int64"))
        gdtbMain.Columns("URIAGE").DefaultValue = 0
        gdtbMain.Columns.Add("HENPIN", System.Type.GetType("System.Int64"))
        gdtbMain.Columns("HENPIN").DefaultValue = 0
        gdtbMain.Columns.Add("NYUKIN", System.Type.GetType("System.Int64"))
        gdtbMain.Columns("NYUKIN").DefaultValue = 0
        gdtbMain.Columns.Add("ZAN", System.Type.GetType("System.Int64"))
        gdtbMain.Columns("ZAN").DefaultValue = 0
        gdtbMain.Columns.Add("MEMO", System.Type.GetType("System.String"))
        gdtbMain.Columns("MEMO").DefaultValue = ""
        gdtbMain.Columns.Add("MEMO1", System.Type.GetType("System.String"))
        gdtbMain.Columns("MEMO1").DefaultValue = ""


    End Sub

    ''' <summary>
    ''' Receives one opening-balance result row and the customer it belongs to.
    ''' </summary>
    Private Sub Sub前残データ_Set(ByVal dROW As DataRow, ByVal lngkyaku As Long)

        Dim Key(7) As Object
        Dim RowFind As DataRow
        Dim intTenpo As Integer

        ' The store comes from the result row. Each row feeds the store's own line when 個別店舗 is
        ' checked and the 99999 total line when 店舗合計 is checked. TOT1_KURI of 1000 for store 1 and
        ' 2000 for store 2 gives 1000, 2000 and a total of 3000.
        intTenpo = dROW("GTENPO")

        If gblnTenpo_Item Then

            Key(0) = intTenpo
            Key(1) = lngkyaku
            Key(2) = 0
            Key(3) = 0
            Key(4) = 0
            Key(5) = 0
            Key(6) = 0
            Key(7) = 0

            RowFind = gdtbMain.Rows.Find(Key)

            If RowFind Is Nothing Then
                Call subMain_Insert_前残(dROW, intTenpo, lngkyaku)
            Else
                Call subMain_Update_前残(RowFind, dROW)
            End If
        End If

        If gblnTenpo_All = True Then

            Key(0) = 99999
            Key(1) = lngkyaku
            Key(2) = 0
            Key(3) = 0
            Key(4) = 0
            Key(5) = 0
            Key(6) = 0
            Key(7) = 0

            RowFind = gdtbMain.Rows.Find(Key)

            If RowFind Is Nothing Then
                Call subMain_Insert_前残(dROW, 99999, lngkyaku)
            Else
                Call subMain_Update_前残(RowFind, dROW)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Creates the zeroed opening row, adds the first amount through the update routine and only
    ''' then adds the row to the table. LINE is left at its default of 0.
    ''' </summary>
    Private Sub subMain_Insert_前残(ByVal Row As DataRow, ByVal intTenpo As Integer, ByVal lngkyaku As Long)
        Dim NewRow As DataRow

        NewRow = gdtbMain.NewRow
        NewRow("TENPO") = intTenpo
        NewRow("KYAKUCD") = lngkyaku
        NewRow("SDATE") = 0
        NewRow("DENP") = 0
        NewRow("TYPE") = 0
        NewRow("SEQ") = 0
        NewRow("KUBN") = 0
        NewRow("KUBNNM") = ""
        NewRow("JAN") = 0
        NewRow("JANNM") = ""
        NewRow("KOSU") = 0
        NewRow("URIAGE") = 0
        NewRow("HENPIN") = 0
        NewRow("NYUKIN") = 0
        NewRow("ZAN") = 0
        NewRow("MEMO") = ""
        NewRow("MEMO1") = ""
        With NewRow
            Call subMain_Update_前残(NewRow, Row)
        End With
        gdtbMain.Rows.Add(NewRow)

    End Sub
    Private Sub subMain_Update_前残(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        With rowFind
            ' Opening balances add up, so several result rows for the same store and customer sum
            ' into one ZAN.
            .Item("ZAN") = CDec(.Item("ZAN")) + CDec(ROW("TOT1_KURI"))
        End With

    End Sub

    Private Sub Sub伝票合計データ_Set(ByVal dROW As DataRow, ByVal lngkyaku As Long)

        Dim Key(7) As Object
        Dim RowFind As DataRow
        Dim intTenpo As Integer

        intTenpo = dROW("GTENPO")

        If gblnTenpo_Item = True Then
            Call sub前残行のチェック(intTenpo, lngkyaku)
            Key(0) = intTenpo
            Key(1) = lngkyaku
            Key(2) = CInt(dROW("GDATE"))
            Key(3) = CInt(dROW("GDENP"))
            Key(4) = 2
            Key(5) = CInt(dROW("GREGNO"))
            Key(6) = 0
            ' A payment slip (GKUBN 30) is keyed and named by its payment kind GDKUBN instead, so
            ' such slips group under their GDKUBN class.
            If CInt(dROW("GKUBN")) = 30 Then
                Key(7) = CInt(dROW("GDKUBN"))
            Else
                Key(7) = CInt(dROW("GKUBN"))
            End If

            RowFind = gdtbMain.Rows.Find(Key)

            If RowFind Is Nothing Then
                Call subMain_Insert_伝票合計(dROW, intTenpo, lngkyaku)
            Else
                Call subMain_Update_伝票合計(RowFind, dROW)
            End If
        End If

        If gblnTenpo_All = True Then

            Call sub前残行のチェック(99999, lngkyaku)

            Key(0) = 99999
            Key(1) = lngkyaku
            Key(2) = CInt(dROW("GDATE"))
            Key(3) = CInt(dROW("GDENP"))
            Key(4) = 2
            Key(5) = CInt(dROW("GREGNO"))
            Key(6) = 0
            If CInt(dROW("GKUBN")) = 30 Then
                Key(7) = CInt(dROW("GDKUBN"))
            Else
                Key(7) = CInt(dROW("GKUBN"))
            End If

            RowFind = gdtbMain.Rows.Find(Key)

            If RowFind Is Nothing Then
                Call subMain_Insert_伝票合計(dROW, 99999, lngkyaku)
            Else
                Call subMain_Update_伝票合計(RowFind, dROW)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds the slip-total row with its date, slip number and sequence, and names the kind
    ''' through Fnc区分名称 using the same code that went into the key.
    ''' </summary>
    Private Sub subMain_Insert_伝票合計(ByVal Row As DataRow, ByVal intTenpo As Integer, ByVal lngkyaku As Long)
        Dim NewRow As DataRow

        NewRow = gdtbMain.NewRow
        NewRow("TENPO") = intTenpo
        NewRow("KYAKUCD") = lngkyaku
        NewRow("SDATE") = CInt(Row("GDATE"))
        NewRow("DENP") = CInt(Row("GDENP"))
        NewRow("TYPE") = 2
        NewRow("SEQ") = CInt(Row("GREGNO"))
        NewRow("LINE") = 0
        If CInt(Row("GKUBN")) = 30 Then
            NewRow("KUBN") = CInt(Row("GDKUBN"))
            NewRow("KUBNNM") = Fnc区分名称(CInt(Row("GDKUBN")))

        Else
            NewRow("KUBN") = CInt(Row("GKUBN"))
            NewRow("KUBNNM") = Fnc区分名称(CInt(Row("GKUBN")))

        End If
        NewRow("JAN") = 0
        NewRow("JANNM") = ""                 '商品名称
        NewRow("KOSU") = 0
        NewRow("URIAGE") = 0
        NewRow("HENPIN") = 0
        NewRow("NYUKIN") = 0
        NewRow("ZAN") = 0
        NewRow("MEMO") = ""
        NewRow("MEMO1") = ""
        With NewRow
            Call subMain_Update_伝票合計(NewRow, Row)
        End With
        gdtbMain.Rows.Add(NewRow)

    End Sub
    Private Sub subMain_Update_伝票合計(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        With rowFind
            ' Result rows with the same key merge: amounts add up, while MEMO and MEMO1 are
            ' overwritten, so the last row read wins.
            .Item("URIAGE") = CDec(.Item("URIAGE")) + CDec(ROW("U_MEISAI_URI"))
            .Item("HENPIN") = CDec(.Item("HENPIN")) + CDec(ROW("U_MEISAI_HENPIN"))
            .Item("NYUKIN") = CDec(.Item("NYUKIN")) + CDec(ROW("U_MEISAI_NYUKIN"))
            .Item("MEMO") = CStr(ROW("U_MEISAI_BIKOU"))
            .Item("MEMO1") = CStr(ROW("U_MEISAI_BIKOU1"))
        End With

    End Sub
    Private Sub Sub伝票明細データ_Set(ByVal dROW As DataRow, ByVal lngkyaku As Long)

        Dim Key(7) As Object
        Dim RowFind As DataRow
        Dim intTenpo As Integer

        ' Same pattern as the slip totals, keyed by TYPE 1 with the row's line number GGYO and
        ' kind 0, so each slip line keeps its own row.
        intTenpo = dROW("GTENPO")

        If gblnTenpo_Item Then
            Call sub前残行のチェック(intTenpo, lngkyaku)

            Key(0) = intTenpo
            Key(1) = lngkyaku
            Key(2) = CInt(dROW("GDATE"))
            Key(3) = CInt(dROW("GDENP"))
            Key(4) = 1
            Key(5) = CInt(dROW("GREGNO"))
            Key(6) = CInt(dROW("GGYO"))
            Key(7) = 0

            RowFind = gdtbMain.Rows.Find(Key)

            If RowFind Is Nothing Then
                Call subMain_Insert_伝票明細(dROW, intTenpo, lngkyaku)
            Else
                Call subMain_Update_伝票明細(RowFind, dROW)
            End If
        End If

        If gblnTenpo_All = True Then

            Call sub前残行のチェック(99999, lngkyaku)

            Key(0) = 99999
            Key(1) = lngkyaku
            Key(2) = CInt(dROW("GDATE"))
            Key(3) = CInt(dROW("GDENP"))
            Key(4) = 1
            Key(5) = CInt(dROW("GREGNO"))
            Key(6) = CInt(dROW("GGYO"))
            Key(7) = 0

            RowFind = gdtbMain.Rows.Find(Key)

            If RowFind Is Nothing Then
                Call subMain_Insert_伝票明細(dROW, 99999, lngkyaku)
            Else
                Call subMain_Update_伝票明細(RowFind, dROW)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Product names are looked up with the row's own store (GTENPO), even when the line is being
    ''' added to the 99999 total.
    ''' </summary>
    Private Sub subMain_Insert_伝票明細(ByVal Row As DataRow, ByVal intTenpo As Integer, ByVal lngkyaku As Long)

        Dim intTencd As Integer
        Dim lngSyohCd As Long
        Dim intBumoncd As Integer
        Dim NewRow As DataRow

        intTencd = Row("GTENPO")
        lngSyohCd = Row("U_URTZM_JAN")

        intBumoncd = Row("U_URTZM_BUMON")

        NewRow = gdtbMain.NewRow
        NewRow("TENPO") = intTenpo
        NewRow("KYAKUCD") = lngkyaku
        NewRow("SDATE") = CInt(Row("GDATE"))
        NewRow("DENP") = CInt(Row("GDENP"))
        NewRow("TYPE") = 1
        NewRow("SEQ") = CInt(Row("GREGNO"))
        NewRow("LINE") = CInt(Row("GGYO"))
        NewRow("KUBN") = 0
        NewRow("KUBNNM") = ""
        ' A nonzero product code shows the product name, or 商品未登録 when the lookup fails. A zero
        ' code stores the department code in JAN instead and shows the department name, or an
        ' empty string.
        If lngSyohCd <> 0 Then
            NewRow("JAN") = lngSyohCd
            gobjSyohn.mintKaisya = gintIni会社
            gobjSyohn.mintTenpo = intTencd
            gobjSyohn.mlngCd = lngSyohCd
            If gobjSyohn.fncSyohn_Check() Then
                NewRow("JANNM") = gobjSyohn.mstrSyohn_Name
            Else
                NewRow("JANNM") = "商品未登録"
            End If

        Else
            NewRow("JAN") = intBumoncd
            gobjBumon.mintKaisya = gintIni会社
            gobjBumon.mintCd = intBumoncd
            If gobjBumon.fncBumon_Check() Then
                NewRow("JANNM") = gobjBumon.mstrBumon_Name
            Else
                NewRow("JANNM") = ""
            End If
        End If

        NewRow("KOSU") = 0
        NewRow("URIAGE") = 0
        NewRow("HENPIN") = 0
        NewRow("NYUKIN") = 0
        NewRow("ZAN") = 0
        NewRow("MEMO") = ""
        NewRow("MEMO1") = ""
        With NewRow
            Call subMain_Update_伝票明細(NewRow, Row)
        End With

        gdtbMain.Rows.Add(NewRow)

    End Sub
    Private Sub subMain_Update_伝票明細(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        With rowFind
            ' Quantity, sales and returns add up. Payments are not taken from item lines.
            .Item("KOSU") = CDec(.Item("KOSU")) + CDec(ROW("U_URTZM_KOSU"))
            .Item("URIAGE") = CDec(.Item("URIAGE")) + CDec(ROW("U_URTZM_URI"))
            .Item("HENPIN") = CDec(.Item("HENPIN")) + CDec(ROW("U_URTZM_HENPIN"))
        End With

    End Sub
    Private Sub sub前残行のチェック(ByVal intTenpo As Integer, ByVal lngKyaku As Long)
        Dim Key(7) As Object
        Dim rowFind As DataRow
        Dim NewRow As DataRow

        ' Adds a zeroed opening row only when none exists. An existing row, filled by the
        ' opening-balance step that runs first for each customer, keeps its ZAN.
        Key(0) = intTenpo
        Key(1) = lngKyaku
        Key(2) = 0
        Key(3) = 0
        Key(4) = 0
        Key(5) = 0
        Key(6) = 0
        Key(7) = 0

        rowFind = gdtbMain.Rows.Find(Key)

        If rowFind Is Nothing Then
            NewRow = gdtbMain.NewRow
            NewRow("TENPO") = intTenpo
            NewRow("KYAKUCD") = lngKyaku
            NewRow("SDATE") = 0
            NewRow("DENP") = 0
            NewRow("TYPE") = 0
            NewRow("SEQ") = 0
            NewRow("KUBN") = 0
            NewRow("KUBNNM") = ""
            NewRow("JAN") = 0
            NewRow("JANNM") = ""
            NewRow("KOSU") = 0
            NewRow("URIAGE") = 0
            NewRow("HENPIN") = 0
            NewRow("NYUKIN") = 0
            NewRow("ZAN") = 0
            NewRow("MEMO") = ""
            NewRow("MEMO1") = ""
            gdtbMain.Rows.Add(NewRow)

        End If


    End Sub
    Private Function Fnc区分名称(ByVal intKUBN As Integer) As String

        ' Code 1 gives 売上 and 2 gives 返品. Codes 30 to 39 are looked up as other names under main
        ' code 2, and any other code gives an empty name.
        Fnc区分名称 = ""
        Select Case intKUBN
            Case 1
                Fnc区分名称 = "売上"
            Case 2
                Fnc区分名称 = "返品"
            Case 30 To 39
                With gobjSname                      'その他名称取得
                    .mintKaisya = gintIni会社
                    .mintMain = 2
                    .mlngSub = intKUBN
                    .fncSname_Check()
                    Fnc区分名称 = .mstrSname_Name
                End With


        End Select

    End Function

#End Region
#Region "抽出events "

    '/*-----------------------------------*/
    '/ gFrmプリント範囲 イベント          /
    '/*-----------------------------------*/
    Public Sub gFrmプリント範囲_Out(ByVal e As Integer)

        ' A report form is created for each key press and disposed only by the branches that show
        ' it. e is one of the key constants.
        Dim frmAP As New mFrmRptPrint
        Dim intStatus As Integer = 0

        With gFrmプリント範囲

            ' The progress bar and message line are reset before every key is handled.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)


            Select Case e

                ' Opens the settings dialog modally, then redraws the key panel.
                Case C_F設定
                    Dim frm設定 As New FrmMT0904_設定
                    frm設定.ShowDialog()
                    frm設定 = Nothing

                    .CntFP.cntsubFP_Disp(1)

                ' The staff code chosen in the dialog is copied to the global, so FormClosed saves
                ' it. The dialog and this form are then closed.
                Case C_F終了
                    glngIni担当者 = .glngIni担当者  '担当者ＣＤ 
                    .Close()
                    Me.Close()


                ' The condition check selects customers, and the query builds gdtbMain.
                ' gintPrintType is set before the report form opens: 1 for 表示 (preview), 2 for
                ' 即印字, and 3 for PDF once a file name has been chosen.
                Case C_F印刷

                    If Fnc実行条件チェック() Then

                        sub問合せ実行処理()

                        ' A count above 0 means every fetch step finished. Otherwise message 15
                        ' goes to the message line.
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1
                            frmAP.ShowDialog()
                            frmAP.Dispose()

                            frmAP = Nothing
                        Else
                            '該当レコードがありません
                            With gobjCommDB
                                If .FncGET_MSG(15, 15) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        End If
                    End If

                Case C_F即印刷

                    If Fnc実行条件チェック() Then

                        sub問合せ実行処理()

                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 2
                            frmAP.ShowDialog()
                            frmAP.Dispose()

                            frmAP = Nothing
                        End If
                    End If

                Case C_FＰＤＦ
                    If Fnc実行条件チェック() Then

                        sub問合せ実行処理()

                        If mdecRec_Cnt > 0 Then
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If

                            End With

                            'レポート作成中............
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The report opens only when the PDF save dialog returns status 0.
                            ' Cancel or a name error leaves only the message set by
                            ' subPDFFile_Out.
                            intStatus = subPDFFile_Out()

                            If intStatus = 0 Then
                                gintPrintType = 3
                                frmAP.ShowDialog()
                                frmAP.Dispose()
                                frmAP = Nothing
                            End If
                        Else

                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With

                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If


                Case C_FＣＳＶ

                    If Fnc実行条件チェック() Then

                        sub問合せ実行処理()

                        If mdecRec_Cnt > 0 Then
                            subＣＳＶ書出処理()
                        Else

                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)

                        End If
                    End If
            End Select

            ' The dialog's cancel flag is cleared after every key.
            .mblnChk_Cancel = False
        End With

    End Sub


    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        Select Case e

        End Select


    End Sub
#End Region

#Region "実行条件チェック "

    '/*-----------------------------------*/
    '/ 実行条件チェック                    /
    '/*-----------------------------------*/

    Private Function Fnc実行条件チェック() As Boolean

        Dim intMax As Integer
        Dim lngTo As Long, lngFrom As Long
        Dim strTName As String

        Fnc実行条件チェック = True

        ' The customer range boxes are converted to Long on assignment, before the dialog's error
        ' flag is checked.
        lngFrom = gFrmプリント範囲.txt得意先From.Text
        lngTo = gFrmプリント範囲.txt得意先To.Text
        strTName = Replace(gFrmプリント範囲.lbl得意先.Text, "*", "")

        If gFrmプリント範囲.mblnERR_On = True Then
            Fnc実行条件チェック = False
            Exit Function
        End If

        ' The three check boxes are copied to globals that the _Set methods and the query loop
        ' read. Option Strict Off lets the Booleans be compared with 0 below.
        gblnTenpo_Item = gFrmプリント範囲.chk1_1.Checked
        gblnTenpo_All = gFrmプリント範囲.chk1_2.Checked
        gblnItem = gFrmプリント範囲.chk2_1.Checked
        ' With neither store option checked there is nothing to output, so a message is shown and
        ' the run stops.
        If gblnTenpo_Item = 0 And gblnTenpo_All = 0 Then
            With gobjCommDB
                .mstrMsg_1 = "担当者を設定してください。"
                If .FncGET_MSG(30, 30) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If

            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Fnc実行条件チェック = False
            Exit Function
        End If

        With gobjKmf
            .mintKaisya = gintIni会社
            ' Customers in the From to To range are loaded into dtbKmf. No rows sets the count to
            ' 0 and returns False without a message. When rows exist the result stays True even if
            ' the closing-day filter later selects none.
            If .Fnc顧客売掛範囲取得_CCD(dtbKmf, lngFrom, lngTo, 0, 99) = True Then
                intMax = dtbKmf.Rows.Count
                If intMax = 0 Then
                    mdecRec_Cnt = 0
                    Fnc実行条件チェック = False
                Else
                    Call sub対象得意先条件取得(intMax)

                End If

            Else
                Fnc実行条件チェック = False
            End If
        End With

    End Function
    Private Sub sub対象得意先条件取得(ByVal intMax As Integer)

        Dim intFrDATE As Integer
        Dim intToDATE As Integer
        ' The closing-day box is converted to a number on assignment.
        Dim intReportNo As Integer = gFrmプリント範囲.txtレポートFrom.Text
        Dim i As Integer
        Dim j As Integer
        Dim intNo As Integer
        Dim drowKmfInf As DataRow

        ' Removing the slashes from "yyyy/MM/dd" gives a yyyyMMdd integer, the form the fetch
        ' ranges use.
        intFrDATE = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
        intToDATE = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")

        ' j counts selected customers starting at -1, so gKyaku_Max ends as j + 1.
        j = -1
        For i = 0 To intMax - 1
            drowKmfInf = dtbKmf.Rows(i)
            ' Selector 0 takes every customer with the range as typed, so i and j stay equal.
            If intReportNo = 0 Then
                j = j + 1
                ReDim Preserve gKyaku_Item(i)
                gKyaku_Item(j).lngKyaku = drowKmfInf.Item("TOKUI")
                gKyaku_Item(j).intSime_DateS = intFrDATE
                gKyaku_Item(j).intSime_DateE = intToDATE

            Else
                With gobjKmf
                    .sub顧客_Clear_All()
                    .mudtKMF(0).mintKAISYA = gintIni会社
                    .mudtKMF(0).mlngCD = drowKmfInf.Item("TOKUI")

                    ' A selector other than 0 asks the customer helper for a closing-day slot. A
                    ' result of 0 leaves the customer out, and any other slot builds that
                    ' customer's range.
                    intNo = .Fnc締日のチェック(intReportNo)
                    If intNo <> 0 Then

                        j = j + 1
                        ReDim Preserve gKyaku_Item(j)
                        gKyaku_Item(j).lngKyaku = drowKmfInf.Item("TOKUI")
                        Call sub範囲日付を取得する(intNo, j)

                    End If
                End With
            End If

        Next

        ' The selected count becomes both the loop bound and the go flag. Zero customers makes the
        ' later query show the no-data message.
        gKyaku_Max = j + 1
        mdecRec_Cnt = gKyaku_Max

    End Sub


    Private Sub sub範囲日付を取得する(ByVal intNo As Integer, ByVal intJ As Integer)

        Dim dtmMonth As DateTime
        Dim intYyyyMM As Integer
        Dim i As Integer
        Dim intEndDate As Integer

        ' The base is yyyyMM followed by 00, so adding a day number gives yyyyMMdd. 1792 builds
        ' the first of that month as "yyyy/MM/01" and converts it to a DateTime.
        intYyyyMM = CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "")) * 100

        dtmMonth = Format(CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "")) * 100 + 1, "0000/00/00")

        ' The end date is the slot's closing day, and 99 means the last day of the month. With
        ' days 10, 20 and 99 in slots 1 to 3, slot 2 ends on yyyyMM20.
        If gobjKmf.mintSime_date(intNo) = 99 Then
            intEndDate = DateTime.DaysInMonth(dtmMonth.Year, dtmMonth.Month)
            gKyaku_Item(intJ).intSime_DateE = intYyyyMM + intEndDate
        Else
            gKyaku_Item(intJ).intSime_DateE = intYyyyMM + gobjKmf.mintSime_date(intNo)
        End If

        ' For slot 2 and above, the start is the day after the previous slot's day, so slot 2
        ' above starts on yyyyMM11. A previous slot of 99 gives the month's last day instead.
        If intNo > 1 Then
            intNo = intNo - 1
            If gobjKmf.mintSime_date(intNo) = 99 Then
                intEndDate = DateTime.DaysInMonth(dtmMonth.Year, dtmMonth.Month)
                gKyaku_Item(intJ).intSime_DateS = intYyyyMM + intEndDate

            Else
                gKyaku_Item(intJ).intSime_DateS = intYyyyMM + gobjKmf.mintSime_date(intNo) + 1
            End If
        Else
            ' For slot 1 the start lies in the previous month, after the highest nonzero slot.
            ' With slots 10 and 25 it is the 26th of the previous month (first day + 25 days), and
            ' with 99 it is the 1st of this month.
            For i = 4 To 1 Step -1
                If gobjKmf.mintSime_date(i) <> 0 Then
                    intNo = i
                    dtmMonth = dtmMonth.AddMonths(-1)
                    If gobjKmf.mintSime_date(intNo) = 99 Then
                        intEndDate = DateTime.DaysInMonth(dtmMonth.Year, dtmMonth.Month)
                        gKyaku_Item(intJ).intSime_DateS = Format(dtmMonth.AddDays(intEndDate), "yyyyMMdd")

                    Else

                        gKyaku_Item(intJ).intSime_DateS = Format(dtmMonth.AddDays(gobjKmf.mintSime_date(intNo)), "yyyyMMdd")
                    End If
                    Exit Sub
                End If
            Next
        End If
    End Sub
    Private Sub sub売掛売掛明細_共通項目作成()

        With gFrm買掛売掛明細
            ' Shared by all three fetch steps: it sets an index hint and the store condition,
            ' which applies only when the store item is in use.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            If gudt項目Data(C_店舗).mintFlag = 1 Then
                If gintIni処理店舗 = 99999 Then    '
                    ' A range of 0 to 99999 or more adds no store condition at all. A fixed
                    ' processing store such as 5 forces From 5 and To 5, whatever the boxes hold.
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(2).blnWhereFlag = False           '
                    Else
                        .gPara基本(2).blnWhereFlag = True           '
                        .gPara基本(2).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)            '
                        .gPara基本(2).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)            '
                    End If
                Else
                    .gPara基本(2).blnWhereFlag = True           '
                    .gPara基本(2).lngFrom = gintIni処理店舗            '
                    .gPara基本(2).lngTo = gintIni処理店舗            '
                End If
            End If

        End With

    End Sub

#Region " ＰＤＦファイルの作成"
    Private Function subPDFFile_Out() As Integer

        Dim intStatus As Integer

        ' Reuses the CSV save dialog on gobjCommDB with a PDF name and filter, starting in the PDF
        ' folder. The status it returns decides whether the report opens.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH


        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"

        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status

        Select Case intStatus

            ' Status 0 shows message 29. Statuses 1 and 2 and any other value show messages 21, 23
            ' and 20.
            Case 0 'OK

                With gobjCommDB
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 1 'ファイル名エラー
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2 'ユーザーキャンセル
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If


                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select


        subPDFFile_Out = intStatus
    End Function

#End Region

    Private Sub sub問合せ実行処理()
        Dim intKyakuIdx As Integer
        Dim strSortKey As String

        ' Sorting by store, customer and then date puts each group's opening row (date 0) first.
        ' Within one slip, item lines (TYPE 1) come before the slip total (TYPE 2), so the CSV
        ' balance moves on the total row.
        strSortKey = "TENPO , KYAKUCD , SDATE , SEQ , DENP , TYPE ,  LINE "

        mintStepCo = 1


        'Mainデータの作成
        '前残高
        '伝票合計
        '伝票明細
        With gFrmプリント範囲                             'プリント範囲に判断を渡します
            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If

            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' Progress runs over the selected customers.
            .CntFP.mcntFPintPbar(0) = gKyaku_Max                                              '１():最終値(最大値)          
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            ' Rows from the previous run are removed, and the rows are then rebuilt one customer
            ' at a time.
            gdtbMain.Clear()

            ' Per customer the order is opening balance, then slip totals, then item lines only
            ' when the item check box is on. A cancelled or failed step sets the count to 0 and
            ' ends the run.
            For intKyakuIdx = 0 To gKyaku_Max - 1

                .CntFP.mcntFPintPbar(1) = intKyakuIdx
                .CntFP.cntsubFP_Disp(6)

                Call sub前残高取得(intKyakuIdx)
                If mdecRec_Cnt = 0 Then Exit For

                Call sub伝票合計取得(intKyakuIdx)
                If mdecRec_Cnt = 0 Then Exit For

                If gblnItem = True Then
                    Call sub伝票明細取得(intKyakuIdx)
                    If mdecRec_Cnt = 0 Then Exit For
                End If

            Next

        End With




        Dim dv As DataView
        Dim dt As DataTable
        Dim drv As DataRowView

        ' The sorted view's rows are imported into a clone, which keeps the columns and the key,
        ' and gdtbMain is replaced by it. The CSV writer and the report then read the rows in
        ' sorted order.
        dv = gdtbMain.DefaultView
        dt = gdtbMain.Clone
        dv.Sort = strSortKey

        For Each drv In dv
            dt.ImportRow(drv.Row)
        Next
        gdtbMain.Clear()
        gdtbMain = dt


        With gFrmプリント範囲                             'プリント範囲に判断を渡します
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' A zero count after the loop means a step was cancelled or no customer was selected.
            ' A message box is shown and focus returns to the first usable input box.
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If

                End With

                If .txt店舗From.Enabled Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)

            End If
        End With

    End Sub


    ''' <summary>
    ''' Takes one year-month as both start and end of the range.
    ''' </summary>
    Private Sub subDate_get(ByVal intSouYyyyMm As Integer)

        ' The helper gets the start month and closing day from Load. Its integer start and end
        ' dates become dates through a "0000/00/00" string.
        With gobj日付管理
            .mint期首 = gint期首
            .mint締日 = gint締日
            .mintStart年月度 = intSouYyyyMm
            .mintEnd年月度 = intSouYyyyMm

            .Fnc年月範囲取得()

            gdtmS_Date = Format(.mintStart月日付, "0000/00/00")
            gdtmE_Date = Format(.mintEnd月日付, "0000/00/00")

        End With

    End Sub

    Private Sub subMain_Table_Date_set()

        ' Fills gdtbMain with stores in the range typed in the store boxes, for the configured
        ' company.
        gobjTenpo.mintKAISYA = gintIni会社                    '会社コード
        gobjTenpo.Fnc店舗をDataTableへ(gdtbMain, CInt(gFrmプリント範囲.txt店舗From.Text), _
                                     CInt(gFrmプリント範囲.txt店舗To.Text))

    End Sub
    Private Sub sub前残高取得(ByVal intI As Integer)

        With gFrm買掛売掛明細
            ' Every fetch step starts from subPara_new and then sets only the parameters it needs.
            ' This one keeps the detail form minimized and hidden (gblnFrmDisp False), while the
            ' slip and item steps set it to True.
            Call .subPara_new()
            .gintDataTableNo = 1                                    'dataTable_No
            .gintBaraType = 0                                       'Ｔyｐｅ
            .gblnFrmDisp = False
            .WindowState = FormWindowState.Minimized
            '
            .gParaヒント(7).strHinto = " /* +INDEX(sitzt_idx_1) */ "

            Call sub売掛売掛明細_共通項目作成()

            ' Condition 1 is the customer's own date range and condition 4 is that one customer.
            ' Store and customer are the grouping levels, so each result row carries the store and
            ' a carried balance.
            .gPara基本(1).blnWhereFlag = True           '
            .gPara基本(1).lngFrom = gKyaku_Item(intI).intSime_DateS            '
            .gPara基本(1).lngTo = gKyaku_Item(intI).intSime_DateE            '
            '
            .gPara基本(4).blnWhereFlag = True           '
            .gPara基本(4).lngFrom = gKyaku_Item(intI).lngKyaku
            .gPara基本(4).lngTo = gKyaku_Item(intI).lngKyaku

            .gPara基本(2).intGroup = 0
            '
            .gPara基本(4).intGroup = 1
            '

            .gPara取得(11).blnGetFlag = True
            .gPara取得(11).intTotal41 = 1

            .gPara取得(12).blnGetFlag = True
            .gPara取得(12).intTotal41 = 1

            .gPara取得(41).blnGetFlag = True

            'このテーブルから項目を追加します
            .gPara明細(1).blnGetFlag = True

            ' The detail form runs modally with these parameters. After it returns, gblnCancel
            ' decides, and the results are read from gudtOutTable_1.
            .ShowDialog()

            If .gblnCancel = False Then

                ' A step that is not cancelled sets the count to 1, and a cancelled one sets it to
                ' 0 through subErr_Syori, which ends the caller's run. The count tells whether the
                ' run went through, not the number of ledger rows.
                mdecRec_Cnt = 1

                Call sub前残取得処理_1(gKyaku_Item(intI).lngKyaku)

            Else
                ' Exit Sub leaves this step. The caller sees the count of 0 and stops the run.
                Call subErr_Syori()
                Exit Sub
            End If


        End With

    End Sub

    Private Sub sub前残取得処理_1(ByVal lngKyaku As Long)
        Dim intI As Integer
        Dim dROW As DataRow

        With gFrm買掛売掛明細

            ' An empty result adds nothing. A customer with neither a carried balance nor slips
            ' therefore leaves no rows in gdtbMain.
            If gFrm買掛売掛明細.gudtOutTable_1.Rows.Count = 0 Then
                'データ有りません

            Else
                For intI = 0 To gFrm買掛売掛明細.gudtOutTable_1.Rows.Count - 1
                    dROW = gFrm買掛売掛明細.gudtOutTable_1.Rows(intI)

                    Call Sub前残データ_Set(dROW, lngKyaku)
                Next
            End If
        End With

    End Sub

    Private Sub sub伝票合計取得(ByVal intI As Integer)

        With gFrm買掛売掛明細
            Call .subPara_new()
            .gintDataTableNo = 1                                    'dataTable_No
            .gintBaraType = 0                                       'Ｔyｐｅ
            ' Grouping goes store, date, then condition 9, 5, 6 and 8. The rows must carry GDATE,
            ' GDENP, GREGNO, GKUBN, GDKUBN and the U_MEISAI_ amounts and memos that Sub伝票合計データ_Set
            ' reads.
            .gblnFrmDisp = True
            '
            .gParaヒント(5).strHinto = " /* +INDEX(urtzt_idx_1) */ "

            Call sub売掛売掛明細_共通項目作成()

            .gPara基本(1).blnWhereFlag = True           '
            .gPara基本(1).lngFrom = gKyaku_Item(intI).intSime_DateS            '
            .gPara基本(1).lngTo = gKyaku_Item(intI).intSime_DateE            '
            '
            .gPara基本(4).blnWhereFlag = True           '
            .gPara基本(4).lngFrom = gKyaku_Item(intI).lngKyaku
            .gPara基本(4).lngTo = gKyaku_Item(intI).lngKyaku

            .gPara基本(2).intGroup = 0
            '
            .gPara基本(1).intGroup = 1

            .gPara基本(9).intGroup = 2
            .gPara基本(5).intGroup = 3
            .gPara基本(6).intGroup = 4
            .gPara基本(8).intGroup = 5

            .gPara取得(13).blnGetFlag = True

            .gPara明細(3).blnGetFlag = True
            .gPara明細(7).blnGetFlag = True
            .gPara明細(8).blnGetFlag = True
            .gPara明細(16).blnGetFlag = True
            .gPara明細(17).blnGetFlag = True

            .ShowDialog()

            If .gblnCancel = False Then

                mdecRec_Cnt = 1


                Call sub伝票合計取得処理_1(gKyaku_Item(intI).lngKyaku)

            Else
                Call subErr_Syori()
                Exit Sub

            End If

        End With

    End Sub
    Private Sub sub伝票合計取得処理_1(ByVal lngKyaku As Long)


        Dim intI As Integer
        Dim dROW As DataRow

        With gFrm買掛売掛明細

            ' Each result row is merged into the slip-total rows for its store and, when that
            ' option is checked, for the 99999 total.
            If gFrm買掛売掛明細.gudtOutTable_1.Rows.Count = 0 Then
                'データ有りません

            Else
                For intI = 0 To gFrm買掛売掛明細.gudtOutTable_1.Rows.Count - 1
                    dROW = gFrm買掛売掛明細.gudtOutTable_1.Rows(intI)

                    Call Sub伝票合計データ_Set(dROW, lngKyaku)
                Next


            End If

        End With
    End Sub

    Private Sub sub伝票明細取得(ByVal intI As Integer)

        With gFrm買掛売掛明細
            Call .subPara_new()
            .gintDataTableNo = 1                                    'dataTable_No
            .gintBaraType = 0                                       'Ｔyｐｅ
            ' Same shape as the slip-total step, but condition 10 replaces 8 as the fifth group.
            ' The rows must carry GGYO and the U_URTZM_ product, department, quantity and amount
            ' columns.
            .gblnFrmDisp = True
            '
            .gParaヒント(6).strHinto = " /* +INDEX(sitzM_idx_1) */ "

            Call sub売掛売掛明細_共通項目作成()

            .gPara基本(1).blnWhereFlag = True           '
            .gPara基本(1).lngFrom = gKyaku_Item(intI).intSime_DateS            '
            .gPara基本(1).lngTo = gKyaku_Item(intI).intSime_DateE            '
            '
            .gPara基本(4).blnWhereFlag = True           '
            .gPara基本(4).lngFrom = gKyaku_Item(intI).lngKyaku
            .gPara基本(4).lngTo = gKyaku_Item(intI).lngKyaku

            .gPara基本(2).intGroup = 0
            '
            .gPara基本(1).intGroup = 1

            .gPara基本(9).intGroup = 2
            .gPara基本(5).intGroup = 3
            .gPara基本(6).intGroup = 4
            .gPara基本(10).intGroup = 5

            .gPara取得(14).blnGetFlag = True

            .gPara明細(7).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True
            .gPara明細(9).blnGetFlag = True
            .gPara明細(10).blnGetFlag = True
            .gPara明細(11).blnGetFlag = True
            .gPara明細(12).blnGetFlag = True

            .ShowDialog()

            If .gblnCancel = False Then

                mdecRec_Cnt = 1


                Call sub伝票明細取得処理_1(gKyaku_Item(intI).lngKyaku)

            Else
                Call subErr_Syori()
                Exit Sub

            End If
        End With

    End Sub

    Private Sub sub伝票明細取得処理_1(ByVal lngKyaku As Long)
        Dim intI As Integer
        Dim dROW As DataRow

        With gFrm買掛売掛明細

            ' Each result row becomes or updates one item line keyed by its line number.
            If gFrm買掛売掛明細.gudtOutTable_1.Rows.Count = 0 Then
                'データ有りません

            Else

                For intI = 0 To gFrm買掛売掛明細.gudtOutTable_1.Rows.Count - 1
                    dROW = gFrm買掛売掛明細.gudtOutTable_1.Rows(intI)

                    Call Sub伝票明細データ_Set(dROW, lngKyaku)
                Next
            End If
        End With
    End Sub

    Private Sub subErr_Syori()

        ' Zeroing the count is what stops sub問合せ実行処理 after a cancelled step and keeps the key
        ' handlers from producing output.
        MsgBox("エラーが発生しましたので、処理を中止してください。")
        mdecRec_Cnt = 0
        With gFrmプリント範囲                             'プリント範囲に判断を渡します

            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
        End With
    End Sub


#End Region

#Region "画面定義データ構造 "
    ''' <summary>
    ''' Each field is one comma-separated definition row. XmlSerializer maps each public field to an
    ''' element of the same name, so renaming a field breaks the link to existing definition files.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        ''' <summary>
        ''' The printer name for header slot 11 and gstrPrinterNm. An empty value leaves both
        ''' without a printer.
        ''' </summary>
        Public Xmlプリンター As String
    End Structure
#End Region
End Class

' Holds the shared state for the MT0904 program: an Oracle connection, shared instances of lookup,
' message, date and form classes, DataTables for combo boxes, report layout arrays, settings
' values and the colour pairs for each report output mode. Two helper functions look up a name for
' a code. Each sets the company code from gintIni会社 and the given code on a shared lookup object,
' then calls its check method. If the check fails, they return message text fetched through
' gobjCommDB instead. A settings class at the end exposes a single synchronized default instance.
Imports System.Data.OracleClient
Imports System.Data.SqlTypes

Module ModMT0904_Main

#Region "Win32API"

    Public gHandle As IntPtr  '' ''win32: handle of viewer

#End Region

#Region "メイン処理"

    Public gstrName As String = "NNS_MATE"                                      'プロジェクト名用
    Public gstrVER As String = ""                                               'ver
    Public gstrPGMID As String = "MT0904"                                       '本体プログラムＩＤ
    ''' <summary>
    ''' The connection is created with no connection string, so a ConnectionString must be assigned
    ''' and Open called before any command uses it.
    ''' </summary>
    Public mcnnMate As OracleConnection = New OracleConnection()                'DB用コネクション
    ''' <summary>
    ''' All of these objects are built once, when the module is first touched, and are shared by
    ''' every caller, so property values set on them by one routine are still there for the next.
    ''' </summary>
    Public gobjCommDB As clsCommDB.mclsCommDB = New clsCommDB.mclsCommDB()
    Public gobjTenpo As clsTENPO.mclsTENPO = New clsTENPO.mclsTENPO()
    Public gobjBumon As clsBUMON.mclsBUMON = New clsBUMON.mclsBUMON
    Public gobjSystm As clsSYSTM.mclsSYSTM = New clsSYSTM.mclsSYSTM
    Public gobjSyohn As clsSYOHN.mclsSYOHN = New clsSYOHN.mclsSYOHN
    Public gobjSname As clsSNAME.mclsSNAME = New clsSNAME.mclsSNAME
    Public gobjKmf As clsKMF.mclsKMF = New clsKMF.mclsKMF          '仕入先ファイル
    Public gobjPassWord As cls共通.mFrmPassWord = New cls共通.mFrmPassWord
    ''' <summary>
    ''' gobj日付管理 and g日付管理 are two separate instances of the same class, so state set on one is not
    ''' visible through the other.
    ''' </summary>
    Public gobj日付管理 As cls共通.mCls日付管理 = New cls共通.mCls日付管理
    Public gFrmMs_Get As frmMASTER_GET.mfrmMASTER_GET = New frmMASTER_GET.mfrmMASTER_GET
    Public gFrm買掛売掛明細 As Frm買掛売掛明細.mFrm買掛売掛明細 = New Frm買掛売掛明細.mFrm買掛売掛明細
    Public gFrmプリント範囲 As Frmプリント範囲.mFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
    Public g日付管理 As New cls共通.mCls日付管理
#Region "カラーパターン"

    '帳票区分（表示）
    Public gcolF表示 As Color = Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As Color = Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As Color = Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As Color = Color.FromArgb(0, 130, 255)

    ''' <summary>
    ''' Background tints that pair with the F colours above by suffix. Each is a paler version of
    ''' its partner; for example the display colour 40,255,40 pairs with 190,255,190.
    ''' </summary>
    Public gcolB表示 As Color = Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As Color = Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As Color = Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As Color = Color.FromArgb(190, 255, 255)
#End Region

#End Region

#Region "グローバル変数"


    ''' <summary>
    ''' Starts as an empty table with no columns until code elsewhere fills it.
    ''' </summary>
    Public gdtbMain As New DataTable            'データテーブル
    Public gcntFP As New cntFkeyPanel.cntFkeyPanel
    '各コンボボックス設定用
    Public gdtbTenpo As New DataTable           '店舗
    Public gdtbDbnri As New DataTable           '得意先倉庫
    Public gdtbBunri As New DataTable           '得意先分類
    Public gdtbBumon As New DataTable           '商品部門
    Public gdtbSiire As New DataTable           '仕入先
    Public gdtbMaker As New DataTable           'メーカー
    Public gdtbTanto As New DataTable           '担当者
    Public gdtbSyohn As New DataTable           '商品
    ''' <summary>
    ''' gdtbKmf, dtbKmf and gdtbSiire are three distinct tables, so filling one leaves the others
    ''' empty.
    ''' </summary>
    Public gdtbKmf As New DataTable             '仕入先
    Public gdtbClass As New DataTable           '分類ファイル
    Public dtbKmf As New DataTable              '仕入先
    ''' <summary>
    ''' A VB array bound is the upper index, not the count, so (20) gives 21 elements (0 to 20),
    ''' (12) gives 13, (50) gives 51 and (5) gives 6.
    ''' </summary>
    Public gPara基本明細(20) As Frm買掛売掛明細.mFrm買掛売掛明細.基本項目   '帳票表示用
    Public gpara明細明細(12) As Frm買掛売掛明細.mFrm買掛売掛明細.明細項目   '帳票表示用
    Public gpara取得明細(50) As Frm買掛売掛明細.mFrm買掛売掛明細.取得項目   '帳票表示用
    Public gparaソート明細(5) As Frm買掛売掛明細.mFrm買掛売掛明細.ソート項目        '帳票表示用

    ''' <summary>
    ''' The same upper-bound rule applies here: gudtCommandData has 6 elements and gudt帳票ヘッダー項目Data
    ''' has 5.
    ''' </summary>
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目

    Public gudt項目Data(20) As Frmプリント範囲.mFrmプリント範囲.項目

#End Region

#Region "帳票ヘッダー項目"

    ''' <summary>
    ''' Thirty string slots for header captions. Fields declared with Dim inside a Structure are
    ''' Public, and each starts as Nothing until assigned.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Dim mstrHeaderNm1 As String     '日付
        Dim mstrHeaderNm2 As String     '店舗
        Dim mstrHeaderNm3 As String     'SEQ
        Dim mstrHeaderNm4 As String     '伝票区分
        Dim mstrHeaderNm5 As String     '科目区分
        Dim mstrHeaderNm6 As String     '仕入先
        Dim mstrHeaderNm7 As String     '返品額
        Dim mstrHeaderNm8 As String     '消費税
        Dim mstrHeaderNm9 As String     'その他加算額
        Dim mstrHeaderNm10 As String    '支払額
        Dim mstrHeaderNm11 As String    '残高
        Dim mstrHeaderNm12 As String    'item10
        Dim mstrHeaderNm13 As String    'item11
        Dim mstrHeaderNm14 As String    'item12
        Dim mstrHeaderNm15 As String    'item13
        Dim mstrHeaderNm16 As String    'item14
        Dim mstrHeaderNm17 As String    'item15
        Dim mstrHeaderNm18 As String    'item16
        Dim mstrHeaderNm19 As String    'item17
        Dim mstrHeaderNm20 As String    'item18
        Dim mstrHeaderNm21 As String    'item19
        Dim mstrHeaderNm22 As String    'item20
        Dim mstrHeaderNm23 As String    'item21
        Dim mstrHeaderNm24 As String    'item22
        Dim mstrHeaderNm25 As String    'item23
        Dim mstrHeaderNm26 As String    'item24
        Dim mstrHeaderNm27 As String    'item25
        Dim mstrHeaderNm28 As String    'item26
        Dim mstrHeaderNm29 As String    'item27
        Dim mstrHeaderNm30 As String
    End Structure

#End Region

#Region "その他変数"

    ''' <summary>
    ''' None of these settings have initial values, so they read as 0, Nothing or False until
    ''' something assigns them.
    ''' </summary>
    Public gintIni会社 As Integer               'INI書き込み変数
    Public gintIni店舗 As Integer               'INI書き込み変数
    Public gstrIni名称 As String                'INI書き込み変数
    Public gintIni端末 As Integer               'INI書き込み変数
    Public gstrIni端末名称 As String            'INI書き込み変数
    Public glngIni担当者 As Long                'INI書き込み変数
    Public gintInt複数起動 As Integer           'INI書き込み変数
    Public gstrIniオラクル As String            'INI書き込み変数
    Public gstrIniCSV_READ_PATH As String       'INI書き込み変数
    Public gstrIniCSV_READ_PATHLast As String   'INI書き込み変数
    Public gintIniCSV_READ_Last As Integer      'INI書き込み変数
    Public gstrIniCSV_WRITE_PATH As String      'INI書き込み変数
    Public gstrIniCSV_WRITE_PATHLast As String  'INI書き込み変数
    Public gintIniCSV_WRITE_Last As Integer     'INI書き込み変数
    Public gstrIniEXCEL_PATH As String          'INI書き込み変数
    Public gstrIniPDF_PATH As String            'INI書き込み変数
    Public gstrIniLOG_PATH As String            'INI書き込み変数
    Public gstrIniLOG As String                 'INI書き込み変数
    Public gintIni端末Level As Integer          'INI書き込み変数
    Public gintIni担当Level As Integer          'INI書き込み変数
    Public gintIniメンテMode As Integer         'INI書き込み変数
    Public gblnIni実行chk As Boolean            'INI書き込み変数
    Public gintIniSuperPassWord As Integer      'INI書き込み変数
    Public gintIniPrintNo As Integer            'INI書き込み変数
    Public gintIni検索 As Integer               'INI書き込み変数
    Public gintIni処理店舗 As Integer           'INI書き込み変数
    Public gstrIniプリンター As String          'INI書き込み変数
    Public gintIni週開始曜日 As Integer         'INI書き込み変数
    Public gintIniTotalPage As Integer          'キャッシュフロー用
    Public gintSyohnTenpoLock As Integer        '商品名の時の店舗でのロック


    Public gstrAPL_PATH As String               'アプリケーションＰＡＴＨ（アプリケーション引数）
    Public gintSTART_Date As Integer            '処理開始年月日
    Public gintSTART_Time As Integer            '処理開始時間
    Public gint期首 As Integer                  '期首
    Public gint締日 As Integer                  '締日
    Public gintPrintType As Integer             '帳票印刷区分用
    Public gblnItemTenpo As Boolean = False     '帳票用に制御
    Public gblnAllTenpo As Boolean = False      '帳票用に制御
    ''' <summary>
    ''' A single row of amounts keyed by date, store, sequence, slip and category. Only one shared
    ''' instance, gItemData, is declared, so each new row overwrites the last.
    ''' </summary>
    Public Structure UriData
        Public intDate As Integer
        Public intTenpo As Integer
        Public intSEQ As Integer
        Public intDENP As Integer
        Public intKubn As Integer
        Public decSIIRE As Decimal
        Public decHenpin As Decimal
        Public decTax As Decimal
        Public decSonota As Decimal
        Public decHarai As Decimal
        Public decZan_E As Decimal
    End Structure
    Public gItemData As UriData

    Public Structure Kyakudata
        Public lngKyaku As Long             '顧客コード
        Public intSime_DateS As Integer       '締め日
        Public intSime_DateE As Integer       '締め日
    End Structure

    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is sized with ReDim. gKyaku_Max is
    ''' a separate integer, and nothing here ties it to the array length.
    ''' </summary>
    Public gKyaku_Item() As Kyakudata
    Public gKyaku_Max As Integer

    Public gblnTenpo_Item As Boolean = False     '帳票用に制御
    Public gblnTenpo_All As Boolean = False      '帳票用に制御
    Public gblnItem As Boolean = False      '帳票用に制御

    Public gdtmS_Date As Date       'スタート時点における年月日
    Public gdtmE_Date As Date       'スタート時点における年月日
    Public gHeaderTitle As String
    Public gintRbnFlag As Integer
    Public gstrPrinterNm As String    '選択されたプリンター
    Public mblnFromTo As Boolean

    Public Structure FromToData
        Public strFrom As String
        Public strTo As String
    End Structure


#End Region

#Region "便利関数"

    ''' <summary>
    ''' Sets the company and store code on the shared gobjTenpo and calls fncTENPO_Check. On success
    ''' it returns mstrTENPO_Name. On failure it asks gobjCommDB for message 87 and returns
    ''' mstrMsg_1. If the message lookup also fails, it returns the empty string it started with.
    ''' </summary>
    Public Function gFnc店舗名称取得(ByVal intCd As Integer) As String
        '機能      :店舗名取得処理関数
        '返り値    :店舗コードに対する店舗名称
        '引き数    :イ）put  intCd    -  店舗コード
        '備考      :

        Dim strRtn As String = ""
        Dim bln As Boolean
        With gobjTenpo
            ' The company code comes from gintIni会社, which is 0 until assigned, so a lookup made
            ' before that value is set uses company 0.
            .mintKAISYA = gintIni会社
            .mintCD = intCd

            bln = .fncTENPO_Check

            If bln Then
                strRtn = .mstrTENPO_Name
            Else
                ' For an unknown store code the caller gets message text rather than an empty
                ' string, so a result that is not empty does not by itself mean the code exists.
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strRtn = .mstrMsg_1
                    End If
                End With
            End If
        End With

        Return strRtn

    End Function

    ''' <summary>
    ''' Follows the same path as the store lookup, but through gobjKmf: it sets mintKaisya and the
    ''' Long code mlngCd, calls fncKmf_Check, and returns either mstrKmf_Name or the text of message
    ''' 87.
    ''' </summary>
    Public Function gFnc顧客名称取得(ByVal lngCd As Long) As String
        '機能      :仕入先先名取得処理関数
        '返り値    :仕入先コードに対する仕入先名称
        '引き数    :イ）put  lngCd    -  仕入先コード
        '備考      :

        Dim strRtn As String = ""
        Dim bln As Boolean
        With gobjKmf
            .mintKaisya = gintIni会社
            .mlngCd = lngCd

            bln = .fncKmf_Check

            If bln Then
                strRtn = .mstrKmf_Name
            Else
                ' As in the store lookup, both a failed check and a failed message fetch leave the
                ' result empty, or set to the message text, so callers cannot tell these cases
                ' apart from the return value alone.
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strRtn = .mstrMsg_1
                    End If
                End With
            End If
        End With

        Return strRtn

    End Function

#End Region

End Module

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGenerated(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' ApplicationSettingsBase.Synchronized wraps the new instance so that access goes through
        ''' a synchronized wrapper. It is created once, when the class is first used.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        ''' <summary>
        ''' Returns the same shared instance on every call, so changes made through it are seen by
        ''' all callers.
        ''' </summary>
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

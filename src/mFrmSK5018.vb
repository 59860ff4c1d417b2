Option Strict On
Option Explicit On

Imports System.Data
Imports System.Math

''' <summary>
''' Runs the tender-type daily report. On load it opens or reuses the shared database connection,
''' reads the screen definitions and builds empty data tables. On Shown it sets up the shared
''' range-input form and shows it modally. Every function key pressed there comes back to
''' gFrmプリント範囲_Out, which runs the aggregation, lays tender kinds 2 to 5 side by side per store, and
''' then previews, prints, or writes a PDF or CSV. Closing the range form closes this form, and its
''' FormClosed handler releases the shared objects.
''' </summary>
Public Class mFrmSK5018

#Region "宣言"

    '-- Ｆキー処理用 --
    Private Const C_F終了 As Integer = 1
    ''' <summary>
    ''' These function-key numbers index CntFP's per-key arrays and the range form's Fkey table, and
    ''' the same value arrives as e in gFrmプリント範囲_Out. Indexes 13 and 17 are drawn with the labels
    ''' "F1 " and "F5 ", so for those two keys the on-screen label is not the index.
    ''' </summary>
    Private Const C_F中止 As Integer = 3
    Private Const C_F印刷 As Integer = 5
    Private Const C_F即印刷 As Integer = 6
    Private Const C_FＰＤＦ As Integer = 7
    Private Const C_FＣＳＶ As Integer = 8
    Private Const C_F実行 As Integer = 12
    Private Const C_F担当 As Integer = 13
    Private Const C_F設定 As Integer = 17

    '-- キー値ｾｯﾄ用 --
    Private Const C_店舗 As Integer = 1
    ''' <summary>
    ''' Item numbers: each selects the gudt項目Data slot that sub各項目定義変換処理 fills from the XmlData
    ''' field of the same name; slot 0 takes the title line. C_担当者変更 (91) lies outside the run 1 to
    ''' 20 and is not used as a slot here.
    ''' </summary>
    Private Const C_年月 As Integer = 2
    Private Const C_日付 As Integer = 3
    Private Const C_大分 As Integer = 4
    Private Const C_分類 As Integer = 5
    Private Const C_部門 As Integer = 6
    Private Const C_仕入先 As Integer = 7
    Private Const C_メーカー As Integer = 8
    Private Const C_商品 As Integer = 9
    Private Const C_得意先 As Integer = 10
    Private Const C_担当者 As Integer = 11
    Private Const C_担当者変更 As Integer = 91
    Private Const C_クラス As Integer = 12
    Private Const C_委託 As Integer = 13
    Private Const C_レポート As Integer = 14
    Private Const C_レジ As Integer = 15
    Private Const C_品番 As Integer = 16
    Private Const C_カラー As Integer = 17
    Private Const C_サイズ As Integer = 18
    Private Const C_季節 As Integer = 19
    Private Const C_年月日 As Integer = 20
    ''' <summary>
    ''' From/To codes come in pairs: for item number k the From code is 2k-1 and the To code is 2k.
    ''' For example, C_年月 = 2 gives C_年月F = 3 and C_年月T = 4, and C_年月日 = 20 gives 39 and 40.
    ''' gFrmプリント範囲_TxtIn compares its e against these codes.
    ''' </summary>
    Private Const C_店舗F As Integer = 1
    Private Const C_年月F As Integer = 3
    Private Const C_日付F As Integer = 5
    Private Const C_大分F As Integer = 7
    Private Const C_分類F As Integer = 9
    Private Const C_部門F As Integer = 11
    Private Const C_仕入先F As Integer = 13
    Private Const C_メーカーF As Integer = 15
    Private Const C_商品F As Integer = 17
    Private Const C_得意先F As Integer = 19
    Private Const C_担当者F As Integer = 21
    Private Const C_クラスF As Integer = 23
    Private Const C_委託F As Integer = 25
    Private Const C_レポートF As Integer = 27
    Private Const C_レジF As Integer = 29
    Private Const C_品番F As Integer = 31
    Private Const C_カラーF As Integer = 33
    Private Const C_サイズF As Integer = 35
    Private Const C_季節F As Integer = 37
    Private Const C_年月日F As Integer = 39
    ''' <summary>
    ''' Each To code is the even member of its pair and always one more than the matching From code.
    ''' </summary>
    Private Const C_店舗T As Integer = 2
    Private Const C_年月T As Integer = 4
    Private Const C_日付T As Integer = 6
    Private Const C_大分T As Integer = 8
    Private Const C_分類T As Integer = 10
    Private Const C_部門T As Integer = 12
    Private Const C_仕入先T As Integer = 14
    Private Const C_メーカーT As Integer = 16
    Private Const C_商品T As Integer = 18
    Private Const C_得意先T As Integer = 20
    Private Const C_担当者T As Integer = 22
    Private Const C_クラスT As Integer = 24
    Private Const C_委託T As Integer = 26
    Private Const C_レポートT As Integer = 28
    Private Const C_レジT As Integer = 30
    Private Const C_品番T As Integer = 32
    Private Const C_カラーT As Integer = 34
    Private Const C_サイズT As Integer = 36
    Private Const C_季節T As Integer = 38
    Private Const C_年月日T As Integer = 40

    ''' <summary>
    ''' Slot numbers into gudtチェックボックス項目Data. Slot 1 is the print-store group whose first three
    ''' boxes FrmSK5018_Shown pre-checks.
    ''' </summary>
    Private Const C_チェック1 As Integer = 1
    Private Const C_チェック2 As Integer = 2

    ''' <summary>
    ''' Slot numbers into gudtラジオボックス項目Data. Slot 2 is the period group that subCommand_処理 may
    ''' preset from the first command-line argument.
    ''' </summary>
    Private Const C_ラジオ1 As Integer = 1
    Private Const C_ラジオ2 As Integer = 2

    ''' <summary>
    ''' Header slot numbers index gudt帳票ヘッダー項目Data directly. FrmSK5018_Shown subtracts one from them
    ''' to address the zero-based mcntHP_NAME array, so C_ヘッダー1 writes slot 0 there.
    ''' </summary>
    Private Const C_ヘッダー1 As Integer = 1
    Private Const C_ヘッダー2 As Integer = 2
    Private Const C_ヘッダー3 As Integer = 3
    Private Const C_ヘッダー4 As Integer = 4

    ''' <summary>
    ''' C_基本 (0) is the value passed as gintBaraType and as the GTENPO sort type in sub集計合計_共通項目作成.
    ''' </summary>
    Private Const C_基本 As Integer = 0
    Private Const C_バラ As Integer = 1

    ''' <summary>
    ''' True only when mFrmSK5018_Load opened the connection itself. FormClosed closes the
    ''' connection only in that case, so a connection that was already open when the form loaded is
    ''' left open.
    ''' </summary>
    Private mblnDBOpen As Boolean

    ''' <summary>
    ''' This path is relative: subXml_画面定義_Read prefixes gstrAPL_PATH, so the file sits in an INI
    ''' folder beside the executable. FrmSK5018_Shown hands the same relative name to the range
    ''' form.
    ''' </summary>
    Private mstr画面定義_File As String = _
                    "\INI\SK5018_ﾃﾝﾀﾞｰ種別日報.xml"
    Private mstrXml画面定義_File As String

    'ｼﾘｱﾗｲｽﾞするため必要
    Private Shift_JIS As System.Text.Encoding = _
                      System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Shift_JIS is used both when subXML_NoFile writes the default file and when subXml_画面定義_Read
    ''' reads it back, so the Japanese labels round-trip. One XmlSerializer for XmlData serves both
    ''' directions.
    ''' </summary>
    Private serializer As _
              New Xml.Serialization.XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Each field holds one comma-separated definition line. Position 0 is never read by any
    ''' conversion routine, so real values start at index 1. The order of values inside a line must
    ''' match the index mapping in the sub...定義変換処理 routine that parses that kind of line.
    ''' </summary>
    Public Structure XmlData
        '-- スキーマ名称 --
        Public Xml名称 As String     'スキーマ 名称

        '-- 画面タイトル行 --
        Public Xmlタイトル As String     'スキーマ 名称
        '-- 画面項目行 --
        Public Xml店舗 As String     'スキーマ 名称
        Public Xml年月 As String     'スキーマ 名称
        Public Xml日付 As String     'スキーマ 名称
        Public Xml大分類 As String     'スキーマ 名称
        Public Xml分類 As String     'スキーマ 名称
        Public Xml部門 As String     'スキーマ 名称
        Public Xml仕入先 As String     'スキーマ 名称
        Public Xmlメーカー As String     'スキーマ 名称
        Public Xml商品 As String     'スキーマ 名称
        Public Xml得意先 As String
        Public Xml担当者 As String     'スキーマ 名称
        Public Xmlクラス As String     'スキーマ 名称
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String     'スキーマ 名称
        Public Xmlカラー As String     'スキーマ 名称
        Public Xmlサイズ As String     'スキーマ 名称
        Public Xml季節 As String     'スキーマ 名称
        Public Xml年月日 As String
        '-- 画面チェックボックス項目 --
        Public Xmlチェック1 As String     'スキーマ 名称
        Public Xmlチェック2 As String     'スキーマ 名称
        '-- 画面ラジオボタン項目 --
        Public Xmlラジオ1 As String     'スキーマ 名称
        Public Xmlラジオ2 As String
        '-- 帳票ヘッダー項目 --
        Public Xml帳票ヘッダーA As String     'スキーマ 名称
        Public Xml帳票ヘッダーB As String     'スキーマ 名称
        Public Xml帳票ヘッダーC As String     'スキーマ 名称
        Public Xml帳票ヘッダーD As String     'スキーマ 名称
        '-- プリンター --
        Public Xmlプリンター As String 'スキーマ 名称
    End Structure

    ''' <summary>
    ''' Filled either by deserialising the definition file or from subXML_NoFile's defaults, then
    ''' parsed into the g...Data arrays by subXml_to_項目Data. FrmSK5018_Shown also reads Xmlプリンター
    ''' from it directly.
    ''' </summary>
    Public mXml画面定義 As XmlData

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    ''' <summary>
    ''' Holds the raw command-line argument string, captured in Load before the definitions are
    ''' read. subXml_to_項目Data splits it on commas into gudtCommandData.
    ''' </summary>
    Private mstrCommand As String

#End Region


#Region "ボタン＆その他イベント処理"

    ''' <summary>
    ''' Entry point. Windows Forms needs a single-threaded apartment on its UI thread, and
    ''' Application.Run keeps the message loop running until this form closes.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New mFrmSK5018)
    End Sub

#Region "コンストラクタ"
    Public Sub New()
        '>>2011/08/05 障害連絡票№14816対応 ADD START 
        InitializeComponent()
        '>>2011/08/05 障害連絡票№14816対応 ADD END 
    End Sub
#End Region

#Region "Form_Closed"
    ''' <summary>
    ''' Runs once the form has closed. The staff number (five digits, e.g. 7 becomes "00007"), the
    ''' staff level and the last CSV folder are written into Xml初期設定 before psb共通終了 is called, so
    ''' that call sees values changed during the session, such as the folder remembered by
    ''' subＣＳＶ書出処理. The shared objects and helper forms are released afterwards.
    ''' </summary>
    Private Sub mFrmSK5018_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()
        ' Only a connection that this form opened is closed; see mblnDBOpen.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' References are released only after the close above, because gobjCommDB is still needed
        ' there to reach mcnnMate.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing            'clsBUMON
        gobjTanto = Nothing             'clsTANTO
        gobjSiire = Nothing              'clsSIIRE
        gobjMaker = Nothing             'clsMAKER
        gobjRegmf = Nothing             'clsREGMF
        gobjSystm = Nothing             'clsSYSTM
        gobjClass = Nothing           'clsCLASS
        gobjSname = Nothing           'clsSNAME
        gFrmMs_Get = Nothing
        gFrm集計合計 = Nothing
        gFrmプリント範囲 = Nothing
    End Sub
#End Region

#Region "Form_Load"
    ''' <summary>
    ''' The startup order matters. The application path must be set before common start-up and
    ''' before the definition file is located. The connection must be in place and handed to every
    ''' helper before any of them queries. The initial settings are copied before the definitions
    ''' are read and before the company-based system lookup. The data tables are built last, ready
    ''' for the first print run.
    ''' </summary>
    Private Sub mFrmSK5018_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' -- 追加 --
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath()
        gobjCommDB.mstrPATH = gstrAPL_PATH
        ' -- 変更 17/09/01 --
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        ' There are two cases. With no open connection, gobjCommDB opens one and this form records
        ' that it owns it. With a connection already open, that connection is pushed into
        ' gobjCommDB instead, and ownership stays where it was.
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If
        ' ----------------------------

        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate      'clsBUMON
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate       'clsTANTO
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate      'clsSIIRE
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate      'clsMAKER
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate      'clsSYOHN
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate      'clsKMF
        gobjClass.mcnnMate = gobjCommDB.mcnnMate        'clsCLASS
        gobjSname.mcnnMate = gobjCommDB.mcnnMate        'clsSNAME
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate      'clsREGMF
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate      'clsSYSTM
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計合計.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        ' The helpers also share gobjCommDB, which supplies messages, the system date and the
        ' initial settings used below.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB      'clsBUMON
        gobjTanto.mobjcommDB = gobjCommDB       'clsTANTO
        gobjSiire.mobjcommDB = gobjCommDB      'clsSIIRE
        gobjMaker.mobjcommDB = gobjCommDB      'clsMAKER
        gobjRegmf.mobjcommDB = gobjCommDB      'clsREGMF
        gobjSystm.mobjcommDB = gobjCommDB      'clsSYSTM
        gobjSyohn.mobjcommDB = gobjCommDB           'clsSYOHN
        gobjKmf.mobjcommDB = gobjCommDB             'clsKMF
        gobjClass.mobjcommDB = gobjCommDB           'clsCLASS
        gobjSname.mobjcommDB = gobjCommDB           'clsSNAME
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        ' The start date and time are taken once from the common object's clock reading.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time
        ' ------------------------------------------------------------
        ' 初期設定処理_SET
        ' ------------------------------------------------------------
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)         '初期会社
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)         '初期店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称               '初期設定ファイルＩＤ
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)         '初期端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称       '初期端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)     '初期担当者
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル       '起動時のオラクル設定

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH　'取込みファイル格納パス
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast　'前回取込みファイル格納パス
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)　'前回パス保存
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH　'出力ファイル格納パス
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast　'前回出力ファイル格納パス
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)　'前回パス保存
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH　'エクセル格納パス
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH　'PDF格納パス
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH         'ログファイル格納パス
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG　'ログファイル出力有無
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)  '端末Level
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)  '担当者Level
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)    'メンテMode　1:メンテＯＮ　0:メンテＯＦＦ
        ' CBool on the setting text turns "1" into True and "0" into False.
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)  '実行チェック　1:チェック有り　0:チェック無し
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)
        ' ------------------------------------------------------------
        mstrCommand = Command()
        Call subXml_画面定義_Read()
        ' ------------------------------------------------------------
        '   システムＭから得意先使用区分を取得して初期化
        ' ------------------------------------------------------------
        Call gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        Call gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME       '-- 期首 --
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME         '-- 締日 --
        ' ------------------------------------------------------------

        Call subMainDataTable_Set()
        Call subTender2DataTable_Set()
        Call subTender3DataTable_Set()
        Call subTender4DataTable_Set()
        Call subTender5DataTable_Set()
        ' Builds the name lookup used to label each tender row. It must run after gobjSname has
        ' received the shared connection above.
        subGetSnameNM()     ' -- 03/01 追加
    End Sub
#End Region

#Region "Form_Shown"
    ''' <summary>
    ''' Runs after the main form first appears. It wires the range form's events to the handlers
    ''' below, copies the parsed definition arrays into it, fills its header and function-key bar,
    ''' and presets the checkboxes and period option. It then shows the range form modally; when
    ''' that dialog returns, this form closes, which ends the application.
    ''' </summary>
    Private Sub FrmSK5018_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        With gFrmプリント範囲
            ' Handlers are attached here for the single ShowDialog call below. Every key press and
            ' field event raised by the range form comes back through them.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            '-- 移送 --
            .mstr画面定義_File = mstr画面定義_File
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data
            ' The window title is the program ID plus the title memo with all full-width and
            ' half-width spaces removed. gHeaderTitle keeps its inner spaces and is reused later
            ' for the CSV and PDF titles and file names.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
            With .CntHP
                Call .mcntHP_Init()
                ' Header slots 0 to 8 hold the title, name and version, then label/value pairs for
                ' store, terminal and staff. A value is formatted with "####0", so store 12 shows
                ' as "12" and store 0 as "0", because the last digit is forced.
                .mcntHP_NAME(C_ヘッダー1 - 1) = gHeaderTitle
                .mcntHP_NAME(C_ヘッダー2 - 1) = gstrName
                .mcntHP_NAME(C_ヘッダー3 - 1) = gstrVER
                .mcntHP_NAME(C_ヘッダー4 - 1) = "店舗番号:"      ' 追加 '
                .mcntHP_NAME(C_ヘッダー4) = Format(gintIni店舗, "####0")　　' 追加 '
                .mcntHP_NAME(C_ヘッダー4 + 1) = "端末番号:"      '追加'
                .mcntHP_NAME(C_ヘッダー4 + 2) = Format(gintIni端末, "####0")　　' 追加 '
                .mcntHP_NAME(C_ヘッダー4 + 3) = "担当者:"      '追加'
                .mcntHP_NAME(C_ヘッダー4 + 4) = Format(glngIni担当者, "####0")　　' 追加 '
                ' The printer name from the definition file goes into slot 11 only when it is not
                ' blank. A blank setting leaves whatever mcntHP_Init put there.
                If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                    .mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
                End If

                Call .mcntHP_Disp()
            End With

            '-- 最終行ファンクションキー情報設定 --
            Call .CntFP.mcntFP_Init()
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True

            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red

            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示

            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            ' Fkey 1 to 24 are first copied from CntFP's flags. The eight keys this form handles
            ' are then forced on again, so Fkey ends up enabled for 3, 13 and 17 even though CntFP
            ' lists them as disabled.
            Dim i As Integer
            For i = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next
            .CntFP.cntsubFP_Disp(1)
            .mblnChk_Cancel = False
            ' Slot 8 is rewritten as five digits (7 becomes "00007"), replacing the "####0" form
            ' set above, and the header is redrawn.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = True
            .Fkey(C_F即印刷) = True
            .Fkey(C_FＰＤＦ) = True
            .Fkey(C_FＣＳＶ) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True
            .subFkey_Function()

            ' ----------------------
            '   帳票店舗Defult Set
            ' ----------------------
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm3_Chk = True

            ' The command-line preset must be applied before ShowDialog, so that the period option
            ' appears already chosen.
            Call subCommand_処理()
            ' Blocks until the range form closes. The F1 branch of gFrmプリント範囲_Out closes both
            ' forms, and Me.Close below also ends this form when the dialog closes in any other
            ' way.
            .ShowDialog()
            Me.Close()
        End With
    End Sub
#End Region

#Region "subCommand_処理"
    ''' <summary>
    ''' Presets the period radio group (slot 2) from the first command-line argument, but only when
    ''' that group's definition flag is 1. The built-in default has flag 0, so there the argument is
    ''' ignored. Values 1 to 5 pick the matching option; a missing, non-numeric, zero or other value
    ''' picks option 6. For example, "3" checks option 3, while "abc" or "9" checks option 6. Only
    ''' one check flag is set; the others are not cleared here.
    ''' </summary>
    Private Sub subCommand_処理()

        Dim i As Integer
        With gFrmプリント範囲
            i = C_ラジオ2      'ラジオ2

            If .gudtラジオボックス項目Data(i).mintFlag = 1 Then
                If gudtCommandData(1).mstrConnand = vbNullString Then
                    .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                ElseIf IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                    .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrConnand) = 0 Then
                    .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                Else
                    Select Case CInt(gudtCommandData(1).mstrConnand)
                        Case 1
                            .gudtラジオボックス項目Data(i).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(i).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(i).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(i).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(i).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
                    End Select
                End If

            End If

        End With

    End Sub
#End Region


#End Region

#Region "各関数処理"

#Region "subXml_画面定義_Read"
    ''' <summary>
    ''' Looks for the definition file beside the executable. If it exists, it is deserialised and
    ''' parsed; if either step fails, message 90 is shown and the form is asked to close. If it is
    ''' absent, subXML_NoFile first writes the built-in defaults, so later runs read the same
    ''' content back, and those defaults are then parsed directly.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        Dim objStreamReader As IO.StreamReader

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If IO.File.Exists(mstrXml画面定義_File) Then
            objStreamReader = New IO.StreamReader( _
                               mstrXml画面定義_File, Shift_JIS)
            Try
                ' A failure inside subXml_to_項目Data, such as a non-numeric field, also lands in
                ' the Catch below, not only a malformed XML file.
                mXml画面定義 = CType(serializer.Deserialize(objStreamReader), XmlData)
                objStreamReader.Close()
                subXml_to_項目Data()

            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                objStreamReader.Close()
                Me.Close()
            End Try
        Else
            Call subXML_NoFile()
            subXml_to_項目Data()
        End If
    End Sub
#End Region

#Region "subXML_NoFile"
    ''' <summary>
    ''' Fills every XmlData field with the built-in definitions and writes them out in Shift_JIS,
    ''' overwriting any existing file (append is False). Later edits to that file override these
    ''' defaults without a rebuild.
    ''' </summary>
    Private Sub subXML_NoFile()

        Dim objStreamWriter As IO.StreamWriter

        With mXml画面定義
            ' This column-name row records the field order for anyone editing the file;
            ' subXml_to_項目Data never parses Xml名称.
            .Xml名称 = "Dummy,Name            ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

            '-- タイトル行 --
            .Xmlタイトル = "Dummy,            ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,ﾃ ﾝ ﾀﾞ ｰ 種 別 日 報                                       ,                  ,"

            '-- 画面項目行 --
            .Xml店舗 = "Dummy,店舗コード*:    ,0010,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
            ' Worked example for an item line. In Xml年月, position 2 "0000" gives mintFlag 0,
            ' positions 4 and 5 give X 220 and Y 228, position 8 gives Home 900, and positions 13
            ' and 14 give a range of 0 to 999999. Position 15 gives a maximum of 7 bytes, and
            ' position 12 is forced to 0 because the flag is not 1.
            .Xml年月 = "Dummy,基準年月*:      ,0000,000,0220,0228,0000,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
            .Xml日付 = "Dummy,日付*:          ,0001,001,0220,0176,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000007,00000000,日付を設定してください。                                   ,                  ,"
            .Xml大分類 = "Dummy,大分類*:      ,0000,004,0220,0234,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
            .Xml分類 = "Dummy,分類*:          ,0000,005,0220,0286,0000,0001,0006,00000,0000,分類                  ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
            .Xml部門 = "Dummy,部門*:          ,0000,006,0220,0336,0000,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
            .Xml仕入先 = "Dummy,仕入先*:      ,0000,007,0220,0386,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
            .Xmlメーカー = "Dummy,ブランド*:  ,0000,008,0220,0386,0000,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"

            .Xml商品 = "Dummy,商品*:          ,0000,010,0220,0498,0000,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
            .Xml得意先 = "Dummy,得意先*:      ,0000,012,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
            .Xml担当者 = "Dummy,担当者*:    　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
            .Xmlクラス = "Dummy,クラス*:    　,0000,009,0220,0498,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
            .Xml委託 = "Dummy,委託:     　    ,0000,019,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
            .Xmlレポート = "Dummy,順位:       ,0000,015,0220,0332,0000,0001,0999,00001,0000,レポート　            ,000000000,0000000000000,0000000000999,0000000003,00000001,順位を設定してください。　                      　　       ,                  ,"
            .Xmlレジ = "Dummy,レジ番号:       ,0000,020,0220,0430,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

            ' Only 品番 uses text bounds: its From is blank and its To is a run of z characters,
            ' neither of which CLng could convert. sub各項目定義変換処理 therefore keeps them as trimmed
            ' strings for C_品番.
            .Xml品番 = "Dummy,品番*: 　　　 　,0000,021,0220,0436,0000,0001,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
            .Xmlカラー = "Dummy,カラー*:    　,0000,021,0220,0286,0000,0001,0999,00001,0000,カラー　　            ,000000000,0000000000000,0000000000999,0000000003,00000001,カラーを設定してください。　　　　　　　　　　　　     ,                  ,"
            .Xmlサイズ = "Dummy,サイズ*: 　 　,0000,021,0220,0486,0000,0001,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
            .Xml季節 = "Dummy,シーズン*: 　 　,0000,021,0220,0176,0000,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
            ' 年月日 has flag 0 and a maximum of 8 bytes. Its ToTxtFlag of 1 is discarded during
            ' parsing because only flag 1 keeps that field.
            .Xml年月日 = "Dummy,売上対象期間*:,0000,001,0220,0332,0000,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"

            '-- 画面チェックボックス項目 --
            .Xmlチェック1 = "Dummy,0,プリント店舗,220,420,590,062,1,152,024,個別店舗,1,304,024,事業部合計,1,456,024,店舗合計,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
            .Xmlチェック2 = "Dummy,0,プリント店舗,222,400,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

            '-- 画面ラジオボタン項目 --
            .Xmlラジオ1 = "　Dummy,0,ﾍﾞｽﾄ・ﾜｰｽﾄ  ,270,490,590,062,1,152,024,ﾍﾞｽﾄ    ,1,388,024,ﾜｰｽﾄ    ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
            .Xmlラジオ2 = "　Dummy,0,期間指定    ,030,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"

            '-- 帳票ヘッダー項目 --
            .Xml帳票ヘッダーA = "Dummy,,,売上回数,売上金額,,,売上回数,売上金額,,,売上回数,売上金額,,,売上回数,売上金額,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

            '-- プリンター設定 --
            .Xmlプリンター = ""

        End With

        '---- Initial File Create ----
        objStreamWriter = New IO.StreamWriter( _
                                        mstrXml画面定義_File, False, Shift_JIS)
        ' The serializer writes every XmlData field, so the file created here contains the full
        ' set that the reader expects on the next start.
        serializer.Serialize(objStreamWriter, mXml画面定義)
        objStreamWriter.Close()
    End Sub
#End Region

#Region "subXml_to_項目Data"
    ''' <summary>
    ''' Splits each definition line on commas and passes the parts to the routine for its kind.
    ''' Ordinary items go into gudt項目Data by item number, checkbox and radio groups into their
    ''' arrays, and report headers into slots 1 to 4. A line with too few parts or a non-numeric
    ''' number field throws. The printer name is copied as is, and the command-line string is split
    ''' last.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        With mXml画面定義
            gudt項目Data(0).mintHome = 14

            strData = Split(.Xmlタイトル, ",")
            Call sub各項目定義変換処理(strData, 0)

            strData = Split(.Xml店舗, ",")
            Call sub各項目定義変換処理(strData, C_店舗)

            strData = Split(.Xml年月, ",")
            Call sub各項目定義変換処理(strData, C_年月)

            strData = Split(.Xml日付, ",")
            Call sub各項目定義変換処理(strData, C_日付)

            strData = Split(.Xml大分類, ",")
            Call sub各項目定義変換処理(strData, C_大分)

            strData = Split(.Xml分類, ",")
            Call sub各項目定義変換処理(strData, C_分類)

            strData = Split(.Xml部門, ",")
            Call sub各項目定義変換処理(strData, C_部門)

            strData = Split(.Xml仕入先, ",")
            Call sub各項目定義変換処理(strData, C_仕入先)

            strData = Split(.Xmlメーカー, ",")
            Call sub各項目定義変換処理(strData, C_メーカー)

            strData = Split(.Xml商品, ",")
            Call sub各項目定義変換処理(strData, C_商品)

            strData = Split(.Xml得意先, ",")
            Call sub各項目定義変換処理(strData, C_得意先)

            strData = Split(.Xml担当者, ",")
            Call sub各項目定義変換処理(strData, C_担当者)

            strData = Split(.Xmlクラス, ",")
            Call sub各項目定義変換処理(strData, C_クラス)

            strData = Split(.Xml委託, ",")
            Call sub各項目定義変換処理(strData, C_委託)

            strData = Split(.Xmlレポート, ",")
            Call sub各項目定義変換処理(strData, C_レポート)

            strData = Split(.Xmlレジ, ",")
            Call sub各項目定義変換処理(strData, C_レジ)

            strData = Split(.Xml品番, ",")
            Call sub各項目定義変換処理(strData, C_品番)

            strData = Split(.Xmlカラー, ",")
            Call sub各項目定義変換処理(strData, C_カラー)

            strData = Split(.Xmlサイズ, ",")
            Call sub各項目定義変換処理(strData, C_サイズ)

            strData = Split(.Xml季節, ",")
            Call sub各項目定義変換処理(strData, C_季節)

            strData = Split(.Xml年月日, ",")
            Call sub各項目定義変換処理(strData, C_年月日)

            strData = Split(.Xmlチェック1, ",")
            Call subチェックボックス定義変換処理(strData, C_チェック1)

            strData = Split(.Xmlチェック2, ",")
            Call subチェックボックス定義変換処理(strData, C_チェック2)

            strData = Split(.Xmlラジオ1, ",")
            Call subラジオボックス定義変換処理(strData, C_ラジオ1)

            strData = Split(.Xmlラジオ2, ",")
            Call subラジオボックス定義変換処理(strData, C_ラジオ2)

            strData = Split(.Xml帳票ヘッダーA, ",")
            Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)

            strData = Split(.Xml帳票ヘッダーB, ",")
            Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)

            strData = Split(.Xml帳票ヘッダーC, ",")
            Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)

            strData = Split(.Xml帳票ヘッダーD, ",")
            Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

            gstrPrinterNm = .Xmlプリンター

            ' With no arguments, Split still returns one empty part, which subCommand_処理 treats as
            ' a missing value.
            strData = Split(mstrCommand, ",")
            Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

        End With
    End Sub
#End Region

#Region "subＣｏｍｍａｎｄ項目定義変換処理"

    ''' <summary>
    ''' Copies up to five comma-separated command-line parts into gudtCommandData slots 1 to 5 in
    ''' order, part 0 going to slot 1. Parts beyond the fifth are ignored, and slots with no
    ''' matching part keep their previous contents. For example, "3,X" sets slot 1 to "3" and slot 2
    ''' to "X".
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理( _
                    ByVal strData As String())
        Dim intI As Integer

        For intI = 0 To strData.GetUpperBound(0)

            With mXml画面定義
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

                    Case Else

                End Select
            End With
        Next
    End Sub
#End Region

#Region "sub帳票ヘッダー項目定義変換処理"
    ''' <summary>
    ''' Copies positions 1 to 30 into header names 1 to 30 of the given slot. The caller's line must
    ''' split into at least 31 parts, or an IndexOutOfRangeException is raised.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理( _
                    ByVal strData As String(), _
                    ByVal intI As Integer)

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
#End Region

#Region "subチェックボックス定義変換処理"
    ''' <summary>
    ''' Maps a checkbox line. Position 1 is the group flag, 2 the caption, and 3 to 6 the position
    ''' and size. For box n (1 to 6), positions 4n+3 to 4n+6 hold its enabled flag, X, Y and
    ''' caption. For example, in Xmlチェック1 positions 7 to 10 are "1", "152", "024" and "個別店舗", giving
    ''' chkNm1Flag True, X 152, Y 24 and that caption.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理( _
                    ByVal strData As String(), _
                    ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
            '-- グループボックス --
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            '-- ラジオボタン項目 --
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)
            '-- ラジオボタン用移送分 End --
        End With

    End Sub
#End Region

#Region "subラジオボックス定義変換処理"
    ''' <summary>
    ''' Uses the same layout as the checkbox mapping, but fills gudtラジオボックス項目Data. The
    ''' mblnchkNm1_Chk to 6 flags that subCommand_処理 sets are separate fields and are not touched
    ''' here.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理( _
                    ByVal strData As String(), _
                    ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            '-- グループボックス --
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            '-- ラジオボタン項目 --
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)
            '-- ラジオボタン用移送分 End --
        End With
    End Sub
#End Region

#Region "sub各項目定義変換処理"
    ''' <summary>
    ''' Maps one item line into gudt項目Data(intI). Positions 1 to 11 are name, flag, key, X, Y,
    ''' index, tab stop, home, order, note flag and note text. Position 12 is ToTxtFlag, 13 and 14
    ''' the initial From and To, 15 the maximum bytes, 16 the copy flag, and 17 and 18 the memos.
    ''' For Xml店舗, flag "0010" gives mintFlag 10, and To "0000000099999" gives 99999.
    ''' </summary>
    Private Sub sub各項目定義変換処理( _
                        ByVal strData As String(), _
                        ByVal intI As Integer)

        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)

            ' ToTxtFlag is kept only for flag 1; any other flag forces it to 0. The 店舗 line's
            ' ToTxtFlag of 1 therefore becomes 0, because that line's flag is 10.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12))
            Else
                .mintToTxtFlag = 0
            End If
            ' Only 品番 keeps its bounds as trimmed text. Every other item converts them with CLng,
            ' so those fields must be numeric.
            If intI = C_品番 Then
                .mstrInitFrom = strData(13).Trim
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = CLng(strData(13))
                .mlngInitTo = CLng(strData(14))
            End If
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With

    End Sub
#End Region

#Region "subGetSnameNM"
    ''' <summary>
    ''' Builds the name lookup table keyed by (MAIN, SUB), where MAIN is a group number and SUB a
    ''' code within it. The subTenderN_Insert routines look up MAIN 1, 33, 34 and 35 for tender
    ''' kinds 2 to 5, with the credit code as SUB. The columns are added on each call, so a second
    ''' call would raise DuplicateNameException.
    ''' </summary>
    Private Sub subGetSnameNM()
        Dim strOrder As String = ""
        Dim pKey(1) As DataColumn

        pKey(0) = _
                      gdtbSname.Columns.Add("MAIN", GetType(System.Int32))
        pKey(1) = _
                      gdtbSname.Columns.Add("SUB", GetType(System.Int64))
        gdtbSname.PrimaryKey = pKey
        gdtbSname.Columns.Add("NM", GetType(System.String))

        With gobjSname
            .mintKaisya = gintIni会社
            ' The rows are loaded by gobjSname for the configured company.
            .fncSQL_DataTable_Index_Get(gdtbSname)
        End With
    End Sub
#End Region

#Region "gFrmプリント範囲_TxtIn"
    ''' <summary>
    ''' Target of the range form's Frmプリント範囲_TxtIn event, wired in FrmSK5018_Shown. e is matched
    ''' against the From/To codes declared above.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        Select Case e
            Case C_得意先F
            Case Else
        End Select
    End Sub

#End Region

#Region "gFrmプリント範囲_ShownGo"
    ''' <summary>
    ''' Puts the starting focus on the season From box. When gintIni処理店舗 is 99999, this happens only
    ''' if the store item's flag is 10 or 11, the flags for which the store list from gFrm店舗選択 is
    ''' used; otherwise focus always goes there. gFrmプリント範囲_Disp_New_Go applies the same rule.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        If gintIni処理店舗 = 99999 Then
            If gudt項目Data(C_店舗).mintFlag = 10 Or _
                         gudt項目Data(C_店舗).mintFlag = 11 Then
                gFrmプリント範囲.txt季節From.Focus()
                gFrmプリント範囲.txt季節From.SelectAll()
            End If
        Else
            gFrmプリント範囲.txt季節From.Focus()
            gFrmプリント範囲.txt季節From.SelectAll()
        End If

    End Sub
#End Region

#Region "gFrmプリント範囲_TxtChg"
    ''' <summary>
    ''' Target of the range form's Frmプリント範囲_Txtchg event, wired in FrmSK5018_Shown.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
                Case Else
            End Select
        End With
    End Sub

#End Region

#Region "gFrmプリント範囲_Lost"
    ''' <summary>
    ''' Focus-loss handler. It returns at once if the range form has already been released. It
    ''' always clears mblnChk_Cancel at the end, so that flag affects at most one focus-loss event.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        If gFrmプリント範囲 Is Nothing = True Then Exit Sub

        With gFrmプリント範囲
            If .mblnChk_Cancel = False Then
                ' -- 01/17 追加 --
                Select Case e

                    Case Else

                End Select
            End If
            .mblnChk_Cancel = False
        End With
    End Sub
#End Region

#Region "gFrmプリント範囲_Rbn1chg"
    ''' <summary>
    ''' Targets of the radio-group and checkbox change events wired in FrmSK5018_Shown; e is matched
    ''' against 1 to 5.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "gFrmプリント範囲_Rbn2chg"
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "gFrmプリント範囲_Rbn3chg"
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "gFrmプリント範囲_Chk1Chg"
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "gFrmプリント範囲_Chk2Chg"
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "gFrmプリント範囲_Disp_New_Go"
    ''' <summary>
    ''' Target of Frmプリント範囲_Disp_New_Go. It refocuses the season From box under the same store rule
    ''' as gFrmプリント範囲_ShownGo.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()

        If gintIni処理店舗 = 99999 Then
            If gudt項目Data(C_店舗).mintFlag = 10 Or _
                         gudt項目Data(C_店舗).mintFlag = 11 Then
                gFrmプリント範囲.txt季節From.Focus()
                gFrmプリント範囲.txt季節From.SelectAll()
            End If
        Else
            gFrmプリント範囲.txt季節From.Focus()
            gFrmプリント範囲.txt季節From.SelectAll()
        End If
    End Sub
#End Region

#End Region

#Region "ＣＳＶ書出処理"
    ''' <summary>
    ''' CSV export, run after a print run has filled gdtbMain. It shows message 26 and lets
    ''' gobjCommDB's file dialog choose the file. It then writes the heading, the column titles and
    ''' one line per gdtbMain row. The starting folder is the last-used one when
    ''' gintIniCSV_WRITE_Last is 1, otherwise the configured folder. Status 0 continues; statuses 1,
    ''' 2 and any other value only show messages 21, 22 or 20.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intREC As Integer


        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"     'コメントとなるタイトル
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast  '格納パス名
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH  '格納パス名
        End If
        ' The suggested file name is the space-stripped title, an underscore and the program ID,
        ' followed by .csv.
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"   'ファイル名
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"       'フィルター
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"     'フィルター名（判定用）
        Call gobjCommDB.pfcCSV_Write_Main()

        intREC = gobjCommDB.mintCSV_Write_Status

        Select Case intREC
            Case 0
                If fncCSV_Write_Head() Then
                    If fncCSV_Write_Item() Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        ' Only a fully written file updates the remembered folder, which
                        ' FormClosed then stores back into the initial settings.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If

            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Writes the first line, which is the space-stripped title with the program ID in brackets
    ''' followed by CRLF, and then the column titles. This first write passes False as the second
    ''' argument of pfcCSV_Write_Item, and all later writes pass True. A failure shows message 20
    ''' and returns False, so no rows are written.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strBuff As String = ""

        strBuff = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strBuff) = True Then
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

#Region "fncCSV_Write_Title"
    ''' <summary>
    ''' Column titles aligned with fncCSV_Write_Item: store, store name, then for each tender kind 2
    ''' to 5 a blank over the credit code, the group name over the tender name, and the count and
    ''' amount titles. The first block yields 店舗,店舗名称,,&lt;group 1 name&gt;,売上回数,売上金額, so column 3
    ''' sits over CREDIT2 and column 4 over NAME2. Groups 1, 33, 34 and 35 are the same MAIN keys
    ''' used to name kinds 2 to 5.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strBuff As String

        strBuff = "店舗,店舗名称,"
        strBuff = strBuff & "," & gFncその他名称取得(1, 0) & ",売上回数,売上金額"
        strBuff = strBuff & ",," & gFncその他名称取得(33, 0) & ",売上回数,売上金額"
        strBuff = strBuff & ",," & gFncその他名称取得(34, 0) & ",売上回数,売上金額"
        strBuff = strBuff & ",," & gFncその他名称取得(35, 0) & ",売上回数,売上金額"
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuff) = True Then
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
#End Region

#Region "fncCSV_Write_Item"
    ''' <summary>
    ''' Writes one CSV line per gdtbMain row in its current order, which subプリント実行処理 has sorted by
    ''' TENPO then NO. The progress bar maximum is the row count, and the bar advances once per row.
    ''' Writing stops at the first failed line, shows message 20 and returns False.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim objDataRow As DataRow
        Dim intREC As Integer = 0

        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intREC
        fncCSV_Write_Item = True

        For Each objDataRow In gdtbMain.Rows
            Dim strBuff As String = ""

            intREC = intREC + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intREC
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            strBuff = strBuff & _
                      objDataRow.Item("TENPO").ToString() & ","
            strBuff = strBuff & _
                  gFnc店舗名称取得(CInt(objDataRow.Item("TENPO"))) & ","
            ' The "###" and "#########" formats print zero as empty text and show no decimal
            ' places, so a tender block with no data comes out as empty fields. For example, a KIN
            ' of 12345 gives "12345" and 0 gives "". Each line ends with a trailing comma.
            strBuff = strBuff & _
                       Format(objDataRow.Item("CREDIT2"), "###") & ","
            strBuff = strBuff & _
                       objDataRow.Item("NAME2").ToString() & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("TENDER2_KAI"), "#########") & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("TENDER2_KIN"), "#########") & ","
            strBuff = strBuff & _
                  Format(objDataRow.Item("CREDIT3"), "###") & ","
            strBuff = strBuff & _
                       objDataRow.Item("NAME3").ToString() & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("TENDER3_KAI"), "#########") & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("TENDER3_KIN"), "#########") & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("CREDIT4"), "###") & ","
            strBuff = strBuff & _
                       objDataRow.Item("NAME4").ToString() & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("TENDER4_KAI"), "#########") & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("TENDER4_KIN"), "#########") & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("CREDIT5"), "###") & ","
            strBuff = strBuff & _
                       objDataRow.Item("NAME5").ToString() & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("TENDER5_KAI"), "#########") & ","
            strBuff = strBuff & _
                       Format(objDataRow.Item("TENDER5_KIN"), "#########") & ","
            ' A failed line ends the export at once. Lines already handed to pfcCSV_Write_Item are
            ' not taken back here.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuff) = True Then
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

#End Region

#Region "subMainDataTable_Set"
    ''' <summary>
    ''' Defines gdtbMain, the output table. It has one row per (TENPO, NO) pair, holding side by
    ''' side the NO-th entry of tender kinds 2, 3, 4 and 5 for that store, each as credit code,
    ''' name, count (KAI) and amount (KIN). Defaults of 0 and empty text mean a kind with no NO-th
    ''' entry shows zeros. The columns are added to the existing table, so this runs once.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        ' ----------------------
        '   帳票店舗Instance
        ' ----------------------
        gdtbMain.Clear()

        Dim pKey(1) As DataColumn

        pKey(0) = gdtbMain.Columns.Add("TENPO", GetType(System.Int32))
        pKey(1) = gdtbMain.Columns.Add("NO", GetType(System.Int32))

        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("NO").DefaultValue = 0

        gdtbMain.PrimaryKey = pKey   'テーブル主キーの設定

        gdtbMain.Columns.Add("TENDER", GetType(System.Int32))
        gdtbMain.Columns("TENDER").DefaultValue = 0
        gdtbMain.Columns.Add("CREDIT2", GetType(System.Int32))
        gdtbMain.Columns("CREDIT2").DefaultValue = 0
        gdtbMain.Columns.Add("NAME2", GetType(System.String))
        gdtbMain.Columns("NAME2").DefaultValue = ""
        gdtbMain.Columns.Add("TENDER2_KAI", GetType(System.Decimal))
        gdtbMain.Columns("TENDER2_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("TENDER2_KIN", GetType(System.Decimal))
        gdtbMain.Columns("TENDER2_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("CREDIT3", GetType(System.Int32))
        gdtbMain.Columns("CREDIT3").DefaultValue = 0
        gdtbMain.Columns.Add("NAME3", GetType(System.String))
        gdtbMain.Columns("NAME3").DefaultValue = ""
        gdtbMain.Columns.Add("TENDER3_KAI", GetType(System.Decimal))
        gdtbMain.Columns("TENDER3_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("TENDER3_KIN", GetType(System.Decimal))
        gdtbMain.Columns("TENDER3_KIN").DefaultValue = 0

        gdtbMain.Columns.Add("CREDIT4", GetType(System.Int32))
        gdtbMain.Columns("CREDIT4").DefaultValue = 0
        gdtbMain.Columns.Add("NAME4", GetType(System.String))
        gdtbMain.Columns("NAME4").DefaultValue = ""
        gdtbMain.Columns.Add("TENDER4_KAI", GetType(System.Decimal))
        gdtbMain.Columns("TENDER4_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("TENDER4_KIN", GetType(System.Decimal))
        gdtbMain.Columns("TENDER4_KIN").DefaultValue = 0

        gdtbMain.Columns.Add("CREDIT5", GetType(System.Int32))
        gdtbMain.Columns("CREDIT5").DefaultValue = 0
        gdtbMain.Columns.Add("NAME5", GetType(System.String))
        gdtbMain.Columns("NAME5").DefaultValue = ""
        gdtbMain.Columns.Add("TENDER5_KAI", GetType(System.Decimal))
        gdtbMain.Columns("TENDER5_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("TENDER5_KIN", GetType(System.Decimal))
        gdtbMain.Columns("TENDER5_KIN").DefaultValue = 0

    End Sub
#End Region

    ''' <summary>
    ''' mdecRec_Cnt is the number of rows the aggregation returned in the latest print run.
    ''' gFrmプリント範囲_Out uses it to skip printing, PDF and CSV output when nothing was found.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

#Region "subTender2DataTable_Set"
    ''' <summary>
    ''' Defines gdtbTender2, the staging table for tender kind 2. Its key is (TENPO, NO), where NO
    ''' numbers the kind-2 rows of one store from 1. The routines for kinds 3 to 5 build tables of
    ''' the same shape.
    ''' </summary>
    Private Sub subTender2DataTable_Set()
        ' ----------------------
        '   帳票店舗Instance
        ' ----------------------
        gdtbTender2.Clear()

        Dim pKey(1) As DataColumn

        pKey(0) = gdtbTender2.Columns.Add("TENPO", GetType(System.Int32))
        pKey(1) = gdtbTender2.Columns.Add("NO", GetType(System.Int32))
        gdtbTender2.Columns("TENPO").DefaultValue = 0
        gdtbTender2.Columns("NO").DefaultValue = 0
        gdtbTender2.PrimaryKey = pKey   'テーブル主キーの設定

        gdtbTender2.Columns.Add("TENDER", GetType(System.Int32))
        gdtbTender2.Columns("TENDER").DefaultValue = 0
        gdtbTender2.Columns.Add("CREDIT", GetType(System.Int32))
        gdtbTender2.Columns("CREDIT").DefaultValue = 0
        gdtbTender2.Columns.Add("NAME", GetType(System.String))
        gdtbTender2.Columns("NAME").DefaultValue = ""
        gdtbTender2.Columns.Add("TENDER_KAI", GetType(System.Decimal))
        gdtbTender2.Columns("TENDER_KAI").DefaultValue = 0
        gdtbTender2.Columns.Add("TENDER_KIN", GetType(System.Decimal))
        gdtbTender2.Columns("TENDER_KIN").DefaultValue = 0

    End Sub
#End Region

#Region "subTender3DataTable_Set"
    ''' <summary>
    ''' Same shape as gdtbTender2, for tender kind 3.
    ''' </summary>
    Private Sub subTender3DataTable_Set()
        ' ----------------------
        '   帳票店舗Instance
        ' ----------------------
        gdtbTender3.Clear()

        Dim pKey(1) As DataColumn

        pKey(0) = gdtbTender3.Columns.Add("TENPO", GetType(System.Int32))
        pKey(1) = gdtbTender3.Columns.Add("NO", GetType(System.Int32))
        gdtbTender3.Columns("TENPO").DefaultValue = 0
        gdtbTender3.Columns("NO").DefaultValue = 0
        gdtbTender3.PrimaryKey = pKey   'テーブル主キーの設定

        gdtbTender3.Columns.Add("TENDER", GetType(System.Int32))
        gdtbTender3.Columns("TENDER").DefaultValue = 0
        gdtbTender3.Columns.Add("CREDIT", GetType(System.Int32))
        gdtbTender3.Columns("CREDIT").DefaultValue = 0
        gdtbTender3.Columns.Add("NAME", GetType(System.String))
        gdtbTender3.Columns("NAME").DefaultValue = ""
        gdtbTender3.Columns.Add("TENDER_KAI", GetType(System.Decimal))
        gdtbTender3.Columns("TENDER_KAI").DefaultValue = 0
        gdtbTender3.Columns.Add("TENDER_KIN", GetType(System.Decimal))
        gdtbTender3.Columns("TENDER_KIN").DefaultValue = 0

    End Sub
#End Region

#Region "subTender4DataTable_Set"
    Private Sub subTender4DataTable_Set()
        ' ----------------------
        '   帳票店舗Instance
        ' ----------------------
        gdtbTender4.Clear()

        Dim pKey(1) As DataColumn

        pKey(0) = gdtbTender4.Columns.Add("TENPO", GetType(System.Int32))
        pKey(1) = gdtbTender4.Columns.Add("NO", GetType(System.Int32))
        gdtbTender4.Columns("TENPO").DefaultValue = 0
        gdtbTender4.Columns("NO").DefaultValue = 0
        gdtbTender4.PrimaryKey = pKey   'テーブル主キーの設定

        gdtbTender4.Columns.Add("TENDER", GetType(System.Int32))
        gdtbTender4.Columns("TENDER").DefaultValue = 0
        gdtbTender4.Columns.Add("CREDIT", GetType(System.Int32))
        gdtbTender4.Columns("CREDIT").DefaultValue = 0
        gdtbTender4.Columns.Add("NAME", GetType(System.String))
        gdtbTender4.Columns("NAME").DefaultValue = ""
        gdtbTender4.Columns.Add("TENDER_KAI", GetType(System.Decimal))
        gdtbTender4.Columns("TENDER_KAI").DefaultValue = 0
        gdtbTender4.Columns.Add("TENDER_KIN", GetType(System.Decimal))
        gdtbTender4.Columns("TENDER_KIN").DefaultValue = 0

    End Sub
#End Region

#Region "subTender5DataTable_Set"
    Private Sub subTender5DataTable_Set()
        ' ----------------------
        '   帳票店舗Instance
        ' ----------------------
        gdtbTender5.Clear()

        Dim pKey(1) As DataColumn

        pKey(0) = gdtbTender5.Columns.Add("TENPO", GetType(System.Int32))
        pKey(1) = gdtbTender5.Columns.Add("NO", GetType(System.Int32))
        gdtbTender5.Columns("TENPO").DefaultValue = 0
        gdtbTender5.Columns("NO").DefaultValue = 0
        gdtbTender5.PrimaryKey = pKey   'テーブル主キーの設定

        gdtbTender5.Columns.Add("TENDER", GetType(System.Int32))
        gdtbTender5.Columns("TENDER").DefaultValue = 0
        gdtbTender5.Columns.Add("CREDIT", GetType(System.Int32))
        gdtbTender5.Columns("CREDIT").DefaultValue = 0
        gdtbTender5.Columns.Add("NAME", GetType(System.String))
        gdtbTender5.Columns("NAME").DefaultValue = ""
        gdtbTender5.Columns.Add("TENDER_KAI", GetType(System.Decimal))
        gdtbTender5.Columns("TENDER_KAI").DefaultValue = 0
        gdtbTender5.Columns.Add("TENDER_KIN", GetType(System.Decimal))
        gdtbTender5.Columns("TENDER_KIN").DefaultValue = 0

    End Sub
#End Region

#Region "subdtbData_To_dtbTender2_Syori"
    ''' <summary>
    ''' Walks the whole aggregation result and passes each row to subRowDataTender2_Syori, which
    ''' keeps only kind 2. intNo is reset first so numbering starts at 1. The passes for kinds 3 to
    ''' 5 repeat this for their own kind.
    ''' </summary>
    Private Sub subdtbData_To_dtbTender2_Syori()
        '売上
        gItemData.intNo = 0

        With gFrm集計合計
            For intI As Integer = 0 To .gudtOutTable_1.Rows.Count - 1
                Call subRowDataTender2_Syori(.gudtOutTable_1.Rows(intI))
            Next
        End With

    End Sub
#End Region

#Region "subRowDataTender2_Syori"
    ''' <summary>
    ''' Copies one aggregation row into gItemData and, for tender kind 2 only, numbers it within its
    ''' store. The counter restarts at 1 whenever GTENPO differs from the store of the previous
    ''' kind-2 row. Because the aggregation is sorted by GTENPO, each store's rows arrive together;
    ''' for example, kind-2 rows for stores 1, 1, 2 get NO 1, 2, 1. The (TENPO, NO) pair is then
    ''' inserted into gdtbTender2 unless it is already there.
    ''' </summary>
    Private Sub subRowDataTender2_Syori( _
                    ByVal dROW As DataRow)
        Dim varSyukei(1) As Object
        Dim rowFind As DataRow

        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))
        gItemData.intTender = CInt(dROW.Item("GDKUBN"))
        gItemData.intCredit = CInt(dROW.Item("GDATA3"))
        gItemData.decTender_Kai = CDec(dROW.Item("URI_DKUBN_KOSU"))
        gItemData.decTender_Kin = CDec(dROW.Item("URI_DKUBN_URKEI"))

        If gItemData.intTender = 2 Then
            ' mintTender2Flag shows that mintTender2_Tenpo holds a store. Both are class fields,
            ' so they keep their values from one print run to the next.
            If mintTender2Flag = 0 Then
                mintTender2_Tenpo = gItemData.intTENPO
                mintTender2Flag = 1
            End If
            If mintTender2Flag = 1 Then
                If mintTender2_Tenpo <> gItemData.intTENPO Then
                    mintTender2_Tenpo = gItemData.intTENPO
                    gItemData.intNo = 0
                End If

            End If
            gItemData.intNo += 1
            varSyukei(0) = gItemData.intTENPO
            varSyukei(1) = gItemData.intNo

            rowFind = gdtbTender2.Rows.Find(varSyukei)
            If rowFind Is Nothing Then
                Call subTender2_Insert()
            End If
        End If
    End Sub
#End Region

#Region "subTender2_Insert"
    ''' <summary>
    ''' Builds a gdtbTender2 row from gItemData. The name comes from gdtbSname with key (1, credit
    ''' code). If no name exists, the text of message 87 is used; if that message cannot be fetched,
    ''' NAME keeps its empty default.
    ''' </summary>
    Private Sub subTender2_Insert()
        Dim objNewRow As DataRow
        Dim rowFind(1) As Object

        objNewRow = gdtbTender2.NewRow
        objNewRow.Item("NO") = gItemData.intNo
        objNewRow.Item("TENPO") = gItemData.intTENPO
        objNewRow.Item("TENDER") = gItemData.intTender
        objNewRow.Item("CREDIT") = gItemData.intCredit

        rowFind(0) = 1
        rowFind(1) = gItemData.intCredit

        Dim rowSname As DataRow = gdtbSname.Rows.Find(rowFind)
        If rowSname Is Nothing = True Then
            With gobjCommDB
                If .FncGET_MSG(87, 87) = True Then
                    '-------------------------------------
                    ' 共通対応にてはシステムMに項目無し
                    '-------------------------------------
                    objNewRow.Item("NAME") = .mstrMsg_1
                End If
            End With
        Else
            objNewRow.Item("NAME") = CStr(rowSname.Item("NM"))
        End If

        objNewRow.Item("TENDER_KAI") = gItemData.decTender_Kai
        objNewRow.Item("TENDER_KIN") = gItemData.decTender_Kin

        gdtbTender2.Rows.Add(objNewRow)
    End Sub
#End Region

#Region "subdtbData_To_dtbTender3_Syori"
    Private Sub subdtbData_To_dtbTender3_Syori()
        '売上
        gItemData.intNo = 0

        With gFrm集計合計
            For intI As Integer = 0 To .gudtOutTable_1.Rows.Count - 1
                Call subRowDataTender3_Syori(.gudtOutTable_1.Rows(intI))
            Next
        End With

    End Sub
#End Region

#Region "subRowDataTender3_Syori"
    ''' <summary>
    ''' Same numbering as the kind-2 pass, restricted to tender kind 3 and using the kind-3 store
    ''' fields.
    ''' </summary>
    Private Sub subRowDataTender3_Syori(ByVal dROW As DataRow)
        Dim varSyukei(1) As Object
        Dim rowFind As DataRow

        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))
        gItemData.intTender = CInt(dROW.Item("GDKUBN"))
        gItemData.intCredit = CInt(dROW.Item("GDATA3"))
        gItemData.decTender_Kai = CDec(dROW.Item("URI_DKUBN_KOSU"))
        gItemData.decTender_Kin = CDec(dROW.Item("URI_DKUBN_URKEI"))

        If gItemData.intTender = 3 Then
            If mintTender3Flag = 0 Then
                mintTender3_Tenpo = gItemData.intTENPO
                mintTender3Flag = 1
            End If
            If mintTender3Flag = 1 Then
                If mintTender3_Tenpo <> gItemData.intTENPO Then
                    mintTender3_Tenpo = gItemData.intTENPO
                    gItemData.intNo = 0
                End If

            End If
            gItemData.intNo += 1
            varSyukei(0) = gItemData.intTENPO
            varSyukei(1) = gItemData.intNo

            rowFind = gdtbTender3.Rows.Find(varSyukei)
            If rowFind Is Nothing Then
                Call subTender3_Insert()
            End If
        End If
    End Sub
#End Region

#Region "subTender3_Insert"
    ''' <summary>
    ''' Names for kind 3 are looked up under group 33.
    ''' </summary>
    Private Sub subTender3_Insert()
        Dim objNewRow As DataRow
        Dim rowFind(1) As Object

        objNewRow = gdtbTender3.NewRow
        objNewRow.Item("NO") = gItemData.intNo
        objNewRow.Item("TENPO") = gItemData.intTENPO
        objNewRow.Item("TENDER") = gItemData.intTender
        objNewRow.Item("CREDIT") = gItemData.intCredit

        rowFind(0) = 33
        rowFind(1) = gItemData.intCredit

        Dim rowSname As DataRow = gdtbSname.Rows.Find(rowFind)
        If rowSname Is Nothing = True Then
            With gobjCommDB
                If .FncGET_MSG(87, 87) = True Then
                    '-------------------------------------
                    ' 共通対応にてはシステムMに項目無し
                    '-------------------------------------
                    objNewRow.Item("NAME") = .mstrMsg_1
                End If
            End With
        Else
            objNewRow.Item("NAME") = CStr(rowSname.Item("NM"))
        End If

        objNewRow.Item("TENDER_KAI") = gItemData.decTender_Kai
        objNewRow.Item("TENDER_KIN") = gItemData.decTender_Kin

        gdtbTender3.Rows.Add(objNewRow)
    End Sub
#End Region

#Region "subdtbData_To_dtbTender4_Syori"
    Private Sub subdtbData_To_dtbTender4_Syori()
        '売上
        gItemData.intNo = 0

        With gFrm集計合計
            For intI As Integer = 0 To .gudtOutTable_1.Rows.Count - 1
                Call subRowDataTender4_Syori(.gudtOutTable_1.Rows(intI))
            Next
        End With

    End Sub
#End Region

#Region "subRowDataTender4_Syori"
    ''' <summary>
    ''' Same numbering as the kind-2 pass, restricted to tender kind 4.
    ''' </summary>
    Private Sub subRowDataTender4_Syori(ByVal dROW As DataRow)
        Dim varSyukei(1) As Object
        Dim rowFind As DataRow

        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))
        gItemData.intTender = CInt(dROW.Item("GDKUBN"))
        gItemData.intCredit = CInt(dROW.Item("GDATA3"))
        gItemData.decTender_Kai = CDec(dROW.Item("URI_DKUBN_KOSU"))
        gItemData.decTender_Kin = CDec(dROW.Item("URI_DKUBN_URKEI"))

        If gItemData.intTender = 4 Then
            If mintTender4Flag = 0 Then
                mintTender4_Tenpo = gItemData.intTENPO
                mintTender4Flag = 1
            End If
            If mintTender4Flag = 1 Then
                If mintTender4_Tenpo <> gItemData.intTENPO Then
                    mintTender4_Tenpo = gItemData.intTENPO
                    gItemData.intNo = 0
                End If

            End If
            gItemData.intNo += 1
            varSyukei(0) = gItemData.intTENPO
            varSyukei(1) = gItemData.intNo

            rowFind = gdtbTender4.Rows.Find(varSyukei)
            If rowFind Is Nothing Then
                Call subTender4_Insert()
            End If
        End If
    End Sub
#End Region

#Region "subTender4_Insert"
    ''' <summary>
    ''' Names for kind 4 are looked up under group 34.
    ''' </summary>
    Private Sub subTender4_Insert()
        Dim objNewRow As DataRow
        Dim rowFind(1) As Object

        objNewRow = gdtbTender4.NewRow
        objNewRow.Item("NO") = gItemData.intNo
        objNewRow.Item("TENPO") = gItemData.intTENPO
        objNewRow.Item("TENDER") = gItemData.intTender
        objNewRow.Item("CREDIT") = gItemData.intCredit

        rowFind(0) = 34
        rowFind(1) = gItemData.intCredit

        Dim rowSname As DataRow = gdtbSname.Rows.Find(rowFind)
        If rowSname Is Nothing = True Then
            With gobjCommDB
                If .FncGET_MSG(87, 87) = True Then
                    '-------------------------------------
                    ' 共通対応にてはシステムMに項目無し
                    '-------------------------------------
                    objNewRow.Item("NAME") = .mstrMsg_1
                End If
            End With
        Else
            objNewRow.Item("NAME") = CStr(rowSname.Item("NM"))
        End If

        objNewRow.Item("TENDER_KAI") = gItemData.decTender_Kai
        objNewRow.Item("TENDER_KIN") = gItemData.decTender_Kin

        gdtbTender4.Rows.Add(objNewRow)
    End Sub
#End Region

#Region "subdtbData_To_dtbTender5_Syori"
    Private Sub subdtbData_To_dtbTender5_Syori()
        '売上
        gItemData.intNo = 0

        With gFrm集計合計
            For intI As Integer = 0 To .gudtOutTable_1.Rows.Count - 1
                Call subRowDataTender5_Syori(.gudtOutTable_1.Rows(intI))
            Next
        End With

    End Sub
#End Region

#Region "subRowDataTender5_Syori"
    ''' <summary>
    ''' Same numbering as the kind-2 pass, restricted to tender kind 5.
    ''' </summary>
    Private Sub subRowDataTender5_Syori(ByVal dROW As DataRow)
        Dim varSyukei(1) As Object
        Dim rowFind As DataRow

        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))
        gItemData.intTender = CInt(dROW.Item("GDKUBN"))
        gItemData.intCredit = CInt(dROW.Item("GDATA3"))
        gItemData.decTender_Kai = CDec(dROW.Item("URI_DKUBN_KOSU"))
        gItemData.decTender_Kin = CDec(dROW.Item("URI_DKUBN_URKEI"))

        If gItemData.intTender = 5 Then
            If mintTender5Flag = 0 Then
                mintTender5_Tenpo = gItemData.intTENPO
                mintTender5Flag = 1
            End If
            If mintTender5Flag = 1 Then
                If mintTender5_Tenpo <> gItemData.intTENPO Then
                    mintTender5_Tenpo = gItemData.intTENPO
                    gItemData.intNo = 0
                End If

            End If
            gItemData.intNo += 1
            varSyukei(0) = gItemData.intTENPO
            varSyukei(1) = gItemData.intNo

            rowFind = gdtbTender5.Rows.Find(varSyukei)
            If rowFind Is Nothing Then
                Call subTender5_Insert()
            End If
        End If
    End Sub
#End Region

#Region "subTender5_Insert"
    ''' <summary>
    ''' Names for kind 5 are looked up under group 35.
    ''' </summary>
    Private Sub subTender5_Insert()
        Dim objNewRow As DataRow
        Dim rowFind(1) As Object

        objNewRow = gdtbTender5.NewRow
        objNewRow.Item("NO") = gItemData.intNo
        objNewRow.Item("TENPO") = gItemData.intTENPO
        objNewRow.Item("TENDER") = gItemData.intTender
        objNewRow.Item("CREDIT") = gItemData.intCredit

        rowFind(0) = 35
        rowFind(1) = gItemData.intCredit

        Dim rowSname As DataRow = gdtbSname.Rows.Find(rowFind)
        If rowSname Is Nothing = True Then
            With gobjCommDB
                If .FncGET_MSG(87, 87) = True Then
                    '-------------------------------------
                    ' 共通対応にてはシステムMに項目無し
                    '-------------------------------------
                    objNewRow.Item("NAME") = .mstrMsg_1
                End If
            End With
        Else
            objNewRow.Item("NAME") = CStr(rowSname.Item("NM"))
        End If

        objNewRow.Item("TENDER_KAI") = gItemData.decTender_Kai
        objNewRow.Item("TENDER_KIN") = gItemData.decTender_Kin

        gdtbTender5.Rows.Add(objNewRow)
    End Sub
#End Region

#Region "gFrmプリント範囲_Out"
    ''' <summary>
    ''' Dispatches the function key pressed on the range form, after clearing the progress bar and
    ''' message line. 設定 opens the settings form. 終了 takes the staff number from the range form and
    ''' closes both forms. 表示, 即印字 and ＰＤＦ run the query and then show mFrmRptPrint with
    ''' gintPrintType 1, 2 or 3, and ＣＳＶ runs the query and writes the file. Every output branch
    ''' first passes fnc実行条件チェック and outputs nothing when the run found no rows.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim FrmPrint As New mFrmRptPrint
        Dim intFILE_Status As Integer

        Dim objFrm As FrmSK5018_設定

        With gFrmプリント範囲
            '   プログレスバー初期化
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e       'F キー
                Case C_F設定
                    objFrm = New FrmSK5018_設定
                    objFrm.ShowDialog()
                    objFrm = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case C_F終了
                    ' The staff number may have been changed on the range form, so it is copied
                    ' back before closing; FormClosed then saves it.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()
                Case C_F印刷
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1
                            ' FrmPrint is created once at the top of this call and is shown at
                            ' most once, since each key leads to only one branch.
                            FrmPrint.ShowDialog()
                            FrmPrint = Nothing
                        End If
                    End If
                Case C_F即印刷
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 2
                            FrmPrint.ShowDialog()
                            FrmPrint = Nothing
                        End If
                    End If
                Case C_FＰＤＦ
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' The print form is shown only when the save dialog returned status 0.
                            ' A cancelled or failed save leaves only the message set by
                            ' subPDFFile_Out.
                            intFILE_Status = subPDFFile_Out()
                            If intFILE_Status = 0 Then
                                gintPrintType = 3
                                FrmPrint.ShowDialog()
                                FrmPrint = Nothing
                            End If
                        Else
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case C_FＣＳＶ
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            ' The CSV export reads gdtbMain, which the query run above has just
                            ' rebuilt and sorted.
                            Call subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
            End Select
        End With

        e = 0
    End Sub
#End Region

#Region "fnc実行条件チェック"
    ''' <summary>
    ''' Returns False, after showing message 17 on the function bar, when the range form reports an
    ''' input error (mblnERR_On) or none of the three print-store boxes is checked. Otherwise it
    ''' returns True.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        Dim blnRtn As Boolean = True

        With gFrmプリント範囲
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
            ' These three boxes are the print-store choices that FrmSK5018_Shown pre-checks and
            ' that subプリント実行処理 copies into globals.
            If .chk1_1.Checked = False And .chk1_2.Checked = False And .chk1_3.Checked = False Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
        End With

        fnc実行条件チェック = blnRtn
    End Function


#End Region

#Region "sub集計合計_共通項目作成"
    ''' <summary>
    ''' Prepares gFrm集計合計 for one run. It resets the parameters, selects data table 1 with the basic
    ''' type and display on, groups by the store parameter first, turns on the fields to fetch,
    ''' applies the store filter, and limits tender kind (parameter 22) to 2 to 5. The date filter
    ''' of parameter 1 is switched on here, but its bounds are set by subプリント実行処理 after this call
    ''' returns.
    ''' </summary>
    Private Sub sub集計合計_共通項目作成()
        '  共通項目設定処理

        With gFrm集計合計
            ' ----------------------
            '   基本部品
            ' ----------------------
            Call .subPara_new()

            ' ----------------------
            '   FORMパラメータ設定
            ' ----------------------
            .gintDataTableNo = 1
            .gintBaraType = C_基本
            .gblnFrmDisp = True     'DISPLAY_ON

            ' WindowState プロパティを設定する
            .WindowState = FormWindowState.Normal

            ' ----------------------
            '   ソート指定Ｍ
            ' ----------------------
            gFrm集計合計.gPara基本(3).intGroup = 0
            ' Grouping order: parameter 3, the store parameter filtered below, is group 0,
            ' followed by parameters 22 and 23.
            gFrm集計合計.gPara基本(22).intGroup = 1
            gFrm集計合計.gPara基本(23).intGroup = 2

            ' ----------------------
            '   取得項目指定
            ' ----------------------
            .gPara取得(18).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True    ' 追加 '
            .gPara明細(5).blnGetFlag = True             ' 追加 '
            ' ----------------------
            '   抽出条件パラメータ設定
            ' ----------------------

            If gudt項目Data(C_店舗).mintFlag <> 0 Then
                If gudt項目Data(C_店舗).mintFlag = 10 Or _
                    gudt項目Data(C_店舗).mintFlag = 11 Then
                    sub店舗_範囲_To_集計()
                Else
                    If gintIni処理店舗 = 99999 Then
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And _
                            CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                        End If
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = gintIni処理店舗
                        .gPara基本(3).lngTo = gintIni処理店舗
                    End If
                End If
            End If
            .gPara基本(1).blnWhereFlag = True
            '-- テンダー種別は帳票・ＣＳＶに出す２～５のみ（１だけの日は該当データなし）--
            .gPara基本(22).blnWhereFlag = True
            .gPara基本(22).lngFrom = 2
            .gPara基本(22).lngTo = 5

            ' ----------------------
            '   ソート設定
            ' ----------------------
            .gParaソート(1).blnSort_Flag = True
            .gParaソート(1).strSort_Name = "GTENPO"
            .gParaソート(1).intSort_Type = C_基本

        End With

    End Sub
#End Region

#Region "sub店舗_範囲_To_集計"
    ''' <summary>
    ''' Copies the codes of the stores checked in gFrm店舗選択 into gFrm集計合計.mudtTENPO_SET in list
    ''' order, and sets mintTENPO_Free_MAX to their count. For example, if entries 0 and 3 are
    ''' checked and hold codes 5 and 12, the set becomes {5, 12} and the count 2. With none checked,
    ''' the set is empty and the count 0, while the store filter flag is still on.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer
        Dim intMAX As Integer = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計合計
            j = -1
            .gPara基本(3).blnWhereFlag = True
            ' ReDim to -1 starts with an empty array, so ReDim Preserve can grow it by one element
            ' per checked store.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            For i = 0 To intMAX - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = True Then
                    j = j + 1
                    .mintTENPO_Free_MAX = (j + 1)
                    ReDim Preserve .mudtTENPO_SET(j)
                    .mudtTENPO_SET(j) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(i).intCd
                End If
            Next
        End With

    End Sub
#End Region

#Region "subPDFFile_Out"
    ''' <summary>
    ''' PDF counterpart of the CSV export. It points gobjCommDB's file dialog at the PDF folder with
    ''' the name title_programID.PDF and shows a message chosen by the status: 0 gives 29, 1 gives
    ''' 21, 2 gives 23, and any other value gives 20. It returns the status, and the caller prints
    ''' only on 0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim intStatus As Integer
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"     'コメントとなるタイトル
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"    'PDF書き出しファイル名
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"       'PDF書き出しフィルター
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"     'フィルター名（判定用）
        Call gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status

        ' -- 02/17  --
        Select Case intStatus
            Case 0
                With gobjCommDB
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select
        '-- End

        subPDFFile_Out = intStatus
    End Function
#End Region

    ''' <summary>
    ''' Numbering state for the per-kind row routines. Each Flag field changes from 0 to 1 on the
    ''' first row of its kind and is never set back. Each _Tenpo field holds the store of the last
    ''' row numbered for that kind.
    ''' </summary>
    Private mintTender2Flag As Integer = 0
    Private mintTender3Flag As Integer = 0
    Private mintTender4Flag As Integer = 0
    Private mintTender5Flag As Integer = 0
    Private mintTender2_Tenpo As Integer = 0
    Private mintTender3_Tenpo As Integer = 0
    Private mintTender4_Tenpo As Integer = 0
    Private mintTender5_Tenpo As Integer = 0
#Region "subプリント実行処理"
    ''' <summary>
    ''' One complete query run shared by every output key. It clears the five tables, configures and
    ''' shows gFrm集計合計 to fetch the data, splits the result into tender kinds 2 to 5, merges the
    ''' kinds row by row into gdtbMain, and then replaces gdtbMain with a copy sorted by TENPO and
    ''' NO. The progress bar counts eight steps. If mdecRec_Cnt ends at 0, message 15 is shown and
    ''' focus returns to the store or date box.
    ''' </summary>
    Private Sub subプリント実行処理()
        Dim strDataView As String = "TENPO , NO "
        Dim objRow As DataRow
        Dim i As Integer
        Dim dtbTempDt As DataTable
        Dim dtbDefaultView As DataView
        Dim drv As DataRowView

        With gFrmプリント範囲
            ' The progress bar maximum is 8, and the steps below move the current value from 1 up
            ' to 8.
            .CntFP.mcntFPintPbar(0) = 8 'パーセント率の基準値を設定する
            .CntFP.mcntFPintPbar(1) = 1 'プログレスバーの現在の値を上げる。
            .CntFP.cntsubFP_Disp(6)

            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If

            End With    'gobjCommDB
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)



            ' The three print-store choices are copied into globals before the run. fnc実行条件チェック
            ' has already made sure at least one of them is checked.
            gblnItemTenpo = gFrmプリント範囲.chk1_1.Checked
            gblnGrup = gFrmプリント範囲.chk1_2.Checked
            gblnAllTenpo = gFrmプリント範囲.chk1_3.Checked

            ' All five tables and the row count are reset, so each key press reports only its own
            ' run.
            gdtbMain.Clear()
            gdtbTender2.Clear()
            gdtbTender3.Clear()
            gdtbTender4.Clear()
            gdtbTender5.Clear()
            mdecRec_Cnt = 0


            ' ----------------------
            '   帳票表示
            ' ----------------------
            Call sub集計合計_共通項目作成()    '共通項目設定処理

            .CntFP.mcntFPintPbar(1) = 2 'プログレスバーの現在の値を上げる。
            .CntFP.cntsubFP_Disp(6)

            With gFrm集計合計

                ' Both bounds are read from txt日付From, so the run covers the single date entered
                ' there. The slashes are stripped before CLng, turning a yyyy/MM/dd entry into a
                ' yyyyMMdd number.
                .gPara基本(1).lngFrom = _
                                  CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                .gPara基本(1).lngTo = _
                                   CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

                ' Once the dialog returns, gudtOutTable_1 holds the rows that are counted into
                ' mdecRec_Cnt and split by the four passes below.
                .ShowDialog()
                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count
            End With

            ' Each pass scans the full result but keeps only one tender kind. The four staging
            ' tables are therefore independent and may hold different numbers of rows for the same
            ' store.
            Call subdtbData_To_dtbTender2_Syori() '売上
            Call subdtbData_To_dtbTender3_Syori() '売上
            Call subdtbData_To_dtbTender4_Syori() '売上
            Call subdtbData_To_dtbTender5_Syori() '売上
            i = 0

            .CntFP.mcntFPintPbar(1) = 3 'プログレスバーの現在の値を上げる。
            .CntFP.cntsubFP_Disp(6)

            ' Merging puts the NO-th row of each kind into the same gdtbMain row for its store.
            ' For example, store 1 with kind-2 credits 10 and 11 and one kind-3 credit 20 gives
            ' main row (1,1) with CREDIT2 10 and CREDIT3 20, and row (1,2) with CREDIT2 11 and the
            ' kind-3 columns left at 0 and empty.
            For i = 0 To gdtbTender2.Rows.Count - 1
                objRow = gdtbTender2.Rows(i)
                Call subRowData_Syori(objRow)
            Next

            .CntFP.mcntFPintPbar(1) = 4 'プログレスバーの現在の値を上げる。
            .CntFP.cntsubFP_Disp(6)

            For i = 0 To gdtbTender3.Rows.Count - 1
                objRow = gdtbTender3.Rows(i)
                Call subRowData_Syori(objRow)
            Next

            .CntFP.mcntFPintPbar(1) = 5 'プログレスバーの現在の値を上げる。
            .CntFP.cntsubFP_Disp(6)

            For i = 0 To gdtbTender4.Rows.Count - 1
                objRow = gdtbTender4.Rows(i)
                Call subRowData_Syori(objRow)
            Next

            .CntFP.mcntFPintPbar(1) = 6 'プログレスバーの現在の値を上げる。
            .CntFP.cntsubFP_Disp(6)

            For i = 0 To gdtbTender5.Rows.Count - 1
                objRow = gdtbTender5.Rows(i)
                Call subRowData_Syori(objRow)
            Next

            .CntFP.mcntFPintPbar(1) = 7 'プログレスバーの現在の値を上げる。
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPintPbar(1) = 8 'プログレスバーの現在の値を上げる。
            .CntFP.cntsubFP_Disp(6)

            ' ---------------------------------------------
            ' TENPO,NOでソート
            ' ---------------------------------------------
            dtbDefaultView = gdtbMain.DefaultView
            ' The view sorted by TENPO then NO is copied row by row into a clone with the same
            ' columns and key, and the global is then pointed at that copy. The CSV writer and
            ' other readers of gdtbMain therefore see the rows in that order.
            dtbTempDt = gdtbMain.Clone

            ' ソート順を指定します。
            dtbDefaultView.Sort = strDataView
            ' ソート順にコピーします。
            For Each drv In dtbDefaultView
                dtbTempDt.ImportRow(drv.Row)
            Next
            ' データをクリアします。
            gdtbMain.Clear()
            ' 共有クラス内のデータテーブルにソートデータ設定
            gdtbMain = dtbTempDt

            ' 終了
            ' ---------------------------------------------


            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' mdecRec_Cnt counts aggregation rows of all four kinds, not gdtbMain rows.
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                '-- Add Start 02/02 --
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If
                '-- Add End Start 02/02 '
                .CntFP.mcntFPintPbar(1) = 0 'プログレスバーの現在の値を消す。
                .CntFP.cntsubFP_Disp(6)
            End If
        End With

    End Sub
#End Region

#Region "subRowData_Syori"
    ''' <summary>
    ''' Moves one staging row into gItemData and merges it into gdtbMain by (TENPO, NO). A new pair
    ''' creates a row; an existing pair is updated in place.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal dROW As DataRow)
        Dim varSyukei(1) As Object

        gItemData.intNo = CInt(dROW.Item("NO"))
        gItemData.intTENPO = CInt(dROW.Item("TENPO"))
        gItemData.intTender = CInt(dROW.Item("TENDER"))
        gItemData.intCredit = CInt(dROW.Item("CREDIT"))
        gItemData.strNm = CStr(dROW.Item("NAME"))
        gItemData.decTender_Kai = CDec(dROW.Item("TENDER_KAI"))
        gItemData.decTender_Kin = CDec(dROW.Item("TENDER_KIN"))

        varSyukei(0) = gItemData.intTENPO
        varSyukei(1) = gItemData.intNo

        Dim rowFind As DataRow = gdtbMain.Rows.Find(varSyukei)
        If rowFind Is Nothing Then
            Call subMain_Insert()
        Else
            Call subMain_Update(rowFind)
        End If
    End Sub
#End Region

#Region "subMain_Insert"
    ''' <summary>
    ''' A new main row gets zero totals and is filled by subMain_Update before Rows.Add, so it
    ''' enters the table with its first tender kind already set. TENDER keeps the kind of that first
    ''' contributing row.
    ''' </summary>
    Private Sub subMain_Insert()
        Dim objNewRow As DataRow

        objNewRow = gdtbMain.NewRow
        objNewRow.Item("NO") = gItemData.intNo
        objNewRow.Item("TENPO") = gItemData.intTENPO
        objNewRow.Item("TENDER") = gItemData.intTender
        objNewRow.Item("TENDER2_KAI") = 0
        objNewRow.Item("TENDER2_KIN") = 0

        objNewRow.Item("TENDER3_KAI") = 0
        objNewRow.Item("TENDER3_KIN") = 0

        objNewRow.Item("TENDER4_KAI") = 0
        objNewRow.Item("TENDER4_KIN") = 0

        objNewRow.Item("TENDER5_KAI") = 0
        objNewRow.Item("TENDER5_KIN") = 0

        Call subMain_Update(objNewRow)
        gdtbMain.Rows.Add(objNewRow)
    End Sub
#End Region

#Region "subMain_Update"
    ''' <summary>
    ''' Writes the item into the column block of its tender kind: the credit code and name are
    ''' replaced, while count and amount are added to what is already there. Each staging table has
    ''' one row per (TENPO, NO), so each block receives at most one row and the sums equal that
    ''' row's values. Kinds other than 2 to 5 change nothing.
    ''' </summary>
    Private Sub subMain_Update(ByVal rowFind As DataRow)

        Select Case gItemData.intTender
            Case 2
                rowFind.Item("CREDIT2") = gItemData.intCredit
                rowFind.Item("NAME2") = gItemData.strNm

                rowFind.Item("TENDER2_KAI") = CDec(rowFind.Item("TENDER2_KAI")) + _
                                                         CDec(gItemData.decTender_Kai)
                rowFind.Item("TENDER2_KIN") = CDec(rowFind.Item("TENDER2_KIN")) + _
                                                         CDec(gItemData.decTender_Kin)

            Case 3
                rowFind.Item("CREDIT3") = gItemData.intCredit
                rowFind.Item("NAME3") = gItemData.strNm
                rowFind.Item("TENDER3_KAI") = CDec(rowFind.Item("TENDER3_KAI")) + _
                                                         CDec(gItemData.decTender_Kai)
                rowFind.Item("TENDER3_KIN") = CDec(rowFind.Item("TENDER3_KIN")) + _
                                                         CDec(gItemData.decTender_Kin)

            Case 4
                rowFind.Item("CREDIT4") = gItemData.intCredit
                rowFind.Item("NAME4") = gItemData.strNm
                rowFind.Item("TENDER4_KAI") = CDec(rowFind.Item("TENDER4_KAI")) + _
                                                         CDec(gItemData.decTender_Kai)
                rowFind.Item("TENDER4_KIN") = CDec(rowFind.Item("TENDER4_KIN")) + _
                                                         CDec(gItemData.decTender_Kin)
            Case 5
                rowFind.Item("CREDIT5") = gItemData.intCredit
                rowFind.Item("NAME5") = gItemData.strNm
                rowFind.Item("TENDER5_KAI") = CDec(rowFind.Item("TENDER5_KAI")) + _
                                                         CDec(gItemData.decTender_Kai)
                rowFind.Item("TENDER5_KIN") = CDec(rowFind.Item("TENDER5_KIN")) + _
                                                         CDec(gItemData.decTender_Kin)

        End Select
    End Sub
#End Region

#Region "subMainTable_New_Set"
    ''' <summary>
    ''' Builds a store condition on A.CD from the range form. For store flag 1 it is a BETWEEN range
    ''' from the From/To boxes, or From to From on a single-store terminal. For flags 10 and 11 it
    ''' is an IN list of the checked stores. Other flags leave the condition empty.
    ''' </summary>
    Private Sub subMainTable_New_Set()
        Dim i As Integer
        Dim j As Integer
        Dim strTenpoWhere As String = ""
        Dim strSQL_Where As String = ""

        With gFrmプリント範囲
            If gudt項目Data(C_店舗).mintFlag = 1 Then
                If gintIni処理店舗 = 99999 Then
                    strTenpoWhere = _
                            " AND A.CD BETWEEN  " & _
                            CInt(.txt店舗From.Text) & _
                            " AND " & _
                            CInt(.txt店舗To.Text)
                Else
                    strTenpoWhere = _
                            " AND A.CD BETWEEN  " & _
                            CInt(.txt店舗From.Text) & _
                            " AND " & _
                            CInt(.txt店舗From.Text)
                End If
            Else
                j = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
                If gudt項目Data(C_店舗).mintFlag = 10 Or _
                    gudt項目Data(C_店舗).mintFlag = 11 Then

                    ' The list starts with 0, so it is never empty and each code can be prefixed
                    ' with a comma. For example, codes 5 and 12 give " AND A.CD IN ( 0 ,5,12 ) ".
                    strTenpoWhere = " AND A.CD IN ( 0 "
                    For i = 0 To j - 1
                        If .gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = True Then
                            strTenpoWhere = strTenpoWhere & _
                                    "," & _
                                     Format(.gFrm店舗選択.mudtTENPO_SET(i).intCd, "####")
                        End If
                    Next
                    strTenpoWhere = strTenpoWhere & " ) "
                End If

            End If

        End With

    End Sub
#End Region

End Class

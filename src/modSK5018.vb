''' <summary>
''' SK5018 共通モジュール：グローバル変数・構造体・名称取得
''' </summary>
Public Module modSK5018

#Region "構造体"
    Public Structure udtCommandData
        Public mstrConnand As String
    End Structure

    ''' <summary>
    ''' One entry per input item. gudt項目Data(20) below holds 21 of them, indexes 0 to 20.
    ''' </summary>
    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    '-- チェックボックス・ラジオボタン共通 --
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        ''' <summary>
        ''' Each box group has six fixed slots, numbered 1 to 6 in every field name.
        ''' </summary>
        Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag As Boolean
        Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X As Integer
        Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y As Integer
        Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6 As String
        Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk As Boolean
    End Structure

    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Public mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Public mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Public mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    Public Structure udtItemData
        Public intNo As Integer
        Public intTENPO As Integer
        Public intTender As Integer
        Public intCredit As Integer
        Public strNm As String
        Public decTender_Kai As Decimal
        Public decTender_Kin As Decimal
    End Structure
#End Region

#Region "共通オブジェクト"
    ''' <summary>
    ''' One shared instance per master class, created when the module is first used. Each carries
    ''' its own mcnnMate field, separate from the module-level mcnnMate below.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    Public gobjTenpo As New clsTENPO
    Public gobjDbnri As New clsDBNRI
    Public gobjBunri As New clsBUNRI
    Public gobjBumon As New clsBUMON
    Public gobjTanto As New clsTANTO
    Public gobjSiire As New clsSIIRE
    Public gobjMaker As New clsMAKER
    Public gobjRegmf As New clsREGMF
    Public gobjSystm As New clsSYSTM
    Public gobjClass As New clsCLASS
    Public gobjSname As New clsSNAME
    Public gobjSyohn As New clsSYOHN
    Public gobjKmf As New clsKMF
    ''' <summary>
    ''' The forms are created once at module start-up, so all code shares these same form instances.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計合計 As New Frm集計合計
    Public gFrmプリント範囲 As New Frmプリント範囲
    ''' <summary>
    ''' Inside clsMaster and FrmMs_Get, their own field of the same name takes precedence. Their
    ''' queries therefore use this connection only if it is assigned to them.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection
    ''' <summary>
    ''' mFrmRptPrint sets this from the print-range form just before it runs the report.
    ''' </summary>
    Public gcntFP As CntFP
#End Region

#Region "初期設定"
    Public gstrAPL_PATH As String
    ''' <summary>
    ''' Company code that the store and staff lookups use as their KAISYA filter.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
#End Region

#Region "画面・帳票"
    ''' <summary>
    ''' mFrmRptPrint joins these two values for its title, giving "SK5018 テンダー種別日報".
    ''' </summary>
    Public gstrPGMID As String = "SK5018"
    Public gstrName As String = "テンダー種別日報"
    Public gstrVER As String = "Ver 1.0.0"
    Public gHeaderTitle As String

    ''' <summary>
    ''' VB bounds are upper indexes: (5) gives six entries, (2) gives three and (4) gives five.
    ''' </summary>
    Public gudtCommandData(5) As udtCommandData
    Public gudt項目Data(20) As udt項目Data
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(2) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data

    '-- ファンクションキー色 --
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black

    Public gstrPrinterNm As String
    Public gintPrintType As Integer             '1:表示 2:即印字 3:ＰＤＦ
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gblnItemTenpo As Boolean
    Public gblnGrup As Boolean
    Public gblnAllTenpo As Boolean
#End Region

#Region "データテーブル"
    ''' <summary>
    ''' Name-master rows with MAIN, SUB and NM columns. gFncその他名称取得 searches them with Rows.Find, so
    ''' the table needs a primary key of MAIN then SUB.
    ''' </summary>
    Public gdtbSname As New DataTable
    Public gdtbMain As New DataTable
    Public gdtbTender2 As New DataTable
    Public gdtbTender3 As New DataTable
    Public gdtbTender4 As New DataTable
    Public gdtbTender5 As New DataTable
    Public gItemData As udtItemData
#End Region

#Region "名称取得"
    '-- 名称Ｍの名称（SUB=0 はテンダー種別の見出し）--
    Public Function gFncその他名称取得(ByVal intMain As Integer, ByVal lngSub As Long) As String
        ' Find with two values requires the table's primary key to be exactly two columns in that
        ' order, and it throws when the table has no primary key. For example, (5, 0) gives NM of
        ' the row with MAIN = 5 and SUB = 0, or an empty string when there is no such row.
        Dim rowFind As DataRow = gdtbSname.Rows.Find(New Object() {intMain, lngSub})
        If rowFind Is Nothing Then Return ""
        Return CStr(rowFind.Item("NM"))
    End Function

    Public Function gFnc店舗名称取得(ByVal intCd As Integer) As String
        ' This queries the database on every call with no caching, so gobjTenpo.mcnnMate must be
        ' open.
        Return gobjTenpo.fnc店舗名称_get(intCd)
    End Function
#End Region

End Module

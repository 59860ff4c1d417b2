' Prints gdtbMain as an ActiveReports report, one detail record per row, showing a 店舗 key and name
' and four groups numbered 2 to 5 of code, name, TENDER KAI and KIN values. Construction loads the
' embedded layout and binds every section and control by its position. DataInitialize then fills
' the header and search-condition labels from globals and gFrmプリント範囲, registers the unbound fields
' and resets counters. FetchData walks gdtbMain through mintI, formats each row into Fields,
' updates gcntFP progress and shows GroupFooter1 at end of data. Detail_Format bookmarks each
' record by 店舗 and shades alternate rows.
Imports System.Data.OracleClient

Public Class RptSK5018_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

#Region " 定数宣言 "
    ''' <summary>
    ''' These values are the item positions 1 to 20 in gFrmプリント範囲.gudt項目Data walked by Sub検索条件格納.
    ''' </summary>
    Private Const C_店舗 As Integer = 1
    ''' <summary>
    ''' Position 2 becomes a condition row only when gintRbnFlag2 is 6; in every other case
    ''' Sub検索条件格納 leaves the Select at once for this position, even if its mintFlag is 1.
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
    ''' <summary>
    ''' C_年月日 is also the upper bound of the Sub検索条件格納 loop, so positions are visited only from 1
    ''' through this value, in ascending order.
    ''' </summary>
    Private Const C_年月日 As Integer = 20
#End Region

#Region " 変数定義 "

    ''' <summary>
    ''' Index of the next gdtbMain row that FetchData will read. It only moves forward and is never
    ''' reset in this class, so once it passes the last row every later FetchData call reports EOF.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Shading counter read by Detail_Format. DataInitialize sets it to 0 before any detail is
    ''' formatted, so this initial 1 never decides the colour of the first row.
    ''' </summary>
    Private i As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' Evaluated once, as a field initializer when the instance is created, from
    ''' gdtbMain.Rows.Count. gdtbMain must therefore already hold its rows before New is called;
    ''' rows added afterwards are never fetched, and with 0 rows the first FetchData call ends the
    ''' data and no detail prints.
    ''' </summary>
    Private mintDitailMax As Integer = gdtbMain.Rows.Count
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean

    ''' <summary>
    ''' Holds the gdtbMain row currently being copied into Fields; FetchData replaces it on each
    ''' call before reading any column from it.
    ''' </summary>
    Private mRow_Main As DataRow

    ''' <summary>
    ''' Field initializers such as mintDitailMax run right after MyBase.New and before
    ''' InitializeReport, so the row count is fixed before the layout is even loaded; all section
    ''' and control fields are assigned before any report event can fire.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    ''' <summary>
    ''' Loads the .rpx layout stored as the manifest resource SK5018.RptSK5018_Out.rpx in this
    ''' type's assembly, then looks up each section by name and each control by its index inside
    ''' that section's Controls collection.
    ''' </summary>
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "SK5018.RptSK5018_Out.rpx")
        ' These names must match the section names in the .rpx; DirectCast throws
        ' InvalidCastException if the section found under a name is of a different section type.
        Me.ReportHeader = DirectCast(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = DirectCast(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = DirectCast(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHTENPO = DirectCast(Me.Sections("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = DirectCast(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFTENPO = DirectCast(Me.Sections("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = DirectCast(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = DirectCast(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = DirectCast(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        ' Controls are bound by position, not by name: GrpHead index 0 must be the Label meant as
        ' lblH19, and so on through index 88. Adding, removing or reordering a control in the
        ' layout shifts every later index, which either throws on the cast or silently binds a
        ' field to the wrong control.
        Me.lblH19 = DirectCast(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblH20 = DirectCast(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblH18 = DirectCast(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblH17 = DirectCast(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblH16 = DirectCast(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblH15 = DirectCast(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblH4 = DirectCast(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblH5 = DirectCast(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblH6 = DirectCast(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblH7 = DirectCast(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblH8 = DirectCast(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblH9 = DirectCast(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblH10 = DirectCast(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblH11 = DirectCast(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH12 = DirectCast(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH13 = DirectCast(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblH14 = DirectCast(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblH3 = DirectCast(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblH2 = DirectCast(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblH1 = DirectCast(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.txtHead = DirectCast(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = DirectCast(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.Label1 = DirectCast(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.Label3 = DirectCast(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.Label4 = DirectCast(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = DirectCast(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = DirectCast(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = DirectCast(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = DirectCast(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = DirectCast(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = DirectCast(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.Label6 = DirectCast(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.Label)
        Me.Line1 = DirectCast(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.Line)
        ' lblF_NM, lblH_TENPO_CD and lblH_TENPO_NM sit at indexes 33 to 35; Detail_Format reads
        ' lblH_TENPO_NM's text when it builds each bookmark, so a wrong index here changes every
        ' bookmark text.
        Me.lblF_NM = DirectCast(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_CD = DirectCast(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_NM = DirectCast(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lblH21 = DirectCast(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lblH22 = DirectCast(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lblH23 = DirectCast(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lblH24 = DirectCast(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lblH25 = DirectCast(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lblH26 = DirectCast(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lblH27 = DirectCast(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lblH28 = DirectCast(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lblH29 = DirectCast(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lblH30 = DirectCast(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl1 = DirectCast(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl2 = DirectCast(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl3 = DirectCast(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl4 = DirectCast(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl5 = DirectCast(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl6 = DirectCast(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        ' The Kara, From and To labels are not ordered by their number in the layout, for example
        ' lbl4Kara is index 54 ahead of lbl3Kara at 55 and lbl4From at 61 precedes lbl3To at 62,
        ' so each line carries its own index and the list cannot be rebuilt by a simple numbering
        ' rule.
        Me.lbl1Kara = DirectCast(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = DirectCast(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = DirectCast(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = DirectCast(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl1From = DirectCast(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lbl1To = DirectCast(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl2From = DirectCast(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lbl2To = DirectCast(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lbl3From = DirectCast(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lbl4From = DirectCast(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lbl3To = DirectCast(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lbl4To = DirectCast(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = DirectCast(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = DirectCast(Me.GrpHead.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lbl5From = DirectCast(Me.GrpHead.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lbl6From = DirectCast(Me.GrpHead.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lbl5To = DirectCast(Me.GrpHead.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lbl6To = DirectCast(Me.GrpHead.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lbl7 = DirectCast(Me.GrpHead.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lbl8 = DirectCast(Me.GrpHead.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = DirectCast(Me.GrpHead.Controls(72), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = DirectCast(Me.GrpHead.Controls(73), DataDynamics.ActiveReports.Label)
        Me.lbl7From = DirectCast(Me.GrpHead.Controls(74), DataDynamics.ActiveReports.Label)
        Me.lbl8From = DirectCast(Me.GrpHead.Controls(75), DataDynamics.ActiveReports.Label)
        Me.lbl7To = DirectCast(Me.GrpHead.Controls(76), DataDynamics.ActiveReports.Label)
        Me.lbl8To = DirectCast(Me.GrpHead.Controls(77), DataDynamics.ActiveReports.Label)
        Me.lbl9 = DirectCast(Me.GrpHead.Controls(78), DataDynamics.ActiveReports.Label)
        Me.lbl10 = DirectCast(Me.GrpHead.Controls(79), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = DirectCast(Me.GrpHead.Controls(80), DataDynamics.ActiveReports.Label)
        Me.lbl9From = DirectCast(Me.GrpHead.Controls(81), DataDynamics.ActiveReports.Label)
        Me.lbl10From = DirectCast(Me.GrpHead.Controls(82), DataDynamics.ActiveReports.Label)
        Me.lbl9To = DirectCast(Me.GrpHead.Controls(83), DataDynamics.ActiveReports.Label)
        Me.lbl10To = DirectCast(Me.GrpHead.Controls(84), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = DirectCast(Me.GrpHead.Controls(85), DataDynamics.ActiveReports.Label)
        ' GrpHead ends with LineHead at 86, then lbl12 at 87 before lbl11 at 88, giving 89
        ' controls in total.
        Me.LineHead = DirectCast(Me.GrpHead.Controls(86), DataDynamics.ActiveReports.Line)
        Me.lbl12 = DirectCast(Me.GrpHead.Controls(87), DataDynamics.ActiveReports.Label)
        Me.lbl11 = DirectCast(Me.GrpHead.Controls(88), DataDynamics.ActiveReports.Label)

        ' Detail holds 17 controls, indexes 0 to 16: group 2 takes 0 to 4 because txtTENPO_KEY
        ' sits among its boxes at index 3, and groups 3, 4 and 5 take four indexes each in the
        ' order CD, KAI, NM, KIN.
        Me.txtCD2 = DirectCast(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTENDER2_KAI = DirectCast(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtNM2 = DirectCast(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        ' txtTENPO_KEY is the detail control whose text Detail_Format puts into each bookmark.
        Me.txtTENPO_KEY = DirectCast(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTENDER2_KIN = DirectCast(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)

        Me.txtCD3 = DirectCast(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTENDER3_KAI = DirectCast(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtNM3 = DirectCast(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTENDER3_KIN = DirectCast(Me.Detail.Controls(8), DataDynamics.ActiveReports.TextBox)

        Me.txtCD4 = DirectCast(Me.Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtTENDER4_KAI = DirectCast(Me.Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtNM4 = DirectCast(Me.Detail.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtTENDER4_KIN = DirectCast(Me.Detail.Controls(12), DataDynamics.ActiveReports.TextBox)

        Me.txtCD5 = DirectCast(Me.Detail.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtTENDER5_KAI = DirectCast(Me.Detail.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txtNM5 = DirectCast(Me.Detail.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.txtTENDER5_KIN = DirectCast(Me.Detail.Controls(16), DataDynamics.ActiveReports.TextBox)


        ' GrpFTENPO lists its boxes from group 5 down to group 2, KIN before KAI, followed by
        ' txtF_NM_KEI at index 8 and Line2 at index 9.
        Me.txtTENPO_TENDER5_KIN = DirectCast(Me.GrpFTENPO.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TENDER5_KAI = DirectCast(Me.GrpFTENPO.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TENDER4_KIN = DirectCast(Me.GrpFTENPO.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TENDER4_KAI = DirectCast(Me.GrpFTENPO.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TENDER3_KIN = DirectCast(Me.GrpFTENPO.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TENDER3_KAI = DirectCast(Me.GrpFTENPO.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TENDER2_KIN = DirectCast(Me.GrpFTENPO.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TENDER2_KAI = DirectCast(Me.GrpFTENPO.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtF_NM_KEI = DirectCast(Me.GrpFTENPO.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.Line2 = DirectCast(Me.GrpFTENPO.Controls(9), DataDynamics.ActiveReports.Line)

        ' GroupFooter1 follows the same order as GrpFTENPO with TOTAL boxes. DataInitialize hides
        ' this section and FetchData shows it only when gdtbMain has no rows left.
        Me.txtTOTAL_TENDER5_KIN = DirectCast(Me.GroupFooter1.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_TENDER5_KAI = DirectCast(Me.GroupFooter1.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_TENDER4_KIN = DirectCast(Me.GroupFooter1.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_TENDER4_KAI = DirectCast(Me.GroupFooter1.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_TENDER3_KIN = DirectCast(Me.GroupFooter1.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_TENDER3_KAI = DirectCast(Me.GroupFooter1.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_TENDER2_KIN = DirectCast(Me.GroupFooter1.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_TENDER2_KAI = DirectCast(Me.GroupFooter1.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.TextBox8 = DirectCast(Me.GroupFooter1.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.Line = DirectCast(Me.GroupFooter1.Controls(9), DataDynamics.ActiveReports.Line)

        ' DataInitialize hides the ReportFooter section, so what these boxes hold is not printed
        ' unless that section's Visible is set back to True.
        Me.txtTOTAL_M_ZENNEN = DirectCast(Me.ReportFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KINGAKU = DirectCast(Me.ReportFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KOSU = DirectCast(Me.ReportFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_ZENNEN = DirectCast(Me.ReportFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KINGAKU = DirectCast(Me.ReportFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KOSU = DirectCast(Me.ReportFooter.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_ZENNEN = DirectCast(Me.ReportFooter.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KINGAKU = DirectCast(Me.ReportFooter.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KOSU = DirectCast(Me.ReportFooter.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.Label7 = DirectCast(Me.ReportFooter.Controls(9), DataDynamics.ActiveReports.Label)
        Me.Line4 = DirectCast(Me.ReportFooter.Controls(10), DataDynamics.ActiveReports.Line)
    End Sub

#End Region

#Region " セクション定義 "
    ''' <summary>
    ''' Declared WithEvents so handlers such as Detail_Format can attach with Handles; each stays
    ''' Nothing until InitializeReport assigns it from the loaded layout.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing

    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader = Nothing

    ''' <summary>
    ''' The Detail section is formatted once for each record that FetchData supplies, which is once
    ''' per gdtbMain row.
    ''' </summary>
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing

    ''' <summary>
    ''' GrpFTENPO is made visible in DataInitialize and stays so; FetchData sets its NewPage to None
    ''' when the data runs out.
    ''' </summary>
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing

    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing
#End Region

#Region " 帳票定義 "

    ''' <summary>
    ''' Header labels filled by subヘッダー項目設定処理; the number in each name is the header slot it
    ''' receives, not its place in GrpHead, where lblH19 comes first.
    ''' </summary>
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
    Private lblF_NM As DataDynamics.ActiveReports.Label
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
    ''' <summary>
    ''' lbl1 to lbl10, each with its From, To and Kara labels, form ten lines of the
    ''' search-condition block; Sub検索条件設定 fills line n from the n-th condition after sorting by
    ''' POSY.
    ''' </summary>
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
    ''' <summary>
    ''' lbl12 and lbl11 show the two radio-group selections built in sub検索条件設定処理 and are made
    ''' visible only when the matching gudtラジオボックス項目Data entry has mintFlag 1.
    ''' </summary>
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' The number in the CD, NM, TENDER_KAI and TENDER_KIN detail box names matches the CREDITn,
    ''' NAMEn and TENDERn_ columns that FetchData reads from the same gdtbMain row.
    ''' </summary>
    Private txtCD2 As DataDynamics.ActiveReports.TextBox
    Private txtTENDER2_KAI As DataDynamics.ActiveReports.TextBox
    Private txtNM2 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KEY As DataDynamics.ActiveReports.TextBox
    Private txtTENDER2_KIN As DataDynamics.ActiveReports.TextBox
    Private txtCD3 As DataDynamics.ActiveReports.TextBox
    Private txtTENDER3_KAI As DataDynamics.ActiveReports.TextBox
    Private txtNM3 As DataDynamics.ActiveReports.TextBox
    Private txtTENDER3_KIN As DataDynamics.ActiveReports.TextBox
    Private txtCD4 As DataDynamics.ActiveReports.TextBox
    Private txtTENDER4_KAI As DataDynamics.ActiveReports.TextBox
    Private txtNM4 As DataDynamics.ActiveReports.TextBox
    Private txtTENDER4_KIN As DataDynamics.ActiveReports.TextBox
    Private txtCD5 As DataDynamics.ActiveReports.TextBox
    Private txtTENDER5_KAI As DataDynamics.ActiveReports.TextBox
    Private txtNM5 As DataDynamics.ActiveReports.TextBox
    Private txtTENDER5_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TENDER5_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TENDER5_KAI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TENDER4_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TENDER4_KAI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TENDER3_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TENDER3_KAI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TENDER2_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TENDER2_KAI As DataDynamics.ActiveReports.TextBox
    Private txtF_NM_KEI As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    Private txtTOTAL_TENDER5_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_TENDER5_KAI As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_TENDER4_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_TENDER4_KAI As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_TENDER3_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_TENDER3_KAI As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_TENDER2_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_TENDER2_KAI As DataDynamics.ActiveReports.TextBox
    Private TextBox8 As DataDynamics.ActiveReports.TextBox
    Private Line As DataDynamics.ActiveReports.Line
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
#End Region

#Region " 帳票イベント "
#Region "[レポートイベント]"

    ''' <summary>
    ''' Runs once before the first FetchData: it fills the header and search-condition labels,
    ''' decides which footers show, registers the unbound fields the later events write, resets
    ''' counters and seeds the progress display with the total row count.
    ''' </summary>
    Private Sub RptSK5018_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        ' The two setup calls touch separate label sets, lbl1 to lbl12 and lblH1 to lblH30, so
        ' neither depends on the other's output.
        Call sub検索条件設定処理()                  'ページヘッダー検索条件項目印字処理
        Call subヘッダー項目設定処理()

        ' While records are fetched only the per-store footer prints; GroupFooter1 is switched on
        ' by FetchData after the last row, and ReportFooter stays hidden.
        Me.GrpFTENPO.Visible = True
        Me.GroupFooter1.Visible = False
        Me.ReportFooter.Visible = False

        ' Fields are registered here, before FetchData assigns to them by name; adding a printed
        ' value therefore means registering its field here and assigning it in FetchData or below.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")

        Me.Fields.Add("H_TENPO_CD")
        Me.Fields.Add("H_TENPO_NM")

        Me.Fields.Add("TENPO_KEY")

        Me.Fields.Add("CD2")
        Me.Fields.Add("NM2")

        Me.Fields.Add("CD3")
        Me.Fields.Add("NM3")

        Me.Fields.Add("CD4")
        Me.Fields.Add("NM4")

        Me.Fields.Add("CD5")
        Me.Fields.Add("NM5")

        Me.Fields.Add("TENDER2_KAI")
        Me.Fields.Add("TENDER2_KIN")

        Me.Fields.Add("TENDER3_KAI")
        Me.Fields.Add("TENDER3_KIN")

        Me.Fields.Add("TENDER4_KAI")
        Me.Fields.Add("TENDER4_KIN")

        Me.Fields.Add("TENDER5_KAI")
        Me.Fields.Add("TENDER5_KIN")

        Me.Fields.Add("SUBTITLE")

        Me.Fields.Add("F_NM")
        Me.Fields.Add("F_NM_KEI")

        ' Resetting i to 0 makes the first detail shaded: Detail_Format sees 0 Mod 2 = 0 and
        ' paints Gainsboro, then 1 gives no colour, 2 Gainsboro again, and so on.
        i = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' PGMID, VER, SEQ and DATE are set once for the whole run, while TITLE is rewritten on
        ' every FetchData call.
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The final 0 placeholder keeps at least one digit: 42 becomes "42" and 0 becomes "0"
        ' instead of an empty string.
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Characters that are not date placeholders, such as the leading 印字日時 text, pass through
        ' as literals; Now is read once here, so every page shows the same time, taken when
        ' DataInitialize runs.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Slot 0 of gcntFP.mcntFPintPbar receives the total number of rows, while FetchData writes
        ' the running count into slot 1 of the same array.
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    ''' <summary>
    ''' Supplies one gdtbMain row per call by copying formatted values into Fields; the engine keeps
    ''' calling while EOF is False, so rows print strictly in table order.
    ''' </summary>
    Private Sub RptSK5018_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        ' With n rows the valid indexes are 0 to n-1, so the call after the last row, when mintI
        ' equals n, ends the data; with 0 rows the very first call does so and no detail prints.
        If mintI > mintDitailMax - 1 Then
            ' Both changes are made before EOF is returned so they apply to the closing sections:
            ' the last store footer forces no page break and GroupFooter1 prints after it.
            GrpFTENPO.NewPage = DataDynamics.ActiveReports.NewPage.None
            Me.GroupFooter1.Visible = True

            eArgs.EOF = True
            Exit Sub
        End If

        mRow_Main = gdtbMain.Rows(mintI)
        ' TITLE is reassigned for each record from gHeaderTitle, so a change to that global during
        ' the run appears from the next record on.
        Me.Fields("TITLE").Value = gHeaderTitle

        ' The same 店舗 value fills both TENPO_KEY and H_TENPO_CD; "####0" prints 7 as "7" and 0 as
        ' "0", never an empty string.
        Me.Fields("TENPO_KEY").Value = Format(mRow_Main("TENPO"), "####0")
        Me.Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
        ' The 店舗 name is obtained through gFnc店舗名称取得 on every record, so each detail row costs one
        ' such call even when the 店舗 repeats.
        Me.Fields("H_TENPO_NM").Value = gFnc店舗名称取得(mRow_Main("TENPO"))
        ' "###" has no 0 placeholder, so a CREDIT value of 0 prints as an empty string while 12
        ' prints as "12"; a value with more digits than placeholders, such as 1234, still prints
        ' in full.
        Me.Fields("CD2").Value = Format(mRow_Main("CREDIT2"), "###")
        ' NAMEn values are passed to the field as stored, with no formatting.
        Me.Fields("NM2").Value = mRow_Main("NAME2")

        ' Counts and amounts share "###,###,###": 1234567 becomes "1,234,567" and 0 becomes an
        ' empty string, so zero columns print blank rather than as 0.
        Me.Fields("TENDER2_KAI").Value = Format(mRow_Main("TENDER2_KAI"), "###,###,###")
        Me.Fields("TENDER2_KIN").Value = Format(mRow_Main("TENDER2_KIN"), "###,###,###")

        Me.Fields("CD3").Value = Format(mRow_Main("CREDIT3"), "###")
        Me.Fields("NM3").Value = mRow_Main("NAME3")

        Me.Fields("TENDER3_KAI").Value = Format(mRow_Main("TENDER3_KAI"), "###,###,###")
        Me.Fields("TENDER3_KIN").Value = Format(mRow_Main("TENDER3_KIN"), "###,###,###")


        Me.Fields("CD4").Value = Format(mRow_Main("CREDIT4"), "###")
        Me.Fields("NM4").Value = mRow_Main("NAME4")

        Me.Fields("TENDER4_KAI").Value = Format(mRow_Main("TENDER4_KAI"), "###,###,###")
        Me.Fields("TENDER4_KIN").Value = Format(mRow_Main("TENDER4_KIN"), "###,###,###")


        Me.Fields("CD5").Value = Format(mRow_Main("CREDIT5"), "###")
        Me.Fields("NM5").Value = mRow_Main("NAME5")

        Me.Fields("TENDER5_KAI").Value = Format(mRow_Main("TENDER5_KAI"), "###,###,###")
        Me.Fields("TENDER5_KIN").Value = Format(mRow_Main("TENDER5_KIN"), "###,###,###")

        ' mintI moves on only after the row has been read, so the next call reads the following
        ' row and slot 1 of the progress array holds the number of rows supplied so far, for
        ' example 3 after the third row.
        mintI = mintI + 1
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

        ' EOF False tells the engine this call produced a record to print.
        eArgs.EOF = False

    End Sub

    ''' <summary>
    ''' Adds one bookmark per formatted detail, "(店舗：" plus txtTENPO_KEY's text plus ")" plus the
    ''' current text of lblH_TENPO_NM, so a key of 7 gives "(店舗：7)" followed by that label's text;
    ''' then picks the row background.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        '店舗毎のインデックス
        Detail.AddBookmark("(店舗：" + txtTENPO_KEY.Text + ")" + lblH_TENPO_NM.Text)

        ' Even values of i get Gainsboro and odd ones Color.Empty, the default background; i is a
        ' class field, so the stripes carry on across 店舗 groups and pages instead of restarting.
        If i Mod 2 = 0 Then
            Detail.BackColor = System.Drawing.Color.Gainsboro
        Else
            Detail.BackColor = System.Drawing.Color.Empty
        End If
        ' The counter moves after the colour is chosen, so its value counts the details already
        ' formatted in this run.
        i = i + 1

    End Sub
#End Region

    '*****************************************************************************************
    ' *　関数名　　　　　　　subヘッダー項目設定処理
    ' *　機能　　　　　　　　ヘッダー項目の設定処理
    ' *　戻り値	    　　　 なし
    ' *　機能説明	     　　なし
    ' *　備考	             なし
    ' *
    ' *　作成　　　　　　　　2004/8/24
    '*****************************************************************************************
    Private Sub subヘッダー項目設定処理()
        ' Only entry 1 of gudt帳票ヘッダー項目Data is read; intj is fixed at 1.
        Dim intj As Integer = 1

        ' Each lblHn takes mstrHeaderNmn from that one record, except slots 2, 6, 10 and 14, which
        ' are filled from gFncその他名称取得 with first arguments 1, 33, 34 and 35.
        lblH1.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm1                           'ヘッダー1
        lblH2.Text = gFncその他名称取得(1, 0)                       'ヘッダー2　
        lblH3.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm3                           'ヘッダー3
        lblH4.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm4                           'ヘッダー4
        lblH5.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm5                           'ヘッダー5
        lblH6.Text = gFncその他名称取得(33, 0)                       'ヘッダー6　
        lblH7.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm7                           'ヘッダー7
        lblH8.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm8                           'ヘッダー8
        lblH9.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm9                           'ヘッダー9
        lblH10.Text = gFncその他名称取得(34, 0)                      'ヘッダー10　
        lblH11.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm11                         'ヘッダー11
        lblH12.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm12                         'ヘッダー12
        lblH13.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm13                         'ヘッダー13
        lblH14.Text = gFncその他名称取得(35, 0)                      'ヘッダー14　
        lblH15.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm15                         'ヘッダー15
        lblH16.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm16                         'ヘッダー16
        lblH17.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm17                         'ヘッダー17
        lblH18.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm18                         'ヘッダー18
        lblH19.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm19                         'ヘッダー19
        lblH20.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm20                         'ヘッダー20
        lblH21.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm21                         'ヘッダー21
        lblH22.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm22                         'ヘッダー22
        lblH23.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm23                         'ヘッダー23
        lblH24.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm24                         'ヘッダー24
        lblH25.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm25                         'ヘッダー25
        lblH26.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm26                         'ヘッダー26
        lblH27.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm27                         'ヘッダー27
        lblH28.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm28                         'ヘッダー28
        lblH29.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm29                         'ヘッダー29
        lblH30.Text = gudt帳票ヘッダー項目Data(intj).mstrHeaderNm30                         'ヘッダー30

    End Sub

    '*****************************************************************************************
    ' *　関数名　　　　　　　sub検索条件設定処理()
    ' *　機能　　　　　　　　検索条件を設定 
    ' *　戻り値	    　　　なし
    ' *　機能説明	     　　なし
    ' *　備考	             なし
    ' *
    ' *　作成　　　　　　　　2004/8/24
    '*****************************************************************************************
    Private Sub sub検索条件設定処理()

        ' dtbTitle starts empty, receives the condition rows, and is then replaced by a copy
        ' sorted by POSY.
        Dim dtbTitle As New DataTable
        Dim dtbTilet_View As DataTable
        Dim intj As Integer
        Dim sort As String
        Dim drv As DataRowView
        Dim intI As Integer

        ' Condition rows are ordered by POSY ascending, the item's mintPosY, so that value rather
        ' than the position number decides which lbl line a condition lands on.
        sort = " POSY "

        Call subdtbTilet_New_Set(dtbTitle)
        ' intj starts at -1 because Sub検索条件格納 increments it before adding each row, leaving it as
        ' the index of the last row: three rows give 2, none gives -1.
        intj = -1
        Call Sub検索条件格納(dtbTitle, intj)                    '格納
        With dtbTitle.DefaultView
            ' Clone copies only the columns, then rows are imported in the view's sorted order;
            ' POSY values 30, 10, 20 in insertion order come out as 10, 20, 30, so the condition
            ' with 10 goes to lbl1.
            dtbTilet_View = dtbTitle.Clone
            .Sort = sort
            For Each drv In dtbTitle.DefaultView
                dtbTilet_View.ImportRow(drv.Row)
            Next
        End With
        ' The unsorted table is cleared and the local reference switched to the sorted copy, which
        ' is the table Sub検索条件設定 reads.
        dtbTitle.Clear()
        dtbTitle = dtbTilet_View

        ' intj is used as the last row index; Rows(intI) throws if it exceeds the row count minus
        ' one, so it must stay in step with the rows Sub検索条件格納 added.
        Call Sub検索条件設定(dtbTitle, intj)                    '設定
        dtbTitle = Nothing
        ' The loop only serves to pick entry 1 for lbl11 and entry 2 for lbl12; each label is made
        ' visible only when its entry's mintFlag is 1.
        For intI = 1 To 2
            If intI = 1 Then
                With gudtラジオボックス項目Data(intI)
                    If .mintFlag = 1 Then
                        Me.lbl11.Visible = True
                        ' gintRbnFlag1 chooses which of mstrchkNm1 to mstrchkNm4 follows the group
                        ' name and two spaces; a value outside 1 to 4 leaves lbl11 visible with
                        ' whatever text the layout gave it.
                        If gintRbnFlag1 = 1 Then
                            Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                        ElseIf gintRbnFlag1 = 2 Then
                            Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                        ElseIf gintRbnFlag1 = 3 Then
                            Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                        ElseIf gintRbnFlag1 = 4 Then
                            Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                        End If
                    End If
                End With
            ElseIf intI = 2 Then
                With gudtラジオボックス項目Data(intI)
                    If .mintFlag = 1 Then
                        Me.lbl12.Visible = True
                        ' gintRbnFlag2 is matched against 1 to 6; 6 is also the value for which
                        ' Sub検索条件格納 includes the C_年月 condition.
                        If gintRbnFlag2 = 1 Then
                            Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                        ElseIf gintRbnFlag2 = 2 Then
                            Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                        ElseIf gintRbnFlag2 = 3 Then
                            Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                        ElseIf gintRbnFlag2 = 4 Then
                            Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                        ElseIf gintRbnFlag2 = 5 Then
                            Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                        ElseIf gintRbnFlag2 = 6 Then
                            Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                        End If
                    End If
                End With
            End If
        Next intI
    End Sub

    '*****************************************************************************************
    ' *　関数名　　　　　　　subdtbTitle_Set()
    ' *　機能　　　　　　　　「検索条件」データテ-ブル設定処理
    ' *　戻り値	    　　　なし
    ' *　機能説明	     　　なし
    ' *　備考	             なし
    ' *
    ' *　作成　　　　　　　　2004/8/05
    '*****************************************************************************************
    Private Sub subdtbTilet_New_Set(ByRef dtbtitle As DataTable)

        ' Clear removes rows only; the five columns are added afterwards, so the table passed in
        ' must not already have them, or Columns.Add throws DuplicateNameException.
        dtbtitle.Clear()

        dtbtitle.Columns.Add("NAME", GetType(String))           '項目名
        dtbtitle.Columns.Add("POSY", GetType(Integer))          'Y座標
        dtbtitle.Columns.Add("FROM", GetType(String))           'From
        ' This column is named "To" while the other methods use "TO"; DataTable column lookup by
        ' name falls back to a case-insensitive match when no exact name exists, so both refer to
        ' this column.
        dtbtitle.Columns.Add("To", GetType(String))             'To
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))        'Toの印字の有無

        ' With these defaults a field never set still reads "" for text and 0 for POSY and TOFLAG,
        ' so CInt on TOFLAG in Sub検索条件設定 receives 0 rather than DBNull.
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    '*****************************************************************************************
    ' *　関数名　　　　　　　Sub検索条件格納
    ' *　機能　　　　　　　　検索条件格納処理
    ' *　戻り値	    　　　なし
    ' *　機能説明	     　　なし
    ' *　備考	             なし
    ' *
    ' *　作成　　　　　　　　2004/12/26
    '*****************************************************************************************
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        Dim drw As DataRow
        Dim intI As Integer

        ' Visits each item position once, from 1 to C_年月日, so rows are added in position order and
        ' sorted by POSY only afterwards; every added row increments intJ first.
        For intI = 1 To C_年月日
            ' Each pass reads the per-position record of gFrmプリント範囲; its mintFlag decides whether
            ' the position adds no row, a range row or a 自由選択 row.
            With gFrmプリント範囲.gudt項目Data(intI)
                Select Case intI
                    Case C_店舗
                        '店舗
                        If .mintFlag = 1 Then
                            ' mintFlag 1 makes a range row: FROM and TO come from that item's From
                            ' and To text boxes on gFrmプリント範囲, and TOFLAG copies mintToTxtFlag,
                            ' which decides whether the To part prints.
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            ' Replace removes every "*" from the item name, so "*店舗" would print
                            ' as "店舗".
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt店舗From.Text
                            drw("TO") = gFrmプリント範囲.txt店舗To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If
                        '得意先
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            ' mintFlag 10 or 11 makes a fixed row with FROM "自由選択", empty TO and
                            ' TOFLAG 0, so no To or Kara label shows for it; only the 店舗, 部門, 仕入先,
                            ' メーカー and 季節 positions handle these two values.
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = "自由選択"
                            drw("TO") = ""
                            drw("TOFLAG") = 0

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_年月
                        ' Exit Select leaves only the Select block, so the loop still goes on to
                        ' the next position.
                        If gintRbnFlag2 <> 6 Then
                            Exit Select
                        End If
                        '年月
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt年月From.Text
                            drw("TO") = gFrmプリント範囲.txt年月To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_日付
                        '日付
                        If .mintFlag = 1 Then
                            ' From and To texts are copied exactly as they appear on gFrmプリント範囲,
                            ' with no reformatting at this step.
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt日付From.Text
                            drw("TO") = gFrmプリント範囲.txt日付To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_大分
                        '大分類
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt大分類From.Text
                            drw("TO") = gFrmプリント範囲.txt大分類To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_分類
                        '分類
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt分類From.Text
                            drw("TO") = gFrmプリント範囲.txt分類To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_部門
                        '部門
                        If .mintFlag = 1 Then
                            ' 部門 has both row shapes, like 店舗; since mintFlag holds one value, at
                            ' most one of the two rows is added for this position per run.
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt部門From.Text
                            drw("TO") = gFrmプリント範囲.txt部門To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If
                        '得意先
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = "自由選択"
                            drw("TO") = ""
                            drw("TOFLAG") = 0

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_仕入先
                        '仕入先
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            drw("TO") = gFrmプリント範囲.txt仕入先To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                        '得意先
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = "自由選択"
                            drw("TO") = ""
                            drw("TOFLAG") = 0

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_メーカー
                        'メーカー
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            drw("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                        '得意先
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = "自由選択"
                            drw("TO") = ""
                            drw("TOFLAG") = 0

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_商品
                        '商品
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt商品From.Text
                            drw("TO") = gFrmプリント範囲.txt商品To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_得意先
                        '得意先
                        If .mintFlag = 1 Then
                            ' This position only produces the range form; the 10 or 11 rows under
                            ' other positions take their NAME from their own position's mstrName.
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt得意先From.Text
                            drw("TO") = gFrmプリント範囲.txt得意先To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_担当者
                        '担当者
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt担当者From.Text
                            drw("TO") = gFrmプリント範囲.txt担当者To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_クラス
                        'クラス
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            drw("TO") = gFrmプリント範囲.txtクラスTo.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_委託
                        '委託
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt委託From.Text
                            drw("TO") = gFrmプリント範囲.txt委託To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_レポート
                        'レポート
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            drw("TO") = gFrmプリント範囲.txtレポートTo.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_レジ
                        'レジ
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            drw("TO") = gFrmプリント範囲.txtレジTo.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_品番
                        '品番
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt品番From.Text
                            drw("TO") = gFrmプリント範囲.txt品番To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If
                    Case C_カラー
                        'カラー
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            drw("TO") = gFrmプリント範囲.txtカラーTo.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_サイズ
                        'サイズ
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            drw("TO") = gFrmプリント範囲.txtサイズTo.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_季節
                        '季節
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt季節From.Text
                            drw("TO") = gFrmプリント範囲.txt季節To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If
                        '得意先
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = "自由選択"
                            drw("TO") = ""
                            drw("TOFLAG") = 0

                            dtbTitle.Rows.Add(drw)
                        End If

                    Case C_年月日
                        '年月日
                        If .mintFlag = 1 Then
                            ' C_年月日 is the last position visited; once it is handled intJ equals
                            ' the number of rows added minus one.
                            intJ = intJ + 1
                            drw = dtbTitle.NewRow

                            drw("POSY") = .mintPosY
                            drw("NAME") = Replace(.mstrName, "*", "")
                            drw("FROM") = gFrmプリント範囲.txt年月日From.Text
                            drw("TO") = gFrmプリント範囲.txt年月日To.Text
                            drw("TOFLAG") = .mintToTxtFlag

                            dtbTitle.Rows.Add(drw)
                        End If
                End Select
            End With
        Next intI
    End Sub

    '*****************************************************************************************
    ' *　関数名　　　　　　　Sub検索条件設定 
    ' *　機能　　　　　　　　「検索条件」出力処理
    ' *　戻り値	    　　　なし
    ' *　機能説明	     　　なし
    ' *　備考	             なし
    ' *
    ' *　作成　　　　　　　　2004/8/24
    ' *　変更　　　　　　　　2004/12/26 汎用処理へ移行
    '*****************************************************************************************
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)

        Dim drw As DataRow
        Dim intI As Integer

        ' Row n of the sorted table, counted from 0, goes to line n+1: row 0 fills lbl1 and row 9
        ' fills lbl10. Rows from index 10 on match no Case and are not printed, and with intmax -1
        ' the loop body never runs.
        For intI = 0 To intmax
            drw = dtbTitle.Rows(intI)
            Select Case intI
                Case 0
                    ' A TOFLAG of 1 shows the Kara label and the To label with TO; with 0 those
                    ' two keep the visibility set in the layout.
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl1Kara.Visible = True
                        Me.lbl1To.Visible = True
                        Me.lbl1To.Text = drw.Item("TO")
                    End If
                    ' Name and From are shown for every condition row whatever its TOFLAG, so a
                    ' 自由選択 row prints as its name followed by 自由選択.
                    Me.lbl1.Visible = True
                    Me.lbl1From.Visible = True
                    Me.lbl1.Text = drw.Item("NAME")
                    Me.lbl1From.Text = drw.Item("FROM")
                Case 1
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl2Kara.Visible = True
                        Me.lbl2To.Visible = True
                        Me.lbl2To.Text = drw.Item("TO")
                    End If
                    Me.lbl2.Visible = True
                    Me.lbl2From.Visible = True
                    Me.lbl2.Text = drw.Item("NAME")
                    Me.lbl2From.Text = drw.Item("FROM")
                ' Each later Case repeats the same steps for the next label set; only the control
                ' names change.
                Case 2
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl3Kara.Visible = True
                        Me.lbl3To.Visible = True
                        Me.lbl3To.Text = drw.Item("TO")
                    End If
                    Me.lbl3.Visible = True
                    Me.lbl3From.Visible = True
                    Me.lbl3.Text = drw.Item("NAME")
                    Me.lbl3From.Text = drw.Item("FROM")
                Case 3
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl4Kara.Visible = True
                        Me.lbl4To.Visible = True
                        Me.lbl4To.Text = drw.Item("TO")
                    End If
                    Me.lbl4.Visible = True
                    Me.lbl4From.Visible = True
                    Me.lbl4.Text = drw.Item("NAME")
                    Me.lbl4From.Text = drw.Item("FROM")
                Case 4
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl5Kara.Visible = True
                        Me.lbl5To.Visible = True
                        Me.lbl5To.Text = drw.Item("TO")
                    End If
                    Me.lbl5.Visible = True
                    Me.lbl5From.Visible = True
                    Me.lbl5.Text = drw.Item("NAME")
                    Me.lbl5From.Text = drw.Item("FROM")
                Case 5
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl6Kara.Visible = True
                        Me.lbl6To.Visible = True
                        Me.lbl6To.Text = drw.Item("TO")
                    End If
                    Me.lbl6.Visible = True
                    Me.lbl6From.Visible = True
                    Me.lbl6.Text = drw.Item("NAME")
                    Me.lbl6From.Text = drw.Item("FROM")
                Case 6
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl7Kara.Visible = True
                        Me.lbl7To.Visible = True
                        Me.lbl7To.Text = drw.Item("TO")
                    End If
                    Me.lbl7.Visible = True
                    Me.lbl7From.Visible = True
                    Me.lbl7.Text = drw.Item("NAME")
                    Me.lbl7From.Text = drw.Item("FROM")
                Case 7
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl8Kara.Visible = True
                        Me.lbl8To.Visible = True
                        Me.lbl8To.Text = drw.Item("TO")
                    End If
                    Me.lbl8.Visible = True
                    Me.lbl8From.Visible = True
                    Me.lbl8.Text = drw.Item("NAME")
                    Me.lbl8From.Text = drw.Item("FROM")
                Case 8
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl9Kara.Visible = True
                        Me.lbl9To.Visible = True
                        Me.lbl9To.Text = drw.Item("TO")
                    End If
                    Me.lbl9.Visible = True
                    Me.lbl9From.Visible = True
                    Me.lbl9.Text = drw.Item("NAME")
                    Me.lbl9From.Text = drw.Item("FROM")
                ' Case 9 is the last slot, so ten condition lines are the most the report can
                ' show.
                Case 9
                    If CInt(drw.Item("TOFLAG")) = 1 Then
                        Me.lbl10Kara.Visible = True
                        Me.lbl10To.Visible = True
                        Me.lbl10To.Text = drw.Item("TO")
                    End If
                    Me.lbl10.Visible = True
                    Me.lbl10From.Visible = True
                    Me.lbl10.Text = drw.Item("NAME")
                    Me.lbl10From.Text = drw.Item("FROM")
            End Select
        Next intI
    End Sub

#End Region


End Class

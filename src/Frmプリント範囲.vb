''' <summary>
''' 条件入力画面：画面定義（gudt項目Data・チェック／ラジオ定義）から項目を配置し、
''' 入力チェック、ファンクションキー、店舗自由選択、中止、担当者変更を行う。
''' その他のファンクションキーは Frmプリント範囲_Out で呼出し元へ渡す。
''' </summary>
Public Class Frmプリント範囲
    Inherits Form

#Region "イベント"
    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Disp_New_Go()
#End Region

#Region "宣言"
    ''' <summary>
    ''' Function-key numbers: 1 is F1, 3 is F3 and 13 is Shift+F1, since keys 13 to 24 are the
    ''' shifted F1 to F12.
    ''' </summary>
    Private Const C_担当 As Integer = 13
    Private Const C_中止 As Integer = 3
    Private Const C_終了 As Integer = 1

    Public mcnnMate As NpgsqlConnection
    Public gobjCommDB As clsCommDB
    Public mstr画面定義_File As String
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudt項目Data() As udt項目Data
    Public glngIni担当者 As Long
    ''' <summary>
    ''' While True, Txt_Leave skips validation.
    ''' </summary>
    Public mblnChk_Cancel As Boolean
    ''' <summary>
    ''' True while any item has a recorded error. It stops Txt_Enter from replacing the error
    ''' message with an item hint.
    ''' </summary>
    Public mblnERR_On As Boolean
    ''' <summary>
    ''' Enable flags for keys 1 to 24, set from outside this form. subFkey_Go ignores a key whose
    ''' flag is False, and subFkey_Function copies the flags to the footer.
    ''' </summary>
    Public Fkey(24) As Boolean

    Public WithEvents CntHP As New CntHP
    Public WithEvents CntFP As New CntFP
    Public gFrm店舗選択 As New Frm店舗選択
    Public WithEvents btn店舗選択 As New Button With {.Text = "店舗選択", .Size = New Size(100, 26)}
    Public chk1_1, chk1_2, chk1_3 As CheckBox

    Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To As New NnsTextBox.NnsTextBox
    Public txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo As New NnsTextBox.NnsTextBox
    Public txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo As New NnsTextBox.NnsTextBox
    Public txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番To As New NnsTextBox.NnsTextBox
    Public txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To As New NnsTextBox.NnsTextBox

    Private mTxt() As NnsTextBox.NnsTextBox     '1～40（C_…F / C_…T の番号）
    Private mintErr(20) As Integer              '項目ごとのエラーメッセージ番号
#End Region

    Public Sub New()
        Me.ClientSize = New Size(1000, 700)
        Me.KeyPreview = True
        Me.ControlBox = False
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)
        ' Element 0 is Nothing so that item i's From box is mTxt(2i-1) and its To box is mTxt(2i).
        ' For example, item 4 (大分類) uses boxes 7 and 8.
        mTxt = New NnsTextBox.NnsTextBox() {Nothing, txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To,
            txt大分類From, txt大分類To, txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To,
            txtメーカーFrom, txtメーカーTo, txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To,
            txtクラスFrom, txtクラスTo, txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo,
            txt品番From, txt品番To, txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To,
            txt年月日From, txt年月日To}
        For n As Integer = 1 To 40
            ' The Tag holds that number, and the handlers map it back to item (n+1)\2, so both 7
            ' and 8 give item 4.
            mTxt(n).Tag = n
            AddHandler mTxt(n).Enter, AddressOf Txt_Enter
            AddHandler mTxt(n).TextChanged, AddressOf Txt_TextChanged
            AddHandler mTxt(n).Leave, AddressOf Txt_Leave
        Next
    End Sub

#Region "画面作成"
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Starts from the module-level person code, which sub担当者変更 also writes.
        glngIni担当者 = modSK5018.glngIni担当者
        ' Initial values are filled for all 20 items, including those not placed, before any
        ' layout.
        sub初期値_Set()
        For i As Integer = 1 To 20
            With gudt項目Data(i)
                ' Flag 0 means the item is not placed, and its text boxes stay off the form.
                If .mintFlag = 0 Then Continue For
                Dim intX As Integer = .mintPosX, intY As Integer = .mintPosY
                ' The caption starts 170 px left of the box and is 160 px wide, right-aligned, so
                ' its text ends 10 px before the box.
                Me.Controls.Add(New Label With {.Text = gudt項目Data(i).mstrName.Trim, .Location = New Point(intX - 170, intY + 4),
                                                .Size = New Size(160, 20), .TextAlign = ContentAlignment.MiddleRight})
                If .mintFlag = 10 Or .mintFlag = 11 Then
                    '-- 店舗自由選択 --
                    btn店舗選択.Location = New Point(.mintPosX, .mintPosY)
                    Me.Controls.Add(btn店舗選択)
                    ' With free shop selection, both range boxes are disabled and the shop list is
                    ' read now, on form load, rather than when the button is clicked.
                    mTxt(i * 2 - 1).Enabled = False
                    mTxt(i * 2).Enabled = False
                    gFrm店舗選択.subTenpo_Set()
                    Continue For
                End If
                ' Date items get a fixed width of 100 px. Others widen by 9 px per byte plus 12;
                ' for example, MaxByte 5 gives 57 px.
                Dim intWidth As Integer = If(.mintNoteFlag = 2, 100, .mintNnsMaxByte * 9 + 12)
                subTxt配置(mTxt(i * 2 - 1), .mintPosX, .mintPosY, intWidth, .mintNoteFlag, .mintNnsMaxByte)
                If .mintToTxtFlag = 1 Then
                    Me.Controls.Add(New Label With {.Text = "～", .Location = New Point(intX + intWidth + 6, intY + 4), .AutoSize = True})
                    ' The To box starts 30 px after the From box, leaving room for the "～" placed
                    ' 6 px after it.
                    subTxt配置(mTxt(i * 2), .mintPosX + intWidth + 30, .mintPosY, intWidth, .mintNoteFlag, .mintNnsMaxByte)
                End If
            End With
        Next

        ' Only the first three boxes of check group 1 are kept in fields. The other groups are
        ' reached only through the events they raise.
        Dim chk() As ButtonBase = fncボックス作成(gudtチェックボックス項目Data(1), False, 1)
        chk1_1 = CType(chk(1), CheckBox)
        chk1_2 = CType(chk(2), CheckBox)
        chk1_3 = CType(chk(3), CheckBox)
        fncボックス作成(gudtチェックボックス項目Data(2), False, 2)
        fncボックス作成(gudtラジオボックス項目Data(1), True, 1)
        fncボックス作成(gudtラジオボックス項目Data(2), True, 2)
    End Sub

    Private Sub subTxt配置(ByVal txt As NnsTextBox.NnsTextBox, ByVal intX As Integer, ByVal intY As Integer,
                           ByVal intWidth As Integer, ByVal intNote As Integer, ByVal intMaxByte As Integer)
        txt.Location = New Point(intX, intY)
        txt.Width = intWidth
        ' Date items allow 10 bytes, enough for yyyy/MM/dd, and are left-aligned; other items are
        ' right-aligned.
        txt.MaxByte = If(intNote = 2, 10, intMaxByte)
        txt.TextAlign = If(intNote = 2, HorizontalAlignment.Left, HorizontalAlignment.Right)
        txt.ImeMode = ImeMode.Disable
        Me.Controls.Add(txt)
    End Sub

    Private Sub sub初期値_Set()
        For i As Integer = 1 To 20
            mTxt(i * 2 - 1).Text = fnc初期値(i, False)
            mTxt(i * 2).Text = fnc初期値(i, True)
        Next
    End Sub

    '-- 日付項目（Note=2）の初期値は起動日、品番は文字、他は InitFrom / InitTo --
    Private Function fnc初期値(ByVal i As Integer, ByVal blnTo As Boolean) As String
        With gudt項目Data(i)
            ' Item 16 (品番) keeps its text initial values as they are.
            If i = 16 Then Return If(blnTo, .mstrInitTo, .mstrInitFrom)
            ' Item 2 shows year and month: integer division by 100 drops the last two digits (the
            ' day) of the yyyyMMdd start date before it is formatted as ####/##.
            If .mintNoteFlag = 2 And i = 2 Then Return Format(gintSTART_Date \ 100, "####/##")
            If .mintNoteFlag = 2 Then Return Format(gintSTART_Date, "####/##/##")
            ' Other items show their numeric initial value as plain text.
            Return CStr(If(blnTo, .mlngInitTo, .mlngInitFrom))
        End With
    End Function

    '-- チェックボックス／ラジオボタンのグループ（ボタン 1～6）--
    Private Function fncボックス作成(ByVal udt As udtボックス項目Data, ByVal blnRadio As Boolean, ByVal intGroup As Integer) As ButtonBase()
        ' Index 0 stays Nothing, so the buttons are returned at 1 to 6 to match the definition's
        ' numbering.
        Dim btn(6) As ButtonBase
        Dim gbx As New GroupBox With {.Text = udt.mstrGbxNm, .Location = New Point(udt.mintLocationX, udt.mintLocationY),
                                      .Size = New Size(udt.mintSizeWidth, udt.mintSizeHeight), .Visible = udt.mintFlag <> 0}
        With udt
            Dim blnFlag() As Boolean = {.mblnchkNm1Flag, .mblnchkNm2Flag, .mblnchkNm3Flag, .mblnchkNm4Flag, .mblnchkNm5Flag, .mblnchkNm6Flag}
            Dim blnChk() As Boolean = {.mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk, .mblnchkNm5_Chk, .mblnchkNm6_Chk}
            Dim intX() As Integer = {.mintchkNm1_X, .mintchkNm2_X, .mintchkNm3_X, .mintchkNm4_X, .mintchkNm5_X, .mintchkNm6_X}
            Dim intY() As Integer = {.mintchkNm1_Y, .mintchkNm2_Y, .mintchkNm3_Y, .mintchkNm4_Y, .mintchkNm5_Y, .mintchkNm6_Y}
            Dim strNm() As String = {.mstrchkNm1, .mstrchkNm2, .mstrchkNm3, .mstrchkNm4, .mstrchkNm5, .mstrchkNm6}
            For k As Integer = 1 To 6
                If blnRadio Then
                    ' Checked is set before the handler is attached, so the initial state raises
                    ' no event. For that reason the flag is set directly here for a preset radio
                    ' button.
                    btn(k) = New RadioButton With {.Checked = blnChk(k - 1)}
                    If blnChk(k - 1) Then subRbnFlag_Set(intGroup, k)
                Else
                    btn(k) = New CheckBox With {.Checked = blnChk(k - 1)}
                End If
                btn(k).Text = strNm(k - 1).Trim
                btn(k).Location = New Point(intX(k - 1), intY(k - 1))
                btn(k).AutoSize = True
                btn(k).Visible = blnFlag(k - 1)
                ' Tag holds {group, button number}, which the shared handlers read.
                btn(k).Tag = New Integer() {intGroup, k}
                If blnRadio Then
                    AddHandler CType(btn(k), RadioButton).CheckedChanged, AddressOf Rbn_CheckedChanged
                Else
                    AddHandler CType(btn(k), CheckBox).CheckedChanged, AddressOf Chk_CheckedChanged
                End If
                ' Radio buttons inside one group box are mutually exclusive, so each group box
                ' forms one choice.
                gbx.Controls.Add(btn(k))
            Next
        End With
        Me.Controls.Add(gbx)
        Return btn
    End Function

    Private Sub subRbnFlag_Set(ByVal intGroup As Integer, ByVal k As Integer)
        ' Any group other than 1 writes the second flag.
        If intGroup = 1 Then gintRbnFlag1 = k Else gintRbnFlag2 = k
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Lets the caller run its start-up work once the form is on screen.
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub
#End Region

#Region "ボタン・入力イベント"
    Private Sub Rbn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim rbn As RadioButton = CType(sender, RadioButton)
        ' Switching a choice fires CheckedChanged on both the old and the new button. Only the
        ' newly checked one passes, so the flag and event follow the selection once per change.
        If Not rbn.Checked Then Exit Sub
        Dim intTag() As Integer = CType(rbn.Tag, Integer())
        subRbnFlag_Set(intTag(0), intTag(1))
        If intTag(0) = 1 Then RaiseEvent Frmプリント範囲_Rbn1Chg(intTag(1)) Else RaiseEvent Frmプリント範囲_Rbn2Chg(intTag(1))
    End Sub

    Private Sub Chk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim intTag() As Integer = CType(CType(sender, CheckBox).Tag, Integer())
        ' Unlike the radio handler, this raises the event on both checking and unchecking, passing
        ' only the button number.
        If intTag(0) = 1 Then RaiseEvent Frmプリント範囲_Chk1Chg(intTag(1)) Else RaiseEvent Frmプリント範囲_Chk2chg(intTag(1))
    End Sub

    Private Sub btn店舗選択_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn店舗選択.Click
        ' The shop form keeps its own selection; this form only opens it.
        gFrm店舗選択.ShowDialog(Me)
    End Sub

    Private Sub Txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        Dim n As Integer = CInt(CType(sender, Control).Tag)
        If Not mblnERR_On Then
            ' Shows the hint of the entered box's item; for example, box 8 shows item 4's Memo1.
            CntFP.mcntFPstrMsg = gudt項目Data((n + 1) \ 2).mstrMemo1.Trim
            CntFP.cntsubFP_Disp(5)
        End If
        RaiseEvent Frmプリント範囲_TxtIn(n)
    End Sub

    Private Sub Txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
    End Sub

    Private Sub Txt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim n As Integer = CInt(CType(sender, Control).Tag)
        ' Validation runs before the Lost event, so the caller's handler already sees the updated
        ' mblnERR_On.
        If Not mblnChk_Cancel Then subチェック(n)
        RaiseEvent Frmプリント範囲_Lost(n)
    End Sub

    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Relies on F1 to F12 having consecutive key codes. KeyPreview lets the form see the key
        ' before the focused box, and Handled stops the box acting on it. For example, Shift+F5
        ' gives 5 + 12 = 17.
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            e.Handled = True
            subFkey_Go(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        End If
    End Sub

    Private Sub CntFP_FkeyClick(ByVal intKey As Integer) Handles CntFP.FkeyClick
        subFkey_Go(intKey)
    End Sub
#End Region

#Region "ファンクションキー"
    Public Sub subFkey_Function()
        For i As Integer = 1 To 24
            CntFP.mcntFPintF_FUNC(i) = Fkey(i)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

    Private Sub subFkey_Go(ByVal intKey As Integer)
        ' A key whose Fkey flag is False does nothing, whether pressed or clicked.
        If Not Fkey(intKey) Then Exit Sub
        Select Case intKey
            Case C_中止
                sub中止()
            Case C_担当
                sub担当者変更()
            Case C_終了
                ' The cancel flag is set and left set here, so leaving the current box while
                ' ending does not validate. No check runs before Out.
                mblnChk_Cancel = True
                RaiseEvent Frmプリント範囲_Out(intKey)
            Case Else
                '-- 入力中の項目を確定してから実行 --
                If TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then subチェック(CInt(Me.ActiveControl.Tag))
                RaiseEvent Frmプリント範囲_Out(intKey)
        End Select
    End Sub

    Private Sub sub中止()
        ' The flag is held during the reset, so a box left meanwhile, including focus moves made
        ' by Disp_New_Go handlers, is not validated. It is then cleared for normal input.
        mblnChk_Cancel = True
        sub初期値_Set()
        ' Clearing every error number and mblnERR_On lets Txt_Enter show item hints again.
        ReDim mintErr(20)
        mblnERR_On = False
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        RaiseEvent Frmプリント範囲_Disp_New_Go()
        mblnChk_Cancel = False
    End Sub

    Private Sub sub担当者変更()
        Dim str As String = InputBox("担当者コードを入力してください。", "担当者")
        ' An empty reply, which Cancel also gives, leaves everything unchanged.
        If str = "" Then Exit Sub
        ' Only a numeric code accepted by the person lookup is taken. The level and name are then
        ' read from gobjTanto.
        If IsNumeric(str) AndAlso gobjTanto.fnc担当者_get(CLng(str)) Then
            glngIni担当者 = CLng(str)
            modSK5018.glngIni担当者 = glngIni担当者        '担当Level と揃えて保存する（F1 以外で閉じても）
            gintIni担当Level = gobjTanto.mintLevel
            ' Header slot 8 shows the code zero-padded to five digits; for example, 42 shows as
            ' 00042.
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
            CntFP.mcntFPstrMsg = gobjTanto.mstrNM
        ElseIf gobjCommDB.FncGET_MSG(87, 87) Then
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        CntFP.cntsubFP_Disp(5)
    End Sub
#End Region

#Region "入力チェック"
    '-- 項目（From・To）をチェックし、エラーならメッセージ表示と mblnERR_On --
    Private Sub subチェック(ByVal n As Integer)
        ' n is the box number. Both the From and To boxes of its item are rechecked, whichever box
        ' was left.
        Dim i As Integer = (n + 1) \ 2
        mintErr(i) = fnc項目チェック(i)
        ' The flag covers all items, so an error in another item keeps it True even when this item
        ' passes.
        mblnERR_On = Array.Exists(mintErr, Function(x) x <> 0)
        ' If a nonzero code has no entry in the message master, the line is cleared, but the error
        ' stays recorded in mintErr.
        If mintErr(i) <> 0 AndAlso gobjCommDB.FncGET_MSG(mintErr(i), mintErr(i)) Then
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        Else
            CntFP.mcntFPstrMsg = ""
        End If
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Function fnc項目チェック(ByVal i As Integer) As Integer
        With gudt項目Data(i)
            ' Item 16, and any item whose flag is not 1 (not placed, or free shop selection),
            ' always passes.
            If i = 16 Or .mintFlag <> 1 Then Return 0
            Dim intMsg As Integer = fnc値チェック(i, mTxt(i * 2 - 1).Text)
            ' The To box is checked only when the From box is valid and the item has a To box.
            If intMsg <> 0 Or .mintToTxtFlag <> 1 Then Return intMsg
            intMsg = fnc値チェック(i, mTxt(i * 2).Text)
            ' Both values are compared as numbers after the slashes are removed; for example, From
            ' 120 and To 80 give code 13.
            If intMsg = 0 AndAlso CLng(Replace(mTxt(i * 2 - 1).Text, "/", "")) > CLng(Replace(mTxt(i * 2).Text, "/", "")) Then intMsg = 13
            Return intMsg
        End With
    End Function

    '-- 11:範囲外 12:日付誤り --
    Private Function fnc値チェック(ByVal i As Integer, ByVal strText As String) As Integer
        ' Slashes are removed, so a yyyy/MM/dd entry is handled as its yyyyMMdd digit string.
        Dim str As String = Replace(strText, "/", "")
        With gudt項目Data(i)
            If .mintNoteFlag = 2 Then
                Dim dt As DateTime
                ' Item 2 holds only year and month, so "01" is appended to make a full day for
                ' parsing. Other date items must parse as yyyyMMdd, or the result is 12.
                If Not DateTime.TryParseExact(If(i = 2, str & "01", str), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dt) Then Return 12
            End If
            ' After the date test, every item must be a whole number; a decimal point or
            ' non-numeric text gives 11.
            If Not IsNumeric(str) OrElse str.Contains(".") Then Return 11
            ' The allowed range is the item's initial From/To values, so those values also serve
            ' as the limits.
            If CDec(str) < .mlngInitFrom Or CDec(str) > .mlngInitTo Then Return 11
        End With
        Return 0
    End Function
#End Region

End Class

''' <summary>
''' 集計合計：パラメータ（基本・取得・ソート）からテンダー売上を集計し gudtOutTable_1 へ。
''' ShowDialog で集計を実行し、終われば自ら閉じる。
''' </summary>
Public Class Frm集計合計
    Inherits Form

    Public Structure udtPara基本
        Public intGroup As Integer          'グループ順（-1:グループなし）
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
    End Structure
    Public Structure udtPara取得
        Public blnGetFlag As Boolean
    End Structure
    Public Structure udtParaソート
        Public blnSort_Flag As Boolean
        Public strSort_Name As String
        Public intSort_Type As Integer      '0:昇順 1:降順
    End Structure

    Public gcnnMate As NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gPara基本(40) As udtPara基本
    Public gPara取得(40) As udtPara取得
    Public gPara明細(40) As udtPara取得
    Public gParaソート(10) As udtParaソート
    Public mblnTenpoFree As Boolean
    ''' <summary>
    ''' Shop codes used as the filter list when mblnTenpoFree is True.
    ''' </summary>
    Public mudtTENPO_SET() As Integer
    Public mintTENPO_Free_MAX As Integer
    Public gudtOutTable_1 As New DataTable

    '-- 基本項目：番号 → テンダー売上の列とグループ名 --
    Private Shared ReadOnly mstr基本列 As New Dictionary(Of Integer, String()) From {
        {1, {"URIDATE", "GDATE"}}, {3, {"TENPO", "GTENPO"}}, {22, {"DKUBN", "GDKUBN"}}, {23, {"DATA3", "GDATA3"}}}

    Private mlblMsg As New Label With {.Dock = DockStyle.Top, .Height = 40, .TextAlign = ContentAlignment.MiddleCenter}
    ''' <summary>
    ''' The marquee only animates; no progress value is tracked.
    ''' </summary>
    Private mpbr As New ProgressBar With {.Dock = DockStyle.Top, .Style = ProgressBarStyle.Marquee}

    Public Sub New()
        Me.Text = "集計"
        Me.ClientSize = New Size(360, 70)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(mpbr)
        Me.Controls.Add(mlblMsg)
    End Sub

    Public Sub subPara_new()
        ' Resets all parameters. intGroup is set to -1 so no column is grouped until the caller
        ' asks for it.
        ReDim gPara基本(40), gPara取得(40), gPara明細(40), gParaソート(10)
        For i As Integer = 0 To gPara基本.Length - 1
            gPara基本(i).intGroup = -1
        Next
        mblnTenpoFree = False
        ' An empty shop-code list.
        ReDim mudtTENPO_SET(-1)
        mintTENPO_Free_MAX = 0
    End Sub

    '-- 表示のたびに集計する（Shown は初回の表示にしか起きない）--
    Private Sub Frm集計合計_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        ' Message 37 is shown if the message master has it; otherwise the label keeps its text.
        If gobjCommDB.FncGET_MSG(37, 37) Then mlblMsg.Text = gobjCommDB.mstrMsg_1
        ' BeginInvoke defers the query until this handler returns and the form has finished
        ' showing, so the message and marquee are on screen while it runs.
        Me.BeginInvoke(New MethodInvoker(AddressOf sub集計))
    End Sub

    Private Sub sub集計()
        ' Paints once before the blocking query, since no window messages are processed while it
        ' runs.
        Me.Refresh()
        ' DialogResult is set only after the query returns, so the dialog closes with OK only when
        ' the query succeeds.
        gudtOutTable_1 = fnc集計()
        '-- 結果で閉じる：ウィンドウマネージャーがこの画面をまだ活性にしていないと、Mono は Close を無視する --
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Function fnc集計() As DataTable
        ' Holds group order paired with column and alias, for the columns chosen for grouping.
        Dim lstGroup As New List(Of KeyValuePair(Of Integer, String()))
        ' Every query is limited to the company in gintIni会社.
        Dim strWhere As String = " WHERE KAISYA = @KAISYA"
        Dim cmd As New NpgsqlCommand
        cmd.Parameters.AddWithValue("KAISYA", gintIni会社)

        ' Only entries 1, 3, 22 and 23 of gPara基本 are read here.
        For Each kv As KeyValuePair(Of Integer, String()) In mstr基本列
            With gPara基本(kv.Key)
                If .intGroup >= 0 Then lstGroup.Add(New KeyValuePair(Of Integer, String())(.intGroup, kv.Value))
                ' With free shop selection and a filter on entry 3, the shop list replaces the
                ' From/To range and is passed as one array parameter for = ANY.
                If kv.Key = 3 AndAlso .blnWhereFlag AndAlso mblnTenpoFree Then
                    strWhere &= " AND TENPO = ANY(@F3)"
                    cmd.Parameters.AddWithValue("F3", mudtTENPO_SET)
                ElseIf .blnWhereFlag Then
                    ' Column names come from the fixed table and only the values are parameters;
                    ' for example, entry 22 adds " AND DKUBN BETWEEN @F22 AND @T22".
                    strWhere &= " AND " & kv.Value(0) & " BETWEEN @F" & kv.Key & " AND @T" & kv.Key
                    cmd.Parameters.AddWithValue("F" & kv.Key, .lngFrom)
                    cmd.Parameters.AddWithValue("T" & kv.Key, .lngTo)
                End If
            End With
        Next
        ' Sorting by intGroup sets the column order; for example, intGroup 1 on entry 1 and 0 on
        ' entry 3 gives TENPO, then URIDATE.
        lstGroup.Sort(Function(a, b) a.Key.CompareTo(b.Key))

        Dim lstSelect As New List(Of String)
        Dim lstOrder As New List(Of String)
        For Each kv As KeyValuePair(Of Integer, String()) In lstGroup
            ' Each grouped column is returned under its quoted alias, for example TENPO AS
            ' "GTENPO".
            lstSelect.Add(kv.Value(0) & " AS """ & kv.Value(1) & """")
        Next
        ' GROUP BY uses the raw column names in the same order.
        Dim strGroup As String = String.Join(", ", lstGroup.ConvertAll(Function(kv) kv.Value(0)))
        ' Flag 18 is the only gPara取得 entry read; it adds the quantity and sales sums.
        If gPara取得(18).blnGetFlag Then
            lstSelect.Add("SUM(KOSU) AS ""URI_DKUBN_KOSU""")
            lstSelect.Add("SUM(URKEI) AS ""URI_DKUBN_URKEI""")
        End If
        For Each udt As udtParaソート In gParaソート
            ' Sort names are quoted, so they must match an output alias exactly, such as "GTENPO"
            ' or "URI_DKUBN_URKEI". Requested sorts come before the group columns.
            If udt.blnSort_Flag Then lstOrder.Add("""" & udt.strSort_Name & """" & If(udt.intSort_Type = 1, " DESC", ""))
        Next
        For Each kv As KeyValuePair(Of Integer, String()) In lstGroup
            lstOrder.Add("""" & kv.Value(1) & """")
        Next

        ' With the example above, the text is SELECT TENPO AS "GTENPO", URIDATE AS "GDATE" FROM
        ' TENDER WHERE KAISYA = @KAISYA GROUP BY TENPO, URIDATE ORDER BY "GTENPO", "GDATE".
        cmd.CommandText = "SELECT " & String.Join(", ", lstSelect) & " FROM TENDER" & strWhere
        If strGroup <> "" Then cmd.CommandText &= " GROUP BY " & strGroup
        If lstOrder.Count > 0 Then cmd.CommandText &= " ORDER BY " & String.Join(", ", lstOrder)
        cmd.Connection = gcnnMate

        Dim dtb As New DataTable
        Using da As New NpgsqlDataAdapter(cmd)
            ' Fill opens and closes the connection itself if it is closed; otherwise it uses the
            ' open connection as is.
            da.Fill(dtb)
        End Using
        cmd.Dispose()
        Return dtb
    End Function

End Class

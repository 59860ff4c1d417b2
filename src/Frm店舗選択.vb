''' <summary>
''' 店舗自由選択：店舗Ｍの店舗を一覧し、選んだ店舗を mudtTENPO_SET に持つ（初期は全店選択）
''' </summary>
Public Class Frm店舗選択
    Inherits Form

    Public Structure udtTENPO_SET
        Public blnTSEL As Boolean
        ''' <summary>
        ''' A shop code and whether it is selected. Element i matches list row i.
        ''' </summary>
        Public intCd As Integer
    End Structure

    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As udtTENPO_SET
    Public clbTenpo As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Public btnOK As New Button With {.Text = "ＯＫ", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}

    Public Sub New()
        Me.Text = "店舗選択"
        Me.ClientSize = New Size(300, 400)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = btnOK
        Me.Controls.Add(clbTenpo)
        Me.Controls.Add(btnOK)
    End Sub

    '-- 店舗Ｍから一覧を作り全店選択 --
    Public Sub subTenpo_Set()
        Dim dtb As DataTable = gobjTenpo.fnc店舗_DataTable_Get()
        mintTenpo_Max = dtb.Rows.Count
        ' Each call rebuilds the list and selects every shop, discarding any earlier choice.
        ReDim mudtTENPO_SET(mintTenpo_Max)
        clbTenpo.Items.Clear()
        For i As Integer = 0 To mintTenpo_Max - 1
            mudtTENPO_SET(i).intCd = CInt(dtb.Rows(i).Item("CD"))
            mudtTENPO_SET(i).blnTSEL = True
            ' Row text is the code zero-padded to five digits, two spaces, then the name; for
            ' example, code 12 starts "00012  ".
            clbTenpo.Items.Add(Format(mudtTENPO_SET(i).intCd, "00000") & "  " & CStr(dtb.Rows(i).Item("NM")), True)
        Next
    End Sub

    Private Sub Frm店舗選択_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        '-- Mono の ShowDialog は前回の結果（OK）を残すので、表示のたびに戻す（ウィンドウで閉じたら選択は変えない）--
        If Me.Visible Then Me.DialogResult = DialogResult.None
        ' Ticks are reloaded from mudtTENPO_SET each time the form is shown or hidden, so ticks
        ' made in a dialog that was not confirmed are thrown away.
        For i As Integer = 0 To mintTenpo_Max - 1
            clbTenpo.SetItemChecked(i, mudtTENPO_SET(i).blnTSEL)
        Next
    End Sub

    Private Sub Frm店舗選択_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Only OK copies the ticks back; closing any other way keeps the previous selection.
        If Me.DialogResult <> DialogResult.OK Then Exit Sub
        For i As Integer = 0 To mintTenpo_Max - 1
            mudtTENPO_SET(i).blnTSEL = clbTenpo.GetItemChecked(i)
        Next
    End Sub
End Class

Namespace NnsTextBox
    ''' <summary>
    ''' 入力バイト数（Shift_JIS）を制限するテキストボックス
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox

        Private Shared ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ''' <summary>
        ''' A value of 0 or less means no limit.
        ''' </summary>
        Public MaxByte As Integer

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            If MaxByte > 0 AndAlso Shift_JIS.GetByteCount(Me.Text) > MaxByte Then
                Dim str As String = Me.Text
                Dim intPos As Integer = Me.SelectionStart
                ' Characters are removed one at a time before the caret until the text fits. For
                ' example, with MaxByte 4, typing the 2-byte あ after "abc" gives 5 bytes; あ is
                ' removed, leaving "abc".
                Do While Shift_JIS.GetByteCount(str) > MaxByte
                    '-- 入力した文字（カーソルの前）を削る。カーソルが先頭なら末尾から --
                    If intPos = 0 Then intPos = str.Length
                    intPos -= 1
                    str = str.Remove(intPos, 1)
                Loop
                ' Setting Text re-enters this method. The shortened text is within the limit, so
                ' only that version reaches the base class and the TextChanged handlers.
                Me.Text = str
                Me.SelectionStart = intPos
                ' Skips the base call, so handlers never see the over-limit text.
                Exit Sub
            End If
            MyBase.OnTextChanged(e)
        End Sub
    End Class
End Namespace

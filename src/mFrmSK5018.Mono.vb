''' <summary>
''' Mono の WinForms で .NET と同じく閉じるための補い。.NET は無効（Enabled = False）の画面も Close で閉じ、
''' Load 中に閉じた画面の Shown は起こさない。Mono は無効な画面の閉じる要求を無視し、Load 中に閉じても Shown を起こし、
''' モーダル画面のループ中に閉じた主画面の終了通知を失う。そのため閉じる要求は Shown の処理（条件画面のモーダル表示）を
''' 終えてから行い、閉じる要求の後の Shown は起こさない。
''' </summary>
Partial Class mFrmSK5018

    Private Const WM_CLOSE As Integer = &H10
    Private mblnClose要求 As Boolean
    Private mblnShown中 As Boolean

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_CLOSE AndAlso Not Me.Enabled Then
            If Not mblnClose要求 Then AddHandler Application.Idle, AddressOf subClose_Idle
            mblnClose要求 = True
            Return
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub subClose_Idle(ByVal sender As Object, ByVal e As EventArgs)
        If mblnShown中 Then Return              '画面が消えてもモーダルのループはまだ終わっていないことがある
        RemoveHandler Application.Idle, AddressOf subClose_Idle
        Me.Enabled = True
        Me.Close()
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        If mblnClose要求 Then Return
        mblnShown中 = True
        MyBase.OnShown(e)
        mblnShown中 = False
    End Sub

End Class

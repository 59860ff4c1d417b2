''' <summary>
''' 画面フッター：メッセージ行、プログレスバー、ファンクションキー（1～12 F1～F12、13～24 Shift+F1～F12）
''' </summary>
Public Class CntFP
    Inherits UserControl

    ''' <summary>
    ''' Per-key state indexed 1 to 24: 1–12 are plain F1–F12 and 13–24 are Shift+F1–F12. Index 0 is
    ''' never read. These arrays and the message and progress fields reach the screen only when
    ''' cntsubFP_Disp is called with the matching number.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    ''' <summary>
    ''' Element 0 is the progress maximum and element 1 the current value.
    ''' </summary>
    Public mcntFPintPbar(1) As Integer
    Public btnFkey(24) As Button

    Public Event FkeyClick(ByVal intKey As Integer)

    Private mlblMsg As New Label With {.Location = New Point(8, 4), .Size = New Size(760, 22), .BackColor = Color.White, .BorderStyle = BorderStyle.Fixed3D}
    Private mpbr As New ProgressBar With {.Location = New Point(776, 4), .Size = New Size(200, 22)}

    Public Sub New()
        Me.Dock = DockStyle.Bottom
        Me.Height = 124
        Me.Controls.Add(mlblMsg)
        Me.Controls.Add(mpbr)
        For i As Integer = 1 To 24
            ' Keys sit in two rows of 12, 80 px apart, with an extra 6 px gap after every fourth
            ' key. For example, key 5 gets x = 8 + 4*80 + 1*6 = 334, and key 17 sits under it at y
            ' 76.
            btnFkey(i) = New Button With {.TabStop = False, .Tag = i, .Size = New Size(78, 44),
                .Location = New Point(8 + ((i - 1) Mod 12) * 80 + ((i - 1) Mod 12) \ 4 * 6, If(i <= 12, 30, 76))}
            ' The Tag carries the key number, so a click raises the same number that the keyboard
            ' path uses.
            AddHandler btnFkey(i).Click, Sub(sender As Object, e As EventArgs) RaiseEvent FkeyClick(CInt(CType(sender, Button).Tag))
            Me.Controls.Add(btnFkey(i))
        Next
        mcntFP_Init()
    End Sub

    Public Sub mcntFP_Init()
        ' ReDim discards all earlier names, colours and flags. After this every key is disabled,
        ' and because it has no bottom name it is hidden on the next display.
        ReDim mcntFPintF_FUNC(24), mcntFPstrL_NAME(24), mcntFPstrB_NAME(24), mcntFPcolBColor(24), mcntFPcolFColor(24), mcntFPintPbar(1)
        mcntFPstrMsg = ""
    End Sub

    '-- 1:キー 5:メッセージ 6:プログレスバー --
    Public Sub cntsubFP_Disp(ByVal intNo As Integer)
        Select Case intNo
            Case 1
                For i As Integer = 1 To 24
                    With btnFkey(i)
                        .Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                        ' A key is shown only when it has a bottom-line name; the enabled flag
                        ' alone does not make it visible.
                        .Visible = mcntFPstrB_NAME(i) <> ""
                        .Enabled = mcntFPintF_FUNC(i)
                        .BackColor = mcntFPcolBColor(i)
                        .ForeColor = mcntFPcolFColor(i)
                    End With
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                ' Refresh paints at once, so the message appears even while the caller is busy and
                ' no window messages are processed.
                mlblMsg.Refresh()
            Case 6
                ' Maximum is kept at least 1 and the value is clamped to 0..Maximum. For example,
                ' (0)=0 and (1)=5 give Maximum 1 and Value 1, so the ProgressBar never receives an
                ' out-of-range value.
                mpbr.Maximum = Math.Max(mcntFPintPbar(0), 1)
                mpbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbr.Maximum)
                mpbr.Refresh()
        End Select
    End Sub
End Class

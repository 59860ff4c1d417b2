''' <summary>
''' 画面ヘッダー：0 タイトル、1 名称、2 バージョン、3～8 店舗・端末・担当者、11 プリンター
''' </summary>
Public Class CntHP
    Inherits UserControl

    Public mcntHP_NAME(11) As String
    Private mlbl(11) As Label
    ''' <summary>
    ''' Each row holds x, y and width for labels 0 to 11. A width of 0 (slots 9 and 10) leaves that
    ''' label hidden.
    ''' </summary>
    Private Shared ReadOnly mintPos(,) As Integer = {{10, 8, 420}, {440, 8, 200}, {650, 8, 120}, {10, 48, 70}, {80, 48, 60},
        {150, 48, 70}, {220, 48, 60}, {290, 48, 60}, {350, 48, 60}, {0, 0, 0}, {0, 0, 0}, {430, 48, 340}}

    Public Sub New()
        Me.Dock = DockStyle.Top
        Me.Height = 72
        Me.BackColor = Color.Navy
        For i As Integer = 0 To 11
            ' Only the title label 0 is 34 px tall, to fit its 16 pt bold font; the others are 20
            ' px.
            mlbl(i) = New Label With {.Location = New Point(mintPos(i, 0), mintPos(i, 1)), .AutoSize = False,
                .Size = New Size(mintPos(i, 2), If(i = 0, 34, 20)), .ForeColor = Color.White, .Visible = mintPos(i, 2) > 0}
            Me.Controls.Add(mlbl(i))
        Next
        mlbl(0).Font = New Font(Me.Font.FontFamily, 16, FontStyle.Bold)
    End Sub

    Public Sub mcntHP_Init()
        ' Clears the names only; the labels keep their text until mcntHP_Disp runs.
        ReDim mcntHP_NAME(11)
    End Sub

    Public Sub mcntHP_Disp()
        ' Copies all twelve names, so a slot left as Nothing shows blank.
        For i As Integer = 0 To 11
            mlbl(i).Text = mcntHP_NAME(i)
        Next
    End Sub
End Class

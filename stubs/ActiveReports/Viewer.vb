' Stand-in for the ActiveReports Viewer control: shows a Document's pages (drawn by the same
' PageRenderer as the printer stand-in) with previous/next buttons, a page label and a list of
' bookmarks that jumps to a page.
Namespace DataDynamics.ActiveReports.Viewer

    Public Class Viewer
        Inherits UserControl

        Private ReadOnly _prev As New Button With {.Text = "◀ 前頁", .Width = 80, .Left = 4, .Top = 3}
        Private ReadOnly _next As New Button With {.Text = "次頁 ▶", .Width = 80, .Left = 88, .Top = 3}
        Private ReadOnly _label As New System.Windows.Forms.Label With {.AutoSize = True, .Left = 180, .Top = 8}
        Private ReadOnly _bar As New Panel With {.Dock = DockStyle.Top, .Height = 30}
        Private ReadOnly _marks As New ListBox With {.Dock = DockStyle.Left, .Width = 200, .Visible = False}
        Private ReadOnly _scroll As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = SystemColors.AppWorkspace}
        Private ReadOnly _canvas As New PageCanvas With {.Left = 10, .Top = 10}
        Private ReadOnly _markPages As New List(Of Integer)
        Private _doc As Document
        Private _index As Integer

        Public Sub New()
            _bar.Controls.AddRange(New Control() {_prev, _next, _label})
            _scroll.Controls.Add(_canvas)
            Controls.AddRange(New Control() {_scroll, _marks, _bar})
            AddHandler _prev.Click, Sub() ShowPage(_index - 1)
            AddHandler _next.Click, Sub() ShowPage(_index + 1)
            AddHandler _marks.SelectedIndexChanged,
                Sub()
                    If _marks.SelectedIndex >= 0 Then ShowPage(_markPages(_marks.SelectedIndex) - 1)
                End Sub
            Size = New Size(800, 600)
        End Sub

        Public Property Document As Document
            Get
                Return _doc
            End Get
            Set(ByVal value As Document)
                _doc = value
                _marks.Items.Clear()
                _markPages.Clear()
                If value IsNot Nothing Then
                    ' One entry per distinct text and page.
                    For Each b In value.Bookmarks
                        Dim text = b.Text & "  (" & b.PageNumber & ")"
                        If Not _marks.Items.Contains(text) Then
                            _marks.Items.Add(text)
                            _markPages.Add(b.PageNumber)
                        End If
                    Next
                End If
                _marks.Visible = _marks.Items.Count > 0
                ShowPage(0)
            End Set
        End Property

        Private Sub ShowPage(ByVal index As Integer)
            Dim count = If(_doc Is Nothing, 0, _doc.Pages.Count)
            _index = Math.Max(0, Math.Min(index, count - 1))
            _canvas.Page = If(count = 0, Nothing, _doc.Pages(_index))
            _label.Text = If(count = 0, "0 / 0", (_index + 1) & " / " & count)
            _prev.Enabled = _index > 0
            _next.Enabled = _index < count - 1
        End Sub

        ' Paints one page at screen resolution.
        Private Class PageCanvas
            Inherits Control
            Private _page As Page

            Public Sub New()
                DoubleBuffered = True
            End Sub

            Public Property Page As Page
                Get
                    Return _page
                End Get
                Set(ByVal value As Page)
                    _page = value
                    If value IsNot Nothing Then Size = New Size(CInt(value.Width * PxPerPt), CInt(value.Height * PxPerPt))
                    Invalidate()
                End Set
            End Property

            ''' <summary>
            ''' This stub fixes the scale at 96 pixels per inch, so every page shows at 100 percent
            ''' with no zoom. The ActiveReports Viewer lets both the user and code change its zoom.
            ''' </summary>
            Private Const PxPerPt As Single = 96.0F / 72.0F

            Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
                If _page IsNot Nothing Then PageRenderer.Draw(e.Graphics, _page, PxPerPt)
            End Sub
        End Class
    End Class

End Namespace

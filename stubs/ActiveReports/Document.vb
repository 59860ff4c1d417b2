' Stand-in for the ActiveReports document model (the laid-out pages of a run report) and
' the one page renderer shared by the Viewer and the printer stand-in. Units are points.
Namespace DataDynamics.ActiveReports

    Public Enum PageItemKind
        Text
        Line
        Fill
    End Enum

    ' One thing drawn on a page: a text box, a line (X,Y)-(X2,Y2) or a filled rectangle.
    Public Class PageItem
        Public Kind As PageItemKind
        Public X As Single
        Public Y As Single
        Public Width As Single
        Public Height As Single
        Public X2 As Single
        Public Y2 As Single
        Public Text As String = ""
        Public Alignment As TextAlignment
        Public FontSize As Single = 9
        Public Bold As Boolean
        Public Color As Color = Color.Black
        Public LineWeight As Single = 1
        ' PageNumber/PageCount items get their text once the page count is known.
        Friend PageField As SummaryType
        Friend PageFormat As String
    End Class

    Public Class Page
        Public Property Width As Single
        Public Property Height As Single
        Public ReadOnly Property Items As New List(Of PageItem)
    End Class

    Public Class Bookmark
        Public Property Text As String
        ' 1-based page number.
        Public Property PageNumber As Integer
    End Class

    Public Class Document
        Public ReadOnly Property Pages As New List(Of Page)
        Public ReadOnly Property Bookmarks As New List(Of Bookmark)

        ' Sends the pages to the printer stand-in (PNG files, see PngPrinter).
        Public Sub Print(ByVal printerName As String)
            PngPrinter.Print(Me, printerName)
        End Sub
    End Class

    ' Draws a Page with System.Drawing; used by the Viewer and the printer stand-in.
    Public Module PageRenderer
        Public Const FontName As String = "IPAGothic"

        ' scale = device pixels per point.
        Public Sub Draw(ByVal g As Graphics, ByVal page As Page, ByVal scale As Single)
            Dim saved = g.Save()
            g.PageUnit = GraphicsUnit.Pixel
            g.FillRectangle(Brushes.White, 0, 0, page.Width * scale, page.Height * scale)
            g.ScaleTransform(scale, scale)
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            For Each it As PageItem In page.Items
                Select Case it.Kind
                    Case PageItemKind.Fill
                        Using b As New SolidBrush(it.Color)
                            g.FillRectangle(b, it.X, it.Y, it.Width, it.Height)
                        End Using
                    Case PageItemKind.Line
                        Using p As New Pen(it.Color, it.LineWeight)
                            g.DrawLine(p, it.X, it.Y, it.X2, it.Y2)
                        End Using
                    Case PageItemKind.Text
                        If it.Text = "" Then Continue For
                        ' With the point-to-pixel transform in place, a "pixel" font size is a point size.
                        Using f As New Font(FontName, it.FontSize, If(it.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel),
                              sf As New StringFormat(StringFormatFlags.NoWrap),
                              b As New SolidBrush(it.Color)
                            sf.Alignment = If(it.Alignment = TextAlignment.Right, StringAlignment.Far,
                                           If(it.Alignment = TextAlignment.Center, StringAlignment.Center, StringAlignment.Near))
                            sf.LineAlignment = StringAlignment.Center
                            g.DrawString(it.Text, f, b, New RectangleF(it.X, it.Y, it.Width, it.Height), sf)
                        End Using
                End Select
            Next
            g.Restore(saved)
        End Sub
    End Module

End Namespace

' Stand-in for the ActiveReports PDF export: writes the Document's pages as a plain PDF 1.4 file.
' Text uses the non-embedded standard Japanese font HeiseiKakuGo-W5 (Type0 / CIDFontType0,
' Adobe-Japan1, UniJIS-UCS2-HW-H) with a ToUnicode CMap so the text can be extracted again.
Namespace DataDynamics.ActiveReports.Export.Pdf

    Public Class PdfExport

        Public Sub Export(ByVal doc As Document, ByVal filePath As String)
            Dim objs As New List(Of String)       ' body of object n is objs(n - 1)
            objs.Add("<< /Type /Catalog /Pages 2 0 R >>")
            objs.Add("")                            ' 2: page tree, filled in below
            objs.Add("<< /Type /Font /Subtype /Type0 /BaseFont /HeiseiKakuGo-W5-UniJIS-UCS2-HW-H /Encoding /UniJIS-UCS2-HW-H " &
                     "/DescendantFonts [4 0 R] /ToUnicode 6 0 R >>")
            objs.Add("<< /Type /Font /Subtype /CIDFontType0 /BaseFont /HeiseiKakuGo-W5 " &
                     "/CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 2 >> " &
                     "/FontDescriptor 5 0 R /DW 1000 /W [1 95 500 231 389 500 8719 8719 500] >>")
            objs.Add("<< /Type /FontDescriptor /FontName /HeiseiKakuGo-W5 /Flags 4 /FontBBox [-92 -250 1010 922] " &
                     "/ItalicAngle 0 /Ascent 752 /Descent -221 /CapHeight 737 /StemV 114 >>")
            objs.Add(StreamObj(ToUnicodeCMap()))
            Dim kids As New List(Of String)
            For Each pg As Page In doc.Pages
                objs.Add(StreamObj(PageContent(pg)))
                objs.Add(String.Format(CultureInfo.InvariantCulture,
                    "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0} {1}] /Resources << /Font << /F1 3 0 R >> >> /Contents {2} 0 R >>",
                    N(pg.Width), N(pg.Height), objs.Count))
                kids.Add(objs.Count & " 0 R")
            Next
            objs(1) = "<< /Type /Pages /Kids [" & String.Join(" ", kids) & "] /Count " & kids.Count & " >>"

            ' Everything written is ASCII, so character counts are byte offsets.
            Dim sb As New StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            For i = 0 To objs.Count - 1
                offsets.Add(sb.Length)
                sb.Append(i + 1).Append(" 0 obj" & vbLf).Append(objs(i)).Append(vbLf & "endobj" & vbLf)
            Next
            Dim xref = sb.Length
            sb.Append("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In offsets
                sb.Append(o.ToString("0000000000")).Append(" 00000 n " & vbLf)
            Next
            sb.Append("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf)
            sb.Append("startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            File.WriteAllBytes(filePath, Encoding.ASCII.GetBytes(sb.ToString()))
        End Sub

        Private Shared Function StreamObj(ByVal data As String) As String
            Return "<< /Length " & data.Length & " >>" & vbLf & "stream" & vbLf & data & vbLf & "endstream"
        End Function

        Private Shared Function N(ByVal v As Single) As String
            Return Math.Round(v, 2).ToString("0.##", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function IsHalfWidth(ByVal ch As Char) As Boolean
            Return AscW(ch) < &H7F OrElse (AscW(ch) >= &HFF61 AndAlso AscW(ch) <= &HFF9F)
        End Function

        Private Shared Function PageContent(ByVal pg As Page) As String
            Dim sb As New StringBuilder
            Dim h = pg.Height
            For Each it As PageItem In pg.Items
                Select Case it.Kind
                    Case PageItemKind.Fill
                        sb.AppendFormat("{0} {1} {2} rg {3} {4} {5} {6} re f" & vbLf, Rgb(it.Color.R), Rgb(it.Color.G), Rgb(it.Color.B),
                                        N(it.X), N(h - it.Y - it.Height), N(it.Width), N(it.Height))
                    Case PageItemKind.Line
                        sb.AppendFormat("{0} {1} {2} RG {3} w {4} {5} m {6} {7} l S" & vbLf, Rgb(it.Color.R), Rgb(it.Color.G), Rgb(it.Color.B),
                                        N(it.LineWeight), N(it.X), N(h - it.Y), N(it.X2), N(h - it.Y2))
                    Case PageItemKind.Text
                        If it.Text = "" Then Continue For
                        ' Spaces become TJ position adjustments, not glyphs (a viewer without the
                        ' font may show the space CID as a box).
                        Dim tj As New StringBuilder("[<")
                        Dim em As Single = 0
                        For Each ch In it.Text
                            ' Widths here are fixed at half an em for half-width characters and
                            ' one em for the rest, and these widths place right-aligned and
                            ' centred text. The ActiveReports exporter lays text out with the
                            ' font's own metrics, so text positions in this stub's PDF can differ
                            ' from it.
                            If Char.IsSurrogate(ch) OrElse AscW(ch) < 32 Then ch = "?"c
                            Dim w = If(IsHalfWidth(ch), 0.5F, 1.0F)
                            If ch = " "c OrElse ch = ChrW(&H3000) Then
                                tj.Append("> ").Append(CInt(w * -1000)).Append(" <")
                            Else
                                tj.Append(AscW(ch).ToString("X4"))
                            End If
                            em += w
                        Next
                        tj.Append(">]")
                        Dim tw = em * it.FontSize
                        Dim x = it.X + 1
                        If it.Alignment = TextAlignment.Right Then x = it.X + it.Width - tw - 1
                        If it.Alignment = TextAlignment.Center Then x = it.X + (it.Width - tw) / 2
                        ' Vertically centred in the box like the System.Drawing renderer; 0.88 em is the ascent.
                        Dim baseline = it.Y + (it.Height - it.FontSize) / 2 + it.FontSize * 0.88F
                        Dim c = it.Color
                        sb.AppendFormat("BT {0} {1} {2} rg {0} {1} {2} RG /F1 {3} Tf {4} Tr {5} w 1 0 0 1 {6} {7} Tm {8} TJ ET" & vbLf,
                                        Rgb(c.R), Rgb(c.G), Rgb(c.B), N(it.FontSize), If(it.Bold, 2, 0), N(it.FontSize * 0.04F),
                                        N(x), N(h - baseline), tj)
                End Select
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Rgb(ByVal v As Byte) As String
            Return (v / 255.0).ToString("0.###", CultureInfo.InvariantCulture)
        End Function

        ' Character codes are UCS-2 values, so the ToUnicode map is the identity (surrogates left out).
        Private Shared Function ToUnicodeCMap() As String
            Dim sb As New StringBuilder
            sb.Append("/CIDInit /ProcSet findresource begin" & vbLf & "12 dict begin" & vbLf & "begincmap" & vbLf)
            sb.Append("/CIDSystemInfo << /Registry (Adobe) /Ordering (UCS) /Supplement 0 >> def" & vbLf)
            sb.Append("/CMapName /Adobe-Identity-UCS def" & vbLf & "/CMapType 2 def" & vbLf)
            sb.Append("1 begincodespacerange" & vbLf & "<0000> <FFFF>" & vbLf & "endcodespacerange" & vbLf)
            Dim rows As New List(Of String)
            For hi = 0 To 255
                If hi >= &HD8 AndAlso hi <= &HDF Then Continue For
                rows.Add(String.Format("<{0:X2}00> <{0:X2}FF> <{0:X2}00>", hi))
            Next
            For i = 0 To rows.Count - 1 Step 100
                Dim part = rows.Skip(i).Take(100).ToList()
                sb.Append(part.Count & " beginbfrange" & vbLf & String.Join(vbLf, part) & vbLf & "endbfrange" & vbLf)
            Next
            sb.Append("endcmap" & vbLf & "CMapName currentdict /CMap defineresource pop" & vbLf & "end" & vbLf & "end")
            Return sb.ToString()
        End Function
    End Class

End Namespace

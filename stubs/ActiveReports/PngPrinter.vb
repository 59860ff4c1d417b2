' Stand-in for a printer: Document.Print hands the pages here, and each print job becomes a
' new folder of PNG pages (plus job.txt) under %SK5018_PRINTER_DIR%, or PRINTER beside the
' program when that variable is not set.
Namespace DataDynamics.ActiveReports

    Public Class PngPrinter
        Public Const DirVariable As String = "SK5018_PRINTER_DIR"
        Public Const Dpi As Integer = 150

        ' Returns the job folder.
        Public Shared Function Print(ByVal doc As Document, ByVal printerName As String) As String
            Dim root = Environment.GetEnvironmentVariable(DirVariable)
            If String.IsNullOrEmpty(root) Then root = Path.Combine(System.Windows.Forms.Application.StartupPath, "PRINTER")
            Dim name = If(String.IsNullOrEmpty(printerName), "default", printerName)
            Dim safe = name
            For Each c In Path.GetInvalidFileNameChars()
                safe = safe.Replace(c, "_"c)
            Next
            Dim stamp = DateTime.Now.ToString("yyyyMMddHHmmss")
            Dim n = 1
            Dim dir As String
            Do
                dir = Path.Combine(root, safe & "_" & stamp & "_" & n)
                n += 1
            Loop While Directory.Exists(dir)
            Directory.CreateDirectory(dir)

            Dim scale As Single = Dpi / 72.0F
            For i = 0 To doc.Pages.Count - 1
                Dim pg = doc.Pages(i)
                Using bmp As New Bitmap(CInt(Math.Ceiling(pg.Width * scale)), CInt(Math.Ceiling(pg.Height * scale)))
                    bmp.SetResolution(Dpi, Dpi)
                    Using g = Graphics.FromImage(bmp)
                        PageRenderer.Draw(g, pg, scale)
                    End Using
                    bmp.Save(Path.Combine(dir, String.Format("page{0:000}.png", i + 1)), Imaging.ImageFormat.Png)
                End Using
            Next
            File.WriteAllText(Path.Combine(dir, "job.txt"),
                "printer=" & name & vbCrLf & "pages=" & doc.Pages.Count & vbCrLf &
                "time=" & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf)
            Return dir
        End Function
    End Class

End Namespace

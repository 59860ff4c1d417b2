''' <summary>Job Shift+F5 設定: the report's printer.</summary>
Public Class SettingsTests

    <Fact>
    Public Sub ThePrinterChosenIsKeptUsedByF6AndShownOnTheNextStart()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "sk5018-printer2")
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Environment.SetEnvironmentVariable("SK5018_PRINTER_DIR", dir)
        ' Deleted so that the program starts with a fresh definition and no printer. It is deleted
        ' again at the end.
        File.Delete(ProgramRun.DefinitionFile)
        Dim seen As New List(Of String)
        ' Cancelling with OTHER typed must keep nothing, so the first header entry 11 read is
        ' Nothing. Only OK stores LBP-2F.
        Call New ProgramRun().Key(17).OnDialog(Of FrmSK5018_設定)(
            Sub(d)
                d.cboPrinter.Text = "OTHER"
                d.btnCancel.PerformClick()
            End Sub).OnScreen(Sub(f) seen.Add(f.CntHP.mcntHP_NAME(11))).Key(17).OnDialog(Of FrmSK5018_設定)(
            Sub(d)
                d.cboPrinter.Text = "LBP-2F"
                d.btnOK.PerformClick()
            End Sub).OnScreen(
            Sub(f)
                seen.Add(f.CntHP.mcntHP_NAME(11))
                f.txt日付From.Text = "2026/12/01"
            End Sub).Key(6).Key(1).Run()
        ' A second start reads the printer back from the saved definition.
        Call New ProgramRun().OnScreen(Sub(f) seen.Add(f.CntHP.mcntHP_NAME(11))).Key(1).Run()

        Assert.Equal({Nothing, "LBP-2F", "LBP-2F"}, seen)
        ' The F6 job folder is named after the chosen printer.
        Assert.StartsWith("LBP-2F_", Path.GetFileName(Directory.GetDirectories(dir).Single()))
        File.Delete(ProgramRun.DefinitionFile)
    End Sub

End Class

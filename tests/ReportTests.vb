''' <summary>The report: jobs F5 表示, F6 即印字, F7 ＰＤＦ.</summary>
Public Class ReportTests

    <Fact>
    Public Sub F5ShowsEachStoreOnItsOwnPageWithSubtotalsAndTheGrandTotal()
        ' Filled inside the preview dialog's step. Close lets the queue move on to key 1, which
        ' ends the program, so Run returns only after this is set.
        Dim pages As List(Of String) = Nothing
        ' The steps run in queue order: type the date, press F5, wait for the mFrmRptPrint
        ' preview, read its pages, then key 1. Run throws if any step is left over.
        Call New ProgramRun().OnScreen(Sub(f) f.txt日付From.Text = "2026/12/01").Key(5).OnDialog(Of mFrmRptPrint)(
            Sub(p)
                pages = ProgramRun.PageTexts(p.Viewer1.Document)
                p.Close()
            End Sub).Key(1).Run()

        ' There is one page per store. Each page text is its non-empty items joined by "|", so the
        ' runs of "|" below must match items that sit next to each other.
        Assert.Equal(2, pages.Count)
        For Each text As String In {"ﾃ ﾝ ﾀﾞ ｰ 種 別 日 報", "店舗コード:", "自由選択", "日付:", "2026/12/01", "クレジット", "商品券", "ギフトカード", "電子マネー"}
            Assert.All(pages, Sub(p) Assert.Contains(text, p))
        Next
        Assert.Contains("本店|", pages(0))
        Assert.Contains("|1|12|ＶＩＳＡ|58,000|1|3|百貨店共通券|15,000|1|2|自社ギフト|6,000|1|7|交通系|4,900|", pages(0))
        Assert.Contains("|8,500|11|6,000|2|16,000|4|82,000|18|店舗計", pages(0))
        Assert.DoesNotContain("駅前店", pages(0))
        Assert.Contains("駅前店|", pages(1))
        ' The grand total is the sum of the store totals: 82,000 + 39,000 = 121,000 and 18 + 9 =
        ' 27. It follows the last store's 店舗計 on the last page.
        Assert.Contains("|5,600|8|0|0|0|0|39,000|9|店舗計|14,100|19|6,000|2|16,000|4|121,000|27|合計", pages(1))
    End Sub

    <Fact>
    Public Sub F6PutsThePagesIntoThePrintersFolder()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "sk5018-printer")
        ' Removed first so that Single() below sees only this run's job folder.
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Environment.SetEnvironmentVariable("SK5018_PRINTER_DIR", dir)
        Dim seq As Integer
        ' The sequence number is read on the condition screen after F6 returns, so it holds the
        ' value the print left.
        Call New ProgramRun().OnScreen(Sub(f) f.txt日付From.Text = "2026/12/01").Key(6).OnScreen(Sub(f) seq = gobjCommDB.mintPrintSEQ_999).Key(1).Run()
        Dim job As String = Directory.GetDirectories(dir).Single()
        ' The job folder is named after the printer and an underscore. With no printer chosen, the
        ' expected name starts with "default".
        Assert.StartsWith("default_", Path.GetFileName(job))
        Assert.Equal({"page001.png", "page002.png"}, Directory.GetFiles(job, "*.png").Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x))
        Assert.Equal(1, seq)
    End Sub

    <Fact>
    Public Sub F7WritesAPdfWhoseTextReadsBack()
        Dim pdf As String = Path.Combine(Path.GetTempPath(), "sk5018-report.pdf")
        ' Removed so that the assertions read only the file this run writes.
        File.Delete(pdf)
        Dim footer As String = ""
        ' The first F7 is cancelled in the save dialog and the footer is read then. The second F7
        ' saves to the path.
        Call New ProgramRun().OnScreen(Sub(f) f.txt日付From.Text = "2026/12/01").Key(7).SaveAs(Nothing).OnScreen(Sub(f) footer = f.CntFP.mcntFPstrMsg).
            Key(7).SaveAs(pdf).Key(1).Run()
        Assert.Equal(ProgramRun.Message(21), footer)
        Dim text As String = ConditionScreenTests.PdfText(pdf)
        For Each s As String In {"自由選択", "本店", "駅前店", "ＶＩＳＡ", "58,000", "店舗計", "121,000"}
            Assert.Contains(s, text)
        Next
        ' The PGM-ID line is expected once, with the version and the SEQ number set apart by
        ' whitespace.
        Assert.Matches("PGM-ID\s+SK5018\s+Ver 1\.0\.0\s+SEQ\s+\d+\n", text)         'the version once, clear of SEQ
    End Sub

End Class

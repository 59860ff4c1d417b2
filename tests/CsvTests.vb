''' <summary>Aggregation and job F8 ＣＳＶ.</summary>
Public Class CsvTests

    ''' <summary>
    ''' Both the CSV and Common.xml are read as Shift_JIS.
    ''' </summary>
    Private Shared ReadOnly Sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    <Fact>
    Public Sub F8WritesOneLinePerStoreAndRowWithTheFourTenderKinds()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "sk5018-csv")
        Directory.CreateDirectory(dir)
        Dim csv As String = Path.Combine(dir, "tender.csv")
        ' Deleted first so the assertion cannot pass on a file from an earlier run.
        File.Delete(csv)
        Dim footer As String = ""
        Call New ProgramRun().OnScreen(Sub(f) f.txt日付From.Text = "2026/12/01").Key(8).SaveAs(csv).
            OnScreen(Sub(f) footer = f.CntFP.mcntFPstrMsg).Key(1).Run()

        ' Title, blank line and header come first, then one line per store and row number. Each
        ' tender kind has four columns (row, name, count, amount), left empty where the store has
        ' fewer rows of that kind. Every data line ends with a comma. Store 1 has three credit
        ' rows, so it gets three lines.
        Assert.Equal({"ﾃﾝﾀﾞｰ種別日報(SK5018)", "",
                      "店舗,店舗名称,,クレジット,売上回数,売上金額,,商品券,売上回数,売上金額,,ギフトカード,売上回数,売上金額,,電子マネー,売上回数,売上金額",
                      "1,本店,1,ＶＩＳＡ,12,58000,1,百貨店共通券,3,15000,1,自社ギフト,2,6000,1,交通系,7,4900,",
                      "1,本店,2,ＪＣＢ,5,21000,9," & ProgramRun.Message(87) & ",1,1000,,,,,2,流通系,4,3600,",
                      "1,本店,3,ＭＡＳＴＥＲ,1,3000,,,,,,,,,,,,,",
                      "2,駅前店,1,ＶＩＳＡ,3,9000,,,,,,,,,1,交通系,8,5600,",
                      "2,駅前店,2,ＪＣＢ,6,30000,,,,,,,,,,,,,"}, File.ReadAllLines(csv, Sjis))
        ' After a successful save the footer shows message 27, and the folder, not the file path,
        ' is stored as XmlCSV_WRITE_PATHLast.
        Assert.Equal(ProgramRun.Message(27), footer)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & dir & "</XmlCSV_WRITE_PATHLast>", File.ReadAllText(Path.Combine(ProgramRun.Folder, "INI", "Common.xml"), Sjis))
    End Sub

    <Fact>
    Public Sub NoSalesCancelAndAWrongExtensionWriteNoFile()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "sk5018-csv2")
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        Dim footers As New List(Of String)
        Dim run As New ProgramRun()
        ' The first F8 yields only message 15 in run.Messages. Cancelling the save dialog leaves
        ' footer message 21, and a .txt name leaves message 22. The folder, emptied at the start,
        ' must still hold no file.
        run.OnScreen(Sub(f) f.txt日付From.Text = "2026/12/03").Key(8).                'cash sales only: no tender of kinds 2-5
            OnScreen(Sub(f) f.txt日付From.Text = "2026/12/01").Key(8).SaveAs(Nothing).OnScreen(Sub(f) footers.Add(f.CntFP.mcntFPstrMsg)).
            Key(8).SaveAs(Path.Combine(dir, "tender.txt")).OnScreen(Sub(f) footers.Add(f.CntFP.mcntFPstrMsg)).Key(1).Run()
        Assert.Equal({ProgramRun.Message(15)}, run.Messages)
        Assert.Equal({ProgramRun.Message(21), ProgramRun.Message(22)}, footers)
        Assert.Empty(Directory.GetFiles(dir))
    End Sub

End Class

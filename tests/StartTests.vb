''' <summary>The program starts.</summary>
Public Class StartTests

    <Fact>
    Public Sub StartOpensTheConditionScreenFromTheScreenDefinition()
        ' Without the file, this start must write the definition, which the last assertion checks.
        File.Delete(ProgramRun.DefinitionFile)
        Dim title As String = "", header() As String = Nothing, keys As String = "", items As String = ""
        Call New ProgramRun().OnScreen(
            Sub(f)
                title = f.Text
                header = CType(f.CntHP.mcntHP_NAME.Clone(), String())
                ' Only keys that are both visible and enabled count. Line breaks in the captions
                ' become spaces, giving entries such as "F5 表示".
                keys = String.Join(",", Enumerable.Range(1, 24).Where(Function(i) f.CntFP.btnFkey(i).Visible AndAlso f.CntFP.btnFkey(i).Enabled).
                                       Select(Function(i) f.CntFP.btnFkey(i).Text.Replace(vbCrLf, " ")))
                ' Each control yields True only when it is placed on a parent and enabled.
                items = String.Join(",", New Control() {f.btn店舗選択, f.txt店舗From, f.txt日付From, f.txt日付To, f.txt年月From}.
                                       Select(Function(c) c.Parent IsNot Nothing AndAlso c.Enabled))
            End Sub).Key(1).Run()

        Assert.Equal("SK5018ﾃﾝﾀﾞｰ種別日報", title)
        Assert.Equal({"ﾃ ﾝ ﾀﾞ ｰ 種 別 日 報", "テンダー種別日報", "Ver 1.0.0", "店舗番号:", "1", "端末番号:", "1", "担当者:", "00001"}, header.Take(9))
        Assert.Equal("F1 終了,F3 中止,F5 表示,F6 即印字,F7 ＰＤＦ,F8 ＣＳＶ,F1  担当者,F5  設定", keys)
        Assert.Equal("True,False,True,False,False", items)      'store: free selection; date: one box
        Assert.True(File.Exists(ProgramRun.DefinitionFile))
    End Sub

    <Fact>
    Public Sub AnEditedScreenDefinitionChangesTheScreenAndAnUnreadableOneEndsTheProgram()
        ' Definition first makes the file through a plain run if it is missing, then edits it in
        ' Shift_JIS. The changed store entry is expected to drop the select button and show the
        ' full store range.
        ProgramRun.Definition(Function(x) x.Replace("店舗コード*:    ,0010", "店舗コード*:    ,0001"))
        Dim shown As String = ""
        Call New ProgramRun().OnScreen(Sub(f) shown = f.txt店舗From.Text & "-" & f.txt店舗To.Text & ":" & (f.btn店舗選択.Parent Is Nothing)).Key(1).Run()
        Assert.Equal("0-99999:True", shown)

        ' The XML is cut off. The program is expected to show message 90 and end by itself, so
        ' this run queues no steps.
        File.WriteAllText(ProgramRun.DefinitionFile, "<XmlData><Xml名称>")
        Dim run As New ProgramRun()
        run.Run()                                               'no key: the program closes by itself
        Assert.Equal({ProgramRun.Message(90)}, run.Messages)
        File.Delete(ProgramRun.DefinitionFile)
    End Sub

    '-- as a user runs it: with the database out of reach, the program's own message, then it ends --
    <Fact>
    Public Sub WithoutTheDatabaseTheProgramSaysSoAndEnds()
        Dim ini As String = Path.Combine(ProgramRun.Folder, "INI", "Common.xml")
        Dim sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        ' Port 1 in a copy of the shipped settings puts the database out of reach.
        File.WriteAllText(ini, File.ReadAllText(Path.Combine(ProgramRun.Folder, "Common.orig.xml"), sjis).Replace("Port=55432", "Port=1"), sjis)
        ' The program runs as its own process under mono, so what is checked is a real exit.
        Using p As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", "SK5018.exe") With {.WorkingDirectory = ProgramRun.Folder, .UseShellExecute = False})
            ' xdotool waits for a visible window titled exactly SK5018, activates it and presses
            ' Return.
            Using ok As Diagnostics.Process = Diagnostics.Process.Start("xdotool", "search --sync --onlyvisible --name ""^SK5018$"" windowactivate --sync %1 key --window 0 Return")
                Dim answered As Boolean = ok.WaitForExit(30000)
                ' Killed so that a message box that never appeared does not leave xdotool waiting.
                If Not answered Then ok.Kill()
                Assert.True(answered)                                'the message box was there and was answered
            End Using
            Assert.True(p.WaitForExit(30000))
        End Using
        ' Puts the shipped settings back for the tests that follow.
        File.Copy(Path.Combine(ProgramRun.Folder, "Common.orig.xml"), ini, True)
    End Sub

End Class

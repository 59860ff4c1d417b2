''' <summary>The condition screen's own jobs.</summary>
Public Class ConditionScreenTests

    ''' <summary>
    ''' Joins the footer message with "[ERR]" when the form's error flag is set, so one string in an
    ''' expected list records both the text and the error state. An empty string means no message
    ''' and no error.
    ''' </summary>
    Private Shared Function Footer(ByVal f As Frmプリント範囲) As String
        Return f.CntFP.mcntFPstrMsg & If(f.mblnERR_On, "[ERR]", "")
    End Function

    <Fact>
    Public Sub EntryChecksStopTheRunUntilTheEntryIsRight()
        ' The definition is edited before the run, so the entry ending in 0010 becomes 0001. The
        ' test deletes the definition file when it finishes.
        ProgramRun.Definition(Function(x) x.Replace("店舗コード*:    ,0010", "店舗コード*:    ,0001"))
        Dim seen As New List(Of String)
        ' Each call makes the box active, sets its text and then moves focus away, so the box's
        ' leave check runs. Exactly one footer string is added to seen per call.
        Dim enter = Sub(f As Frmプリント範囲, t As TextBox, text As String)
                        f.ActiveControl = t
                        t.Text = text
                        f.ActiveControl = f.CntFP.btnFkey(5)       'leaves the box
                        seen.Add(Footer(f))
                    End Sub
        Call New ProgramRun().OnScreen(
            Sub(f)
                f.ActiveControl = f.txt日付From
                seen.Add(Footer(f))                                 'guide text
                ' The expected second entry is today's date in yyyy/MM/dd form. So the box opens
                ' holding that full ten-character date, and inserting two characters at position 8
                ' leaves it unchanged.
                f.txt日付From.SelectionStart = 8
                f.txt日付From.SelectedText = "05"                   'typed into a full box: refused, not cut from its end
                seen.Add(f.txt日付From.Text)
                ' 2026/02/30 is expected to give message 12 with the error flag. The valid
                ' 2026/12/01 that follows clears both, recorded as an empty string.
                enter(f, f.txt日付From, "2026/02/30")
                enter(f, f.txt日付From, "2026/12/01")
                ' -1 gives message 11 with the flag and 5 clears it. A To value of 3 against the
                ' From value of 5 then gives message 13 with the flag.
                enter(f, f.txt店舗From, "-1")
                enter(f, f.txt店舗From, "5")
                enter(f, f.txt店舗To, "3")
            End Sub).Key(5).OnScreen(
            Sub(f)
                ' After F5 with that store pair still in place, the footer is expected to hold
                ' message 17 with the flag. Entering 99999 clears it. The second F5, with the
                ' three chk1 boxes unticked, leaves message 17 without the flag.
                seen.Add(Footer(f))
                enter(f, f.txt店舗To, "99999")
                f.chk1_1.Checked = False : f.chk1_2.Checked = False : f.chk1_3.Checked = False
            End Sub).Key(5).OnScreen(Sub(f) seen.Add(Footer(f))).Key(1).Run()

        Dim m = Function(n As Integer) ProgramRun.Message(n)
        ' Ten entries in call order: the focus guide, the date text, five enter calls, the footer
        ' after the first F5, the 99999 entry and the footer after the second F5.
        Assert.Equal({"日付を設定してください。", Format(Now, "yyyy/MM/dd"), m(12) & "[ERR]", "", m(11) & "[ERR]", "", m(13) & "[ERR]", m(17) & "[ERR]", "", m(17)}, seen)
        File.Delete(ProgramRun.DefinitionFile)
    End Sub

    <Fact>
    Public Sub F3PutsTheEntriesBackAndClearsTheError()
        Dim seen As String = "", newGo As Integer = 0
        Call New ProgramRun().OnScreen(
            Sub(f)
                ' Counts Frmprint-range Disp_New_Go events as they are raised; exactly one is
                ' expected from the single F3.
                AddHandler f.Frmプリント範囲_Disp_New_Go, Sub() newGo += 1
                f.ActiveControl = f.txt日付From
                ' An impossible date is typed, and focus moves to the store button before F3.
                ' Afterwards seen must equal today's date alone, so F3 restores the date and
                ' leaves an empty footer with the error flag off.
                f.txt日付From.Text = "2026/99/99"
                f.ActiveControl = f.btn店舗選択
                PressKey(f, Keys.F3)
            End Sub).OnScreen(Sub(f) seen = f.txt日付From.Text & Footer(f)).Key(1).Run()
        Assert.Equal(Format(Now, "yyyy/MM/dd"), seen)
        Assert.Equal(1, newGo)
    End Sub

    <Fact>
    Public Sub OperatorChangeIsCheckedInTheStaffMasterAndKeptForTheNextStart()
        Dim seen As New List(Of String)
        ' Shift+F1 asks for an operator code. 77 is expected to leave header item 8 at 00001 with
        ' message 87. 25, given after Key(13), shows 00025, a name in the footer and level 3.
        Call New ProgramRun().OnScreen(Sub(f) PressKey(f, Keys.F1 Or Keys.Shift)).Answer("77").OnScreen(Sub(f) seen.Add(f.CntHP.mcntHP_NAME(8) & " " & f.CntFP.mcntFPstrMsg)).
            Key(13).Answer("25").OnScreen(Sub(f) seen.Add(f.CntHP.mcntHP_NAME(8) & " " & f.CntFP.mcntFPstrMsg & " " & gintIni担当Level)).Key(1).Run()
        ' The keepSettings run opens with 00025 and level 3. Its change to code 1 is kept although
        ' the form is closed by its window, as the last run shows 00001 with level 9.
        Call New ProgramRun(keepSettings:=True).OnScreen(Sub(f) seen.Add(f.CntHP.mcntHP_NAME(8) & " " & gintIni担当Level)).
            Key(13).Answer("1").OnScreen(Sub(f) f.Close()).Run()                'closed by its window, not F1
        Call New ProgramRun(keepSettings:=True).OnScreen(Sub(f) seen.Add(f.CntHP.mcntHP_NAME(8) & " " & gintIni担当Level)).Key(1).Run()
        Assert.Equal({"00001 " & ProgramRun.Message(87), "00025 佐藤　花子 3", "00025 3", "00001 9"}, seen)
    End Sub

    <Fact>
    Public Sub StoreSelectionDecidesWhichStoresAreTotalled()
        Dim csv As String = Path.Combine(Path.GetTempPath(), "sk5018-stores.csv")
        ' Deleted first so the assertion cannot read a file left by an earlier run.
        File.Delete(csv)
        Call New ProgramRun().OnScreen(
            Sub(f)
                f.txt日付From.Text = "2026/12/01"
                f.btn店舗選択.PerformClick()
            End Sub).OnDialog(Of Frm店舗選択)(
            Sub(d)
                Assert.Equal(3, d.clbTenpo.CheckedItems.Count)         'all stores ticked at first
                d.clbTenpo.SetItemChecked(0, False)
                d.btnOK.PerformClick()
            End Sub).OnScreen(Sub(f) f.btn店舗選択.PerformClick()).OnDialog(Of Frm店舗選択)(
            Sub(d)
                ' The untick made with OK in the first dialog stands. This re-tick is dropped
                ' because the dialog is closed by its window, and F8 then totals without the first
                ' store.
                d.clbTenpo.SetItemChecked(0, True)
                d.Close()                                               'closed by its window: the choice stays
            End Sub).Key(8).SaveAs(csv).Key(1).Run()
        ' The first three lines are the title, a blank line and the column header, as CsvTests
        ' shows, so the distinct first fields name the stores totalled. Only store 2 is expected.
        Dim stores = File.ReadAllLines(csv, Text.Encoding.GetEncoding("Shift_JIS")).Skip(3).Select(Function(l) l.Split(","c)(0)).Distinct()
        Assert.Equal({"2"}, stores)
    End Sub

    <Fact>
    Public Sub RadioGroupChoiceIsKeptAndNamedInTheReportHeader()
        ' The Dummy entry under 期間指定 goes from 0 to 1, and the 0010 entry becomes 0011. The
        ' definition file is deleted at the end.
        ProgramRun.Definition(Function(x) x.Replace("　Dummy,0,期間指定", "　Dummy,1,期間指定").Replace("店舗コード*:    ,0010", "店舗コード*:    ,0011"))
        Dim raised As New List(Of Integer), header As String = ""
        Call New ProgramRun().OnScreen(
            Sub(f)
                AddHandler f.Frmプリント範囲_Rbn2Chg, Sub(e) raised.Add(e)
                f.txt日付From.Text = "2026/12/01"
                ' The radio button is found by its text among the direct children of the form's
                ' group boxes. Ticking it is expected to raise Frmprint-range Rbn2Chg once with 4
                ' and to set gintRbnFlag2 to 4.
                f.Controls.OfType(Of GroupBox)().SelectMany(Function(g) g.Controls.OfType(Of RadioButton)()).First(Function(r) r.Text = "４半期").Checked = True
            End Sub).Key(5).OnDialog(Of mFrmRptPrint)(
            Sub(p)
                ' The header checks below look only at the text of the first page of the previewed
                ' document.
                header = ProgramRun.PageTexts(p.Viewer1.Document)(0)
                p.Close()
            End Sub).Key(1).Run()
        Assert.Equal({4}, raised)
        Assert.Equal(4, gintRbnFlag2)
        Assert.Contains("期間指定      ４半期", header)
        Assert.Contains("自由選択", header)                             'store flag 11: free selection, as 10
        File.Delete(ProgramRun.DefinitionFile)
    End Sub

    '-- as a user runs it: the program started with an argument, F7, Enter in the save dialog, F1 --
    <Fact>
    Public Sub CommandLineArgumentTicksRadioGroup2()
        ProgramRun.Definition(Function(x) x.Replace("　Dummy,0,期間指定", "　Dummy,1,期間指定"))
        ' Common.xml is replaced by its saved original, so the PDF folder and name below hold even
        ' if another test changed the file, as the CSV test does by storing XmlCSV_WRITE_PATHLast.
        File.Copy(Path.Combine(ProgramRun.Folder, "Common.orig.xml"), Path.Combine(ProgramRun.Folder, "INI", "Common.xml"), True)
        Dim pdf As String = "/tmp/ﾃﾝﾀﾞｰ種別日報_SK5018.PDF"        'the settings' PDF folder and the default name
        File.Delete(pdf)
        Dim press = Sub(window As String, key As String)            'window: what xdotool finds and does; key --window 0: typed into the active window, as on a keyboard
                        Using x As Diagnostics.Process = Diagnostics.Process.Start("xdotool", "search --sync --onlyvisible --name " & window & " key --window 0 " & key)
                            If Not x.WaitForExit(30000) Then x.Kill()         'no stray key left for a later test
                        End Using
                    End Sub
        ' The program runs as its own mono process with argument 3. It is driven only by keys sent
        ' through xdotool, so this test process cannot reach its forms.
        Using p As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", "SK5018.exe 3") With {.WorkingDirectory = ProgramRun.Folder, .UseShellExecute = False})
            press("""^SK5018[^ ]"" windowactivate --sync %1", "F7")       'the condition screen (xdotool reads only the ASCII of Mono's titles)
            press("""^Save$""", "Return")                                  'the save dialog, made active by the window manager
            ' Waits up to 100 times 200 ms, about 20 seconds, for a non-empty PDF. A file still
            ' being written can already be non-empty, so a further second passes before F1.
            For i As Integer = 1 To 100
                If File.Exists(pdf) AndAlso New FileInfo(pdf).Length > 0 Then Exit For
                Thread.Sleep(200)
            Next
            Thread.Sleep(1000)
            press("""^SK5018[^ ]"" windowactivate --sync %1", "F1")
            ' F1 must end the program within 30 seconds.
            Assert.True(p.WaitForExit(30000))
        End Using
        ' pdftotext -layout spaces text by its position, so \s+ accepts any spacing. With argument
        ' 3, 月 and 次 are expected as the choice beside 期間指定.
        Assert.Matches("期間指定\s+月\s+次", PdfText(pdf))
        File.Delete(ProgramRun.DefinitionFile)
    End Sub

    '-- a key pressed on the condition screen, as its key handler gets it --
    Private Shared Sub PressKey(ByVal f As Form, ByVal key As Keys)
        ' OnKeyDown is protected on Control, so reflection calls it on the form. It raises the
        ' form's KeyDown event with the key value, modifier bits included, without going through
        ' focus or window messages.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(key)})
    End Sub

    Public Shared Function PdfText(ByVal pdf As String) As String
        ' With -layout and - as the output file, pdftotext writes the text to standard output,
        ' which is read to its end.
        Dim psi As New Diagnostics.ProcessStartInfo("pdftotext", "-layout """ & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

End Class

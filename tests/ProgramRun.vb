
''' <summary>
''' Test helper: starts the program at its own start (mFrmSK5018.Main) on an STA thread, on the X display,
''' and plays the test's steps inside its message loops: each step waits until its condition holds, then acts.
''' </summary>
Public Class ProgramRun
    Public Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly DefinitionFile As String = Path.Combine(Folder, "INI", "SK5018_ﾃﾝﾀﾞｰ種別日報.xml")
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mSteps As New Queue(Of Tuple(Of Func(Of Boolean), Action))
    Private mError As Exception

    '-- a fresh process state: settings file as shipped, globals as the module makes them --
    Public Sub New(Optional ByVal keepSettings As Boolean = False)
        If Not keepSettings Then File.Copy(Path.Combine(Folder, "Common.orig.xml"), Path.Combine(Folder, "INI", "Common.xml"), True)
        gobjCommDB = New clsCommDB : gobjTenpo = New clsTENPO : gobjDbnri = New clsDBNRI : gobjBunri = New clsBUNRI
        gobjBumon = New clsBUMON : gobjTanto = New clsTANTO : gobjSiire = New clsSIIRE : gobjMaker = New clsMAKER
        gobjRegmf = New clsREGMF : gobjSystm = New clsSYSTM : gobjClass = New clsCLASS : gobjSname = New clsSNAME
        gobjSyohn = New clsSYOHN : gobjKmf = New clsKMF : gFrmMs_Get = New FrmMs_Get : gFrm集計合計 = New Frm集計合計
        gFrmプリント範囲 = New Frmプリント範囲 : mcnnMate = New Npgsql.NpgsqlConnection
        gdtbSname = New DataTable : gdtbMain = New DataTable : gdtbTender2 = New DataTable : gdtbTender3 = New DataTable
        gdtbTender4 = New DataTable : gdtbTender5 = New DataTable
        gudt項目Data = New udt項目Data(20) {} : gudtCommandData = New udtCommandData(5) {}
        gudtチェックボックス項目Data = New udtボックス項目Data(2) {} : gudtラジオボックス項目Data = New udtボックス項目Data(2) {}
        gudt帳票ヘッダー項目Data = New udt帳票ヘッダー項目Data(4) {}
        gintRbnFlag1 = 0 : gintRbnFlag2 = 0
    End Sub

    Public Function [When](ByVal condition As Func(Of Boolean), ByVal action As Action) As ProgramRun
        mSteps.Enqueue(Tuple.Create(condition, action))
        Return Me
    End Function

    '-- the condition screen is up and idle --
    Public Function OnScreen(ByVal action As Action(Of Frmプリント範囲)) As ProgramRun
        Return [When](Function() gFrmプリント範囲 IsNot Nothing AndAlso gFrmプリント範囲.Visible AndAlso Top() Is gFrmプリント範囲,
                      Sub() action(gFrmプリント範囲))
    End Function

    '-- a function key pressed on the condition screen (its CntFP button) --
    Public Function Key(ByVal intKey As Integer) As ProgramRun
        Return OnScreen(Sub(f) f.CntFP.btnFkey(intKey).PerformClick())
    End Function

    '-- a dialog of type T is open --
    Public Function OnDialog(Of T As Form)(ByVal action As Action(Of T)) As ProgramRun
        Return [When](Function() TypeOf Top() Is T, Sub() action(CType(Top(), T)))
    End Function

    '-- the form a user acts on: the last one opened that is visible, once the window manager has made it active --
    Public Shared Function Top() As Form
        Dim last As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        Return If(last Is Form.ActiveForm, last, Nothing)
    End Function

    '-- the save dialog (CSV / PDF): a file name typed and Save, or Cancel --
    Public Function SaveAs(ByVal fileName As String) As ProgramRun
        Return [When](Function() Top() IsNot Nothing AndAlso Top().GetType().Name = "DialogForm",
                      Sub()
                          Dim dlg As Form = Top()
                          If fileName Is Nothing Then
                              Button(dlg, "Cancel").PerformClick()
                              Return
                          End If
                          dlg.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                          Button(dlg, "Save").PerformClick()
                      End Sub)
    End Function

    '-- an input box: the text typed and OK --
    Public Function Answer(ByVal text As String) As ProgramRun
        Return [When](Function() Top() IsNot Nothing AndAlso Top().Controls.OfType(Of TextBox)().Any() AndAlso Not TypeOf Top() Is Frmプリント範囲,
                      Sub()
                          Top().Controls.OfType(Of TextBox)().First().Text = text
                          CType(Top().AcceptButton, Button).PerformClick()
                      End Sub)
    End Function

    '-- the lines of the pages a report run laid out --
    Public Shared Function PageTexts(ByVal doc As DataDynamics.ActiveReports.Document) As List(Of String)
        Return doc.Pages.Select(Function(p) String.Join("|", p.Items.Where(Function(i) i.Text <> "").Select(Function(i) i.Text))).ToList()
    End Function

    Public Shared Function Button(ByVal frm As Form, ByVal text As String) As Button
        Return frm.Controls.OfType(Of Button)().First(Function(b) b.Text = text)
    End Function

    '-- the message master's text --
    Public Shared Function Message(ByVal no As Integer) As String
        Using cnn As New Npgsql.NpgsqlConnection("Host=localhost;Port=55432;Database=sk5018;Username=sk5018"),
              cmd As New Npgsql.NpgsqlCommand("SELECT MSG FROM MSG WHERE MSG_NO = " & no, cnn)
            cnn.Open()
            Return CStr(cmd.ExecuteScalar())
        End Using
    End Function

    '-- the screen definition file as the program writes it on a first start, then changed --
    Public Shared Sub Definition(ByVal change As Func(Of String, String))
        If Not File.Exists(DefinitionFile) Then Call New ProgramRun().Key(1).Run()
        Dim sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        File.WriteAllText(DefinitionFile, change(File.ReadAllText(DefinitionFile, sjis)), sjis)
    End Sub

    Public Sub Run(Optional ByVal seconds As Integer = 60)
        Dim screen As Frmプリント範囲 = gFrmプリント範囲
        Dim th As New Thread(
            Sub()
                Dim tmr As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler tmr.Tick, AddressOf Tick
                AddHandler Application.ThreadException, AddressOf Failed
                tmr.Start()
                Try
                    mFrmSK5018.Main()
                Catch ex As Exception
                    mError = ex
                End Try
                tmr.Stop()
                '-- under a window manager the dialogs are owned by the screen; Mono's finalizer of an owned form lays out
                '-- its owner, whose fonts may be finalized already, and ends this process: the screen lets them go --
                screen.Dispose()
                RemoveHandler Application.ThreadException, AddressOf Failed
            End Sub)
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        If Not th.Join(seconds * 1000) Then Throw New TimeoutException("steps left: " & mSteps.Count)
        If mError IsNot Nothing Then Throw New Exception("the program failed", mError)
        Assert.Empty(mSteps)
    End Sub

    Private Sub Failed(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        mError = e.Exception
        Environment.Exit(3)
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim active As Form = Top()
        If active IsNot Nothing AndAlso active.GetType().Name = "MessageBoxForm" Then
            '-- a message box: note its text and answer it --
            Messages.Add(CStr(active.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(active)))
            active.Close()
            Return
        End If
        If mSteps.Count = 0 AndAlso Application.OpenForms.Count = 0 Then CType(sender, System.Windows.Forms.Timer).Stop()
        If mSteps.Count = 0 OrElse Not mSteps.Peek().Item1.Invoke() Then Return
        '-- acted on from the message loop, not in the tick: a tick does not fire again while one runs --
        Application.OpenForms(0).BeginInvoke(mSteps.Dequeue().Item2)
    End Sub
End Class

''' <summary>
''' 帳票出力：表示されると RptSK5018_Out を作成・実行し、
''' gintPrintType 1:プレビュー 2:プリンター（gstrPrinterNm） 3:ＰＤＦ（mstrCSV_Write_File_Name）へ出力する。
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Public Viewer1 As New DataDynamics.ActiveReports.Viewer.Viewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Me.Text = gstrPGMID & " " & gstrName
        Me.ClientSize = New Size(1000, 700)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(Viewer1)
    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' The range control from the print-range form is copied into the global before the report
        ' runs.
        gcntFP = gFrmプリント範囲.CntFP
        ' This counts up once each time the form is shown.
        gobjCommDB.mintPrintSEQ_999 += 1
        Dim rpt As New RptSK5018_Out
        rpt.Run()
        '-- 2・3 は出力後に結果で閉じる（まだ活性でない画面の Close を Mono は無視する）--
        Select Case gintPrintType
            ' Type 1 keeps the form open with the document in the viewer. Types 2 and 3 set
            ' DialogResult, which closes a modal form. Any other value runs the report but outputs
            ' nothing and leaves the form open.
            Case 1
                Viewer1.Document = rpt.Document
            Case 2
                rpt.Document.Print(gstrPrinterNm)
                Me.DialogResult = DialogResult.OK
            Case 3
                Call New DataDynamics.ActiveReports.Export.Pdf.PdfExport().Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.DialogResult = DialogResult.OK
        End Select
    End Sub
End Class

''' <summary>
''' 設定：帳票のプリンター。画面定義ファイルの Xmlプリンター、gstrPrinterNm、ヘッダー11 に保持する。
''' </summary>
Public Class FrmSK5018_設定
    Inherits Form

    Public cboPrinter As New ComboBox With {.Location = New Point(100, 20), .Width = 280}
    Public WithEvents btnOK As New Button With {.Text = "ＯＫ", .Location = New Point(200, 60)}
    Public btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(290, 60), .DialogResult = DialogResult.Cancel}

    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' The definition file is read and written as a whole XmlData, so fields other than the printer
    ''' are written back as they were read.
    ''' </summary>
    Private serializer As New Xml.Serialization.XmlSerializer(GetType(mFrmSK5018.XmlData))

    Public Sub New()
        Me.Text = gstrPGMID & " 設定"
        Me.ClientSize = New Size(400, 100)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        ' btnOK has no DialogResult of its own. The dialog closes only when the handler sets one
        ' after saving, so a failed read or write leaves it open.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.Add(New Label With {.Text = "プリンター", .Location = New Point(12, 24), .AutoSize = True})
        Me.Controls.AddRange(New Control() {cboPrinter, btnOK, btnCancel})
        For Each strName As String In Drawing.Printing.PrinterSettings.InstalledPrinters
            cboPrinter.Items.Add(strName)
        Next
        ' A saved name that is not installed still shows as free text in the combo box.
        cboPrinter.Text = gstrPrinterNm
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' The file is read, the printer replaced and the file written back before any global
        ' changes. If either file step throws, gstrPrinterNm and the header keep their old values.
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim udt As mFrmSK5018.XmlData
        Using objStreamReader As New IO.StreamReader(strFile, Shift_JIS)
            udt = CType(serializer.Deserialize(objStreamReader), mFrmSK5018.XmlData)
        End Using
        udt.Xmlプリンター = cboPrinter.Text.Trim
        Using objStreamWriter As New IO.StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(objStreamWriter, udt)
        End Using
        ' The printer name is kept in step in three places: the file, gstrPrinterNm and header
        ' slot 11, which is redrawn at once.
        gstrPrinterNm = udt.Xmlプリンター
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        Me.DialogResult = DialogResult.OK
    End Sub
End Class

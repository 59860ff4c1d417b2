''' <summary>
''' 共通処理：初期設定ファイル、データベース接続、メッセージＭ、ＣＳＶ／ＰＤＦ書出し
''' </summary>
Public Class clsCommDB

    ''' <summary>
    ''' XmlSerializer reads and writes these fields as elements by field name, so renaming a field
    ''' stops it loading from existing settings files.
    ''' </summary>
    Public Structure XmlCommon
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        ''' <summary>
        ''' pfcDBOpen uses this value as the connection string.
        ''' </summary>
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
    End Structure

    Public mstrPATH As String
    Public Xml初期設定 As XmlCommon
    Public mcnnMate As NpgsqlConnection
    ''' <summary>
    ''' Filled by pfcGetSysdate as yyyyMMdd and HHmmss integers.
    ''' </summary>
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    ''' <summary>
    ''' Set by FncGET_MSG only on success; otherwise it keeps the previous message.
    ''' </summary>
    Public mstrMsg_1 As String
    Public mintPrintSEQ_999 As Integer

    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    Public mstrCSV_Write_File_Name As String
    Public mintCSV_Write_Status As Integer

    ''' <summary>
    ''' Remembered by pfc共通開始 so that psb共通終了 writes back to the same file.
    ''' </summary>
    Private mstr共通_File As String
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private serializer As New Xml.Serialization.XmlSerializer(GetType(XmlCommon))

#Region "初期設定ファイル"
    '-- strFile：INI フォルダの初期設定ファイル名（Nothing は共通ファイル）--
    Public Function pfc共通開始(ByVal strFile As String) As Boolean
        ' Nothing selects Common.xml; any other name is used as given under mstrPATH\INI\.
        If strFile Is Nothing Then strFile = "Common.xml"
        mstr共通_File = mstrPATH & "\INI\" & strFile
        Try
            Using objStreamReader As New IO.StreamReader(mstr共通_File, Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(objStreamReader), XmlCommon)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub psb共通終了()
        ' Needs pfc共通開始 to have run first. It overwrites the whole file with the current values.
        Using objStreamWriter As New IO.StreamWriter(mstr共通_File, False, Shift_JIS)
            serializer.Serialize(objStreamWriter, Xml初期設定)
        End Using
    End Sub
#End Region

#Region "データベース"
    Public Function pfcDBOpen() As Boolean
        Try
            ' mcnnMate holds the connection that pfcGetSysdate and FncGET_MSG use, so it must be
            ' opened first.
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            ' On failure this returns False, and mcnnMate may hold an unopened connection.
            Return False
        End Try
    End Function

    Public Sub pfcGetSysdate()
        ' Both values come from the database server's clock. Casting to integer drops leading
        ' zeros, so 09:05:07 becomes 90507.
        Using cmd As New NpgsqlCommand("SELECT CAST(TO_CHAR(LOCALTIMESTAMP, 'YYYYMMDD') AS INTEGER), CAST(TO_CHAR(LOCALTIMESTAMP, 'HH24MISS') AS INTEGER)", mcnnMate)
            Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                dr.Read()
                mintSYSDATE = dr.GetInt32(0)
                mintSYSDATE_Time = dr.GetInt32(1)
            End Using
        End Using
    End Sub

    '-- メッセージＭ：intFrom～intTo の最初のメッセージを mstrMsg_1 へ --
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Using cmd As New NpgsqlCommand("SELECT MSG FROM MSG WHERE MSG_NO BETWEEN @FROM AND @TO ORDER BY MSG_NO", mcnnMate)
            cmd.Parameters.AddWithValue("FROM", intFrom)
            cmd.Parameters.AddWithValue("TO", intTo)
            ' ExecuteScalar returns the first column of the first row, which the ORDER BY makes
            ' the lowest message number in range. No row gives Nothing, so the result is False.
            Dim obj As Object = cmd.ExecuteScalar()
            If obj Is Nothing Then Return False
            mstrMsg_1 = CStr(obj)
            Return True
        End Using
    End Function
#End Region

#Region "ＣＳＶ／ＰＤＦ書出し"
    '-- 0:選択 1:キャンセル 2:拡張子誤り --
    Public Sub pfcCSV_Write_Main()
        Using dlg As New SaveFileDialog
            dlg.Title = mstrCSV_Write_Title
            dlg.InitialDirectory = mstrCSV_Write_Path
            dlg.FileName = mstrCSV_Write_Name
            dlg.Filter = mstrCSV_Write_Filter
            ' Any close other than OK gives status 1.
            If dlg.ShowDialog() <> DialogResult.OK Then
                mintCSV_Write_Status = 1
            ElseIf Not dlg.FileName.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                mintCSV_Write_Status = 2
            Else
                mstrCSV_Write_File_Name = dlg.FileName
                ' The chosen folder is remembered, so the next dialog opens there.
                mstrCSV_Write_Path = IO.Path.GetDirectoryName(dlg.FileName)
                mintCSV_Write_Status = 0
            End If
        End Using
    End Sub

    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' When blnAppend is False the file is truncated. Each call opens and closes the file
            ' and writes one line.
            Using objStreamWriter As New IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                objStreamWriter.WriteLine(strData)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class

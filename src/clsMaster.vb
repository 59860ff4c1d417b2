''' <summary>
''' マスタクラス：接続と共通処理を持つ
''' </summary>
Public Class clsMaster
    ''' <summary>
    ''' Connection behind every command that fncCommand builds for this instance. Each instance
    ''' holds its own reference, which stays Nothing until it is assigned from outside.
    ''' ExecuteScalar and ExecuteReader below need it open, but NpgsqlDataAdapter.Fill opens and
    ''' closes a closed connection by itself.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB

    Protected Function fncCommand(ByVal strSQL As String, ByVal ParamArray objPara() As Object) As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(strSQL, mcnnMate)
        ' Values are named P0, P1, ... in argument order, so the SQL must refer to them as @P0,
        ' @P1 in that same order. For example, fncCommand(sql, 3, 12) binds @P0 = 3 and @P1 = 12,
        ' and each type is inferred from the value's .NET type.
        For i As Integer = 0 To objPara.Length - 1
            cmd.Parameters.AddWithValue("P" & i, objPara(i))
        Next
        Return cmd
    End Function
End Class

Public Class clsDBNRI : Inherits clsMaster : End Class
Public Class clsBUNRI : Inherits clsMaster : End Class
Public Class clsBUMON : Inherits clsMaster : End Class
Public Class clsSIIRE : Inherits clsMaster : End Class
Public Class clsMAKER : Inherits clsMaster : End Class
Public Class clsREGMF : Inherits clsMaster : End Class
Public Class clsCLASS : Inherits clsMaster : End Class
Public Class clsSYOHN : Inherits clsMaster : End Class
Public Class clsKMF : Inherits clsMaster : End Class

''' <summary>店舗Ｍ</summary>
Public Class clsTENPO : Inherits clsMaster
    Public Function fnc店舗名称_get(ByVal intCd As Integer) As String
        Using cmd As NpgsqlCommand = fncCommand("SELECT NM FROM TENPO WHERE KAISYA = @P0 AND CD = @P1", gintIni会社, intCd)
            Dim obj As Object = cmd.ExecuteScalar()
            ' ExecuteScalar gives Nothing when no store matches, which is returned as an empty
            ' string.
            If obj Is Nothing Then Return ""
            Return CStr(obj)
        End Using
    End Function

    Public Function fnc店舗_DataTable_Get() As DataTable
        Dim dtb As New DataTable
        ' The quoted aliases keep the column names upper case, because PostgreSQL folds unquoted
        ' names to lower case; this lets callers read columns "CD" and "NM".
        Using cmd As NpgsqlCommand = fncCommand("SELECT CD AS ""CD"", NM AS ""NM"" FROM TENPO WHERE KAISYA = @P0 ORDER BY CD", gintIni会社)
            Using da As New NpgsqlDataAdapter(cmd)
                da.Fill(dtb)
            End Using
        End Using
        Return dtb
    End Function
End Class

''' <summary>担当者Ｍ</summary>
Public Class clsTANTO : Inherits clsMaster
    Public mstrNM As String
    Public mintLevel As Integer

    Public Function fnc担当者_get(ByVal lngCd As Long) As Boolean
        Using cmd As NpgsqlCommand = fncCommand("SELECT NM, TLEVEL FROM TANTO WHERE KAISYA = @P0 AND CD = @P1", gintIni会社, lngCd)
            Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                ' With no match the method returns False, and mstrNM and mintLevel keep the values
                ' of the previous successful call.
                If Not dr.Read() Then Return False
                mstrNM = dr.GetString(0)
                mintLevel = dr.GetInt32(1)
                Return True
            End Using
        End Using
    End Function
End Class

''' <summary>システムＭ</summary>
Public Class clsSYSTM : Inherits clsMaster
    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure
    Public mudtSYSTM() As udtSYSTM

    Public Sub subシステム_Clear_All()
        ' ReDim without Preserve leaves a single zeroed element, so mintKAISYA is 0 until the
        ' caller sets it. fncシステム_get indexes element 0 and needs this allocation first.
        ReDim mudtSYSTM(0)
    End Sub

    Public Function fncシステム_get() As Boolean
        ' The company key comes from mudtSYSTM(0).mintKAISYA, not from gintIni会社, and only the
        ' first returned row is read.
        Using cmd As NpgsqlCommand = fncCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = @P0", mudtSYSTM(0).mintKAISYA)
            Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                If Not dr.Read() Then Return False
                mudtSYSTM(0).mintHAJIME = dr.GetInt32(0)
                mudtSYSTM(0).mintSIME = dr.GetInt32(1)
                Return True
            End Using
        End Using
    End Function
End Class

''' <summary>名称Ｍ</summary>
Public Class clsSNAME : Inherits clsMaster
    Public mintKaisya As Integer

    '-- MAIN, SUB, NM を索引付きテーブルへ --
    Public Sub fncSQL_DataTable_Index_Get(ByVal dtb As DataTable)
        ' Fill appends to the caller's table, and where that table has a primary key, rows with an
        ' existing key are updated instead of added.
        Using cmd As NpgsqlCommand = fncCommand("SELECT MAIN AS ""MAIN"", SUB AS ""SUB"", NM AS ""NM"" FROM SNAME WHERE KAISYA = @P0", mintKaisya)
            Using da As New NpgsqlDataAdapter(cmd)
                da.Fill(dtb)
            End Using
        End Using
    End Sub
End Class

''' <summary>マスタ検索画面（接続のみ）</summary>
Public Class FrmMs_Get
    Inherits Form
    Public mcnnMate As NpgsqlConnection
End Class

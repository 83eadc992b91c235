' 代替部品：Oracle クライアント（System.Data.OracleClient）の代わり。
' Oracle サーバー・クライアントが入手できないため、同じ名前空間・呼ばれるメンバーだけを持ち、
' Mono.Data.Sqlite で SQLite ファイル（接続文字列の Data Source）に対して SQL を実行する。
' Oracle 固有の書き方（NVL、TO_CHAR、SYSDATE、DUAL、外部結合記号 (+)）をここで SQLite 向けに直す。
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OracleClient

    Public Class OracleConnection
        Implements IDisposable

        Public ConnectionString As String
        Friend mcnnLite As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(fncNVL))
            SqliteFunction.RegisterFunction(GetType(fncTO_CHAR))
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnect As String)
            ConnectionString = strConnect
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnnLite Is Nothing Then Return ConnectionState.Closed
                Return mcnnLite.State
            End Get
        End Property

        Public Sub Open()
            Dim strFile As String = Nothing
            '「Data Source=ファイル」を取り出す（User Id、Password は使わない）
            For Each strItem As String In ConnectionString.Split(";"c)
                Dim intPos As Integer = strItem.IndexOf("="c)
                If intPos > 0 AndAlso strItem.Substring(0, intPos).Trim.ToUpper = "DATA SOURCE" Then
                    strFile = strItem.Substring(intPos + 1).Trim
                End If
            Next
            If strFile = Nothing OrElse Not IO.File.Exists(strFile) Then
                Throw New InvalidOperationException("データベースがありません : " & strFile)
            End If
            mcnnLite = New SqliteConnection("Data Source=" & strFile & ";Version=3")
            mcnnLite.Open()
        End Sub

        Public Sub Close()
            If mcnnLite IsNot Nothing Then mcnnLite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OracleParameterCollection
        Friend mlstParam As New List(Of SqliteParameter)

        Public Sub AddWithValue(ByVal strName As String, ByVal objValue As Object)
            mlstParam.Add(New SqliteParameter(strName, objValue))
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable

        Public CommandText As String
        Public Connection As OracleConnection
        Public ReadOnly Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL
            Connection = cnn
        End Sub

        ' Oracle の書き方を SQLite で通る形へ直したコマンドを作る
        Friend Function fncLiteCommand() As SqliteCommand
            Dim strSQL As String = Regex.Replace(CommandText, "\(\+\)", "")
            strSQL = Regex.Replace(strSQL, "\bSYSDATE\b", "datetime('now','localtime')", RegexOptions.IgnoreCase)
            strSQL = Regex.Replace(strSQL, "\s+FROM\s+DUAL\b", "", RegexOptions.IgnoreCase)
            Dim cmd As New SqliteCommand(strSQL, Connection.mcnnLite)
            For Each prm As SqliteParameter In Parameters.mlstParam
                cmd.Parameters.Add(prm)
            Next
            Return cmd
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OracleDataAdapter
        Implements IDisposable

        Private mcmd As OracleCommand

        Public Sub New(ByVal cmd As OracleCommand)
            mcmd = cmd
        End Sub

        Public Function Fill(ByVal dtb As DataTable) As Integer
            Using cmd As SqliteCommand = mcmd.fncLiteCommand(), adp As New SqliteDataAdapter(cmd)
                Return adp.Fill(dtb)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' NVL(値, 代替値)
    <SqliteFunction(Name:="NVL", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class fncNVL
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return args(1)
            Return args(0)
        End Function
    End Class

    ' TO_CHAR(日時, 'YYYYMMDD' や 'HH24MISS' などの書式)
    <SqliteFunction(Name:="TO_CHAR", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class fncTO_CHAR
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim strFormat As String = args(1).ToString.ToUpper
            strFormat = strFormat.Replace("YYYY", "yyyy").Replace("DD", "dd").Replace("HH24", "HH").Replace("MI", "mm").Replace("SS", "ss")
            Return CDate(args(0)).ToString(strFormat)
        End Function
    End Class
End Namespace

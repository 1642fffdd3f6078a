' Stand-in for Oracle's ODP.NET client (Oracle.DataAccess.Client). It holds only the members
' DorriNix calls and hands every call on to Npgsql against the local PostgreSQL: the Oracle
' connection string is translated, the Oracle-only SQL forms DorriNix and its callers send
' are rewritten for PostgreSQL, and PostgreSQL errors come back as OracleException numbers.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace Client

''' <summary>
''' "user id=…;password=…[;data source=host:port/database][;pooling=…]". Without a data
''' source the server comes from the environment variable ORACLE_STANDIN_SERVER
''' (host:port/database), else 127.0.0.1:59626/scmain.
''' </summary>
Public Class OracleConnection
    Implements IDisposable

    Friend Npgsql As NpgsqlConnection
    ''' <summary>The transaction begun here, Nothing once it is committed or rolled back.</summary>
    Friend Transaction As NpgsqlTransaction
    Public Property ConnectionString As String

    Public Sub Open()
        Dim ora As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
        Dim server As String = If(Environment.GetEnvironmentVariable("ORACLE_STANDIN_SERVER"), "127.0.0.1:59626/scmain")
        If ora.ContainsKey("data source") Then server = CStr(ora("data source"))
        Dim part() As String = server.Split(":"c, "/"c)
        Dim pg As New NpgsqlConnectionStringBuilder With {.Host = part(0), .Port = CInt(part(1)), .Database = part(2),
            .Username = CStr(ora("user id")), .Password = CStr(ora("password"))}
        If ora.ContainsKey("pooling") Then pg.Pooling = CBool(ora("pooling"))
        Npgsql = New NpgsqlConnection(pg.ConnectionString)
        Try
            Npgsql.Open()
        Catch ex As NpgsqlException
            Throw New OracleException(ex, 0)
        End Try
    End Sub

    Public Sub Close()
        Npgsql.Close()
        Transaction = Nothing
    End Sub

    Public Function BeginTransaction() As OracleTransaction
        Transaction = Npgsql.BeginTransaction()
        Return New OracleTransaction(Me)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Npgsql IsNot Nothing Then Npgsql.Dispose()
    End Sub
End Class

Public Class OracleTransaction
    Implements IDisposable

    Private ReadOnly _cnn As OracleConnection
    Private ReadOnly _trn As NpgsqlTransaction

    Friend Sub New(ByVal cnn As OracleConnection)
        _cnn = cnn
        _trn = cnn.Transaction
    End Sub

    Public Sub Save(ByVal savepointName As String)
        _trn.Save(savepointName)
    End Sub

    Public Sub Rollback()
        _trn.Rollback()
        _cnn.Transaction = Nothing
    End Sub

    Public Sub Rollback(ByVal savepointName As String)
        _trn.Rollback(savepointName)
    End Sub

    Public Sub Commit()
        _trn.Commit()
        _cnn.Transaction = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _trn.Dispose()
    End Sub
End Class

''' <summary>
''' Binds go by name (:name). With ArrayBindCount set, each parameter's Value is an array and
''' the statement runs once per row.
''' </summary>
Public Class OracleCommand
    Implements IDisposable

    Private ReadOnly _cmd As New NpgsqlCommand
    Public Property Connection As OracleConnection
    Public Property CommandText As String
    ''' <summary>Npgsql always binds by name.</summary>
    Public Property BindByName As Boolean
    Public Property ArrayBindCount As Integer
    Public ReadOnly Property Parameters As New OracleParameterCollection

    Public Function ExecuteReader() As OracleDataReader
        SetCommand(0)
        Return Run(Function() New OracleDataReader(_cmd.ExecuteReader()), 0)
    End Function

    ''' <summary>An array bind returns the rows affected by all executions.</summary>
    Public Function ExecuteNonQuery() As Integer
        Dim total As Integer = 0
        For row As Integer = 0 To Math.Max(ArrayBindCount, 1) - 1
            SetCommand(row)
            total += Run(Function() _cmd.ExecuteNonQuery(), row)
        Next
        Return total
    End Function

    ''' <summary>
    ''' A failed statement undoes only itself in Oracle but the whole transaction in PostgreSQL, so
    ''' inside a transaction each statement runs under a savepoint that a failure goes back to.
    ''' </summary>
    Private Function Run(Of T)(ByVal exec As Func(Of T), ByVal row As Integer) As T
        Dim trn As NpgsqlTransaction = Connection.Transaction
        If trn IsNot Nothing Then trn.Save("ORACLE_STATEMENT")
        Try
            Return exec()
        Catch ex As NpgsqlException
            If trn IsNot Nothing Then trn.Rollback("ORACLE_STATEMENT")
            Throw New OracleException(ex, row)
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _cmd.Dispose()
    End Sub

    Private Sub SetCommand(ByVal row As Integer)
        _cmd.Connection = Connection.Npgsql
        _cmd.CommandText = ToPostgres(CommandText)
        _cmd.Parameters.Clear()
        For Each p As OracleParameter In Parameters
            Dim value As Object = If(ArrayBindCount > 0, CType(p.Value, Array).GetValue(row), p.Value)
            _cmd.Parameters.AddWithValue(p.ParameterName.TrimStart(":"c, "@"c), If(value, DBNull.Value))
        Next
    End Sub

    ''' <summary>
    ''' SYSDATE, FROM DUAL, NVL and "(…) WHERE ROWNUM &lt;= n" become their PostgreSQL forms.
    ''' "FOR UPDATE WAIT n" becomes FOR UPDATE under a lock_timeout of n seconds set for this
    ''' statement only: a failure rolls the SET back with the statement's transaction.
    ''' </summary>
    Private Shared Function ToPostgres(ByVal sql As String) As String
        sql = Regex.Replace(sql, "\bSYSDATE\b", "LOCALTIMESTAMP(0)", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\s+FROM\s+DUAL\b", "", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bNVL\(", "COALESCE(", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\)\s*WHERE\s+ROWNUM\s*<=\s*(\d+)", ") AS t LIMIT $1", RegexOptions.IgnoreCase)
        Dim wait As Match = Regex.Match(sql, "\bFOR\s+UPDATE\s+WAIT\s+(\d+)", RegexOptions.IgnoreCase)
        If wait.Success Then
            sql = "SET lock_timeout = " & CInt(wait.Groups(1).Value) * 1000 & ";" & sql.Replace(wait.Value, "FOR UPDATE") & ";RESET lock_timeout"
        End If
        Return sql
    End Function
End Class

Public Class OracleParameterCollection
    Inherits List(Of OracleParameter)

    Public Overloads Function Add(ByVal name As String, ByVal value As Object) As OracleParameter
        Dim p As New OracleParameter With {.ParameterName = name, .Value = value}
        Add(p)
        Return p
    End Function

    ''' <summary>The type of each value gives the PostgreSQL type; binds are input only.</summary>
    Public Overloads Function Add(ByVal name As String, ByVal dbType As OracleDbType, ByVal direction As ParameterDirection) As OracleParameter
        Return Add(name, Nothing)
    End Function
End Class

Public Class OracleParameter
    Public Property ParameterName As String
    Public Property Value As Object
End Class

Public Enum OracleDbType
    [Byte]
    [Decimal]
    [Double]
    Int16
    Int32
    Int64
    Raw
    [Single]
    TimeStamp
    Varchar2
End Enum

''' <summary>GetName gives upper-case names, as Oracle reports unquoted names.</summary>
Public Class OracleDataReader
    Implements IDisposable

    ' The rows are read at once: an Oracle connection serves further commands while a reader is
    ' open, a PostgreSQL connection does not.
    Private ReadOnly _rows As New DataTable
    Private _row As Integer = -1

    Friend Sub New(ByVal reader As NpgsqlDataReader)
        Using reader
            _rows.Load(reader)
        End Using
    End Sub

    Public Function Read() As Boolean
        _row += 1
        Return _row < _rows.Rows.Count
    End Function

    Public Sub Close()
    End Sub

    Public ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            Return _rows.Rows(_row)(i)
        End Get
    End Property

    Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return _rows.Rows(_row)(name)
        End Get
    End Property

    Public Function GetName(ByVal i As Integer) As String
        Return _rows.Columns(i).ColumnName.ToUpperInvariant()
    End Function

    Public Function GetFieldType(ByVal i As Integer) As Type
        Return _rows.Columns(i).DataType
    End Function

    Public ReadOnly Property FieldCount As Integer
        Get
            Return _rows.Columns.Count
        End Get
    End Property

    Public ReadOnly Property HasRows As Boolean
        Get
            Return _rows.Rows.Count > 0
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        _rows.Dispose()
    End Sub
End Class

''' <summary>
''' Number from the SQLSTATE: 23505 unique violation → 1, 55P03 lock not available → 54,
''' 57014 statement cancelled → 30006; anything else 0. Errors holds the one error, with the
''' row of an array bind that failed.
''' </summary>
Public Class OracleException
    Inherits Exception

    Public ReadOnly Property Number As Integer
    Public ReadOnly Property Errors As New OracleErrorCollection

    Friend Sub New(ByVal ex As NpgsqlException, ByVal row As Integer)
        MyBase.New(ex.Message, ex)
        Select Case TryCast(ex, PostgresException)?.SqlState
            Case "23505"
                Number = 1
            Case "55P03"
                Number = 54
            Case "57014"
                Number = 30006
        End Select
        Errors.Add(New OracleError With {.ArrayBindIndex = row, .Message = ex.Message})
    End Sub
End Class

Public Class OracleErrorCollection
    Inherits List(Of OracleError)
End Class

Public Class OracleError
    Public Property ArrayBindIndex As Integer
    Public Property Message As String
End Class

End Namespace

' Wraps one Npgsql connection and one transaction behind the AbstractDataBaseManager hooks. The
' base class drives open, close, transactions, savepoints and execution, and this class supplies
' the PostgreSQL calls. Each statement runs on a new NpgsqlCommand over the shared connection. Its
' bind values come from the base class's BindInfo or BindArrayInfo, chosen by DbExecuteMode.
' Npgsql errors become DataAccess exceptions according to their SQLSTATE, and the "Lock" variants
' turn a lock exception into a False result so callers can retry. The connection string must be
' set before Open, and a transaction must be begun before Save, Rollback or Commit.
Imports ZenneNo.DataAccess
Imports ZenneNo.EnumType
Imports ZenneNo.Exceptions

Imports System.ComponentModel
Imports System.Data.Common
Imports System.Linq
Imports Npgsql

Public Class DataBaseManagerPostgres
    Inherits AbstractDataBaseManager

    ''' <summary>
    ''' These codes are compared with PostgresException.SqlState. A unique-key violation becomes
    ''' DataAccessUniqueException, and a lock-not-available error becomes DataAccessLockException,
    ''' which the Lock methods treat as a soft failure.
    ''' </summary>
    Private Const ErrorUnique As String = "23505"
    Private Const ErrorLockWait As String = "55P03"
    Private Const ErrorConnectException As String = "8003"

    Private Const ErrorNoConnect As String = "8003"

    Private Const ErrorConnectFailed As String = "8006"


    ''' <summary>
    ''' Given in seconds, as NpgsqlCommand.CommandTimeout expects. ClearProperties puts this value
    ''' back.
    ''' </summary>
    Private Const CommandTimeoutDefault As Integer = 20

    ''' <summary>
    ''' Created in OnOpen only when absent, so later opens reuse the same object. It is disposed in
    ''' OnDisposable.
    ''' </summary>
    Protected _cnn As NpgsqlConnection
    Protected _connectionString As String



    ''' <summary>
    ''' Set by OnBeginTransaction and disposed after Commit or a full Rollback. Savepoint saves and
    ''' rollbacks keep the same transaction object alive.
    ''' </summary>
    Protected _trn As NpgsqlTransaction
    Protected _commandTimeout As Integer

    Sub New()
        Me._commandTimeout = CommandTimeoutDefault
    End Sub


    Protected Overrides Sub OnBeginTransaction()
        ' With ReadCommitted, each statement sees rows committed before that statement started,
        ' not only those committed before the transaction began.
        Me._trn = Me._cnn.BeginTransaction(IsolationLevel.ReadCommitted)
    End Sub

    Protected Overrides Sub OnSave(ByVal savepointName As String)
        Me._trn.Save(savepointName)
    End Sub

    Protected Overrides Sub OnRollback()
        ' A full rollback ends the transaction, so its object is disposed here. Rolling back to a
        ' savepoint, in the overload below, does not dispose it.
        Me._trn.Rollback()
        Me.DisposeTransaction()
    End Sub

    Protected Overrides Sub OnRollback(ByVal savepointName As String)
        ' Undoes only the work done after the named savepoint, and the transaction stays usable.
        ' TableLock relies on this after a failed attempt.
        Me._trn.Rollback(savepointName)
    End Sub

    Protected Overrides Sub OnCommit()
        Me._trn.Commit()
        Me.DisposeTransaction()
    End Sub

    Protected Overrides Sub OnOpen()
        ' The connection string is reapplied on every open, so a value changed through
        ' ConnectionString takes effect at the next Open.
        If Me._cnn Is Nothing Then
            Me._cnn = New NpgsqlConnection()

        End If
        Me._cnn.ConnectionString = Me._connectionString
        Me._cnn.Open()
    End Sub

    ''' <summary>
    ''' データベースに接続します。
    ''' </summary>
    ''' <param name="cnnString">データベース接続文字列</param>
    ''' <remarks></remarks>
    Public Overloads Sub Open(ByVal cnnString As String)
        ' OnOpen reads _connectionString, so the string is stored before the open is started.
        Me._connectionString = cnnString
        Me.Open()

    End Sub


    Protected Overrides Sub OnClose()
        Me._cnn.Close()
    End Sub


    Protected Overrides Function OnExecuteReader(ByVal sql As String, ByVal mode As DbExecuteMode) As ZenneNo.DataAccess.AbstractDataReader
        Dim reader As NpgsqlDataReader = Nothing


        ' Only the command is disposed at the end of this block. The reader is returned inside
        ' DataReaderPostgres, which closes and disposes it.
        Using cmd As New NpgsqlCommand()
            cmd.Connection = Me._cnn

            cmd.CommandText = sql
            cmd.CommandTimeout = Me.CommandTimeout

            ' Only sqlString mode binds values here. sqlStringArray makes SetBindParameters throw,
            ' because a reader takes a single set of values.
            Me.SetBindParameters(cmd, mode)

            Try
                reader = cmd.ExecuteReader
            Catch ex As NpgsqlException
                Dim subMsg As String = Me.CreateErrorSubMessage(ex)
                ' TryCast gives Nothing for client-side NpgsqlExceptions that carry no server
                ' SQLSTATE, so ?. yields Nothing and Case Else applies.
                Select Case TryCast(ex, PostgresException)?.SqlState'SQLSTATEコード一覧
                    Case ErrorLockWait
                        Dim dataEx As New DataAccessLockException(ex.Message, sql, mode, Me.BindInfo, Me.BindArrayInfo, subMsg)
                        Throw (dataEx)
                    Case Else
                        Dim dataEx As New DataAccessBaseException(ex.Message, sql, mode, Me.BindInfo, Me.BindArrayInfo, subMsg)
                        Throw (dataEx)
                End Select

            End Try
        End Using

        Return New DataReaderPostgres(reader)
    End Function


    ''' <summary>
    ''' A typed version of the base method. The cast assumes the base call hands back the
    ''' DataReaderPostgres built by OnExecuteReader.
    ''' </summary>
    Overloads Function ExecuteReader(ByVal sql As String, ByVal mode As DbExecuteMode) As DataReaderPostgres

        Return CType(MyBase.ExecuteReader(sql, mode), DataReaderPostgres)
    End Function

    ''' <summary>
    ''' Returns False, with reader set to Nothing, when the lock cannot be taken. Any other failure
    ''' is wrapped in BaseException.
    ''' </summary>
    Protected Overrides Function OnExecuteLockReader(ByVal sql As String, ByVal mode As DbExecuteMode, ByRef reader As ZenneNo.DataAccess.AbstractDataReader) As Boolean
        Try
            reader = Me.OnExecuteReader(sql, mode)
            Return True
        Catch ex As Exception

            'ロック例外の場合、処理続行
            If TypeOf ex Is DataAccessLockException Then
                reader = Nothing
                Return False
            End If
            Throw New BaseException(ex, True)
        End Try

    End Function

    Function ExecuteLockReader(ByVal sql As String, ByVal mode As DbExecuteMode, ByRef reader As DataReaderPostgres) As Boolean

        ' ByRef needs a variable of the exact declared type, so the typed reader is copied into a
        ' base-typed variable and cast back afterwards. On a False result it is Nothing, which
        ' CType passes through.
        Dim baseReader As ZenneNo.DataAccess.AbstractDataReader = reader
        Dim result As Boolean = MyBase.ExecuteLockReader(sql, mode, baseReader)
        reader = CType(baseReader, DataReaderPostgres)
        Return result

    End Function

    ''' <summary>
    ''' Array mode runs the statement once per row of bound values and returns the sum of affected
    ''' rows. Other modes run it once.
    ''' </summary>
    Protected Overrides Function OnExecuteNonQuery(ByVal sql As String, ByVal mode As DbExecuteMode) As Integer

        Using cmd As New NpgsqlCommand()

            cmd.Connection = Me._cnn

            cmd.CommandText = sql
            cmd.CommandTimeout = Me.CommandTimeout

            Select Case mode
                Case DbExecuteMode.sqlStringArray

                    ' The row count comes from the first array parameter, and every parameter is
                    ' read at the same index. For example, two parameters with 3 values each run
                    ' the statement 3 times; if each run affects 1 row, the result is 3.
                    Dim cnt As Integer = (From fir As SqlBindArrayInfo In Me.BindArrayInfo.Values()).FirstOrDefault.BindParamValue.Count
                    Dim execNum As Integer = 0
                    Try
                        For i As Integer = 0 To cnt - 1
                            Me.SetBindParameters(cmd, i, mode)
                            ' The same command is reused for every row. SetBindParameters clears
                            ' the previous row's parameters before each run.
                            execNum = execNum + cmd.ExecuteNonQuery()
                        Next

                        ' This Return leaves the function, so the single-run code below only runs
                        ' for modes other than sqlStringArray.
                        Return execNum
                    Catch ex As NpgsqlException
                        Dim subMsg As String = Me.CreateErrorSubMessage(ex)
                        Select Case TryCast(ex, PostgresException)?.SqlState'SQLSTATEコード一覧
                            Case ErrorUnique
                                Throw New DataAccessUniqueException(ex.Message, sql, mode, Me.BindInfo, Me.BindArrayInfo, subMsg)
                            Case ErrorLockWait
                                Throw New DataAccessLockException(ex.Message, sql, mode, Me.BindInfo, Me.BindArrayInfo, subMsg)
                            Case Else
                                Throw New DataAccessBaseException(ex.Message, sql, mode, Me.BindInfo, Me.BindArrayInfo, subMsg)

                        End Select
                    End Try


            End Select
            ' sqlNone and sqlString reach this line. For sqlNone, SetBindParameters only clears
            ' the parameters, so the SQL runs without bind values.
            Me.SetBindParameters(cmd, mode)
            Try
                Return cmd.ExecuteNonQuery
            Catch ex As NpgsqlException
                Dim subMsg As String = Me.CreateErrorSubMessage(ex)
                Select Case TryCast(ex, PostgresException)?.SqlState'SQLSTATEコード一覧
                    Case ErrorUnique
                        Throw New DataAccessUniqueException(ex.Message, sql, mode, Me.BindInfo, Me.BindArrayInfo, subMsg)
                    Case ErrorLockWait
                        Throw New DataAccessLockException(ex.Message, sql, mode, Me.BindInfo, Me.BindArrayInfo, subMsg)
                    Case Else
                        Throw New DataAccessBaseException(ex.Message, sql, mode, Me.BindInfo, Me.BindArrayInfo, subMsg)

                End Select
            End Try
        End Using

    End Function

    ''' <summary>
    ''' The affected-row count is dropped, and only success or a lock failure is reported. TableLock
    ''' uses the False result to retry.
    ''' </summary>
    Protected Overrides Function OnExecuteLockNonQuery(ByVal sql As String, ByVal mode As DbExecuteMode) As Boolean
        Try
            Me.OnExecuteNonQuery(sql, mode)
            Return True
        Catch ex As Exception
            'ロック例外の場合、処理続行
            If TypeOf ex Is DataAccessLockException Then
                Return False
            End If
            Throw New BaseException(ex, True)

        End Try
    End Function

    ''' <summary>
    ''' [取得] システム日付(年月日時分秒[スラッシュ、コロン有り])
    ''' </summary>
    ''' <param name="isFormat">日付フォーマット</param>
    ''' <returns>年月日時分秒[スラッシュ、コロン有り]の文字列形式を返します。</returns>
    ''' <remarks>isForamat=Falseの場合、年月日時分秒[スラッシュ、コロン無し]の文字列形式を返します。</remarks>
    Overrides Function GetSysDateTime(ByVal isFormat As Boolean) As String

        Dim sql As New SqlBuilder
        ' The time comes from the database server's clock, not the client's. The pattern gives 19
        ' characters, and stripping '/', ':' and the space leaves 14 digits as yyyymmddhh24miss.
        sql.AddSqlLine("Select to_char(current_timestamp, 'yyyy/mm/dd hh24:mi:ss') As DB_SYS_DATE ")


        Using reader = Me.ExecuteReader(sql.ToSql, DbExecuteMode.sqlString)
            ' The query has no FROM clause and always returns exactly one row, so the result of
            ' Read is not checked.
            reader.Read()

            If isFormat = True Then
                Return reader.ItemStr("DB_SYS_DATE")
            Else
                Return reader.ItemStr("DB_SYS_DATE").Replace("/", "").Replace(":", "").Replace(" ", "")
            End If
        End Using

    End Function

    ''' <summary>
    ''' [取得] システム日付(年月日[スラッシュ有り])
    ''' </summary>
    ''' <param name="isFormat">日付フォーマット</param>
    ''' <returns>年月日[スラッシュ有り]の文字列形式を返します。</returns>
    ''' <remarks>isForamat=Falseの場合、年月日[スラッシュ無し]の文字列形式を返します。</remarks>
    Overrides Function GetSysDate(ByVal isFormat As Boolean) As String

        Dim sql As New SqlBuilder
        ' Same server clock as GetSysDateTime, date part only. Removing the slashes leaves 8
        ' digits as yyyymmdd.
        sql.AddSqlLine("Select to_char(current_timestamp, 'yyyy/mm/dd') As DB_SYS_DATE ")

        Using reader = Me.ExecuteReader(sql.ToSql, DbExecuteMode.sqlString)
            reader.Read()

            If isFormat = True Then
                Return reader.ItemStr("DB_SYS_DATE")
            Else
                Return reader.ItemStr("DB_SYS_DATE").Replace("/", "")
            End If
        End Using

    End Function

    ''' <summary>
    ''' [取得] システム時間(時分秒[コロン有り])
    ''' </summary>
    ''' <param name="isFormat">日付フォーマット</param>
    ''' <returns>時分秒[コロン有り]の文字列形式を返します。</returns>
    ''' <remarks>isForamat=Falseの場合、時分秒[コロン無し]の文字列形式を返します。</remarks>
    Overrides Function GetSysTime(ByVal isFormat As Boolean) As String
        Dim sql As New SqlBuilder
        ' Time part only, in 24-hour form. Removing the colons leaves 6 digits as hh24miss.
        sql.AddSqlLine("Select to_char(current_timestamp, 'hh24:mi:ss') As DB_SYS_DATE ")

        Using reader = Me.ExecuteReader(sql.ToSql, DbExecuteMode.sqlString)
            reader.Read()

            If isFormat = True Then
                Return reader.ItemStr("DB_SYS_DATE")
            Else
                Return reader.ItemStr("DB_SYS_DATE").Replace(":", "")
            End If
        End Using
    End Function

    Protected Overrides Sub OnDisposable()
        ' Only the connection is released here. Readers are released by DataReaderPostgres, and
        ' the transaction is released after Commit or Rollback.
        If Not Me._cnn Is Nothing Then
            Me._cnn.Dispose()

        End If
    End Sub


    Private Sub DisposeTransaction()
        Try

            ' Errors from Dispose are ignored, so Commit or Rollback finishes once the transaction
            ' itself has already ended.
            CType(Me._trn, DbTransaction).Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetBindParameters(ByVal cmd As NpgsqlCommand, ByVal mode As DbExecuteMode)
        ' Clearing first keeps parameters from an earlier call off the command.
        cmd.Parameters.Clear()
        Select Case mode
            Case DbExecuteMode.sqlString

                For Each info As SqlBindInfo In Me.BindInfo
                    ' Npgsql rejects a parameter whose value is Nothing: an unset value goes as NULL.
                    cmd.Parameters.AddWithValue(info.BindParamName, If(info.BindParamValue, DBNull.Value))
                Next

            Case DbExecuteMode.sqlStringArray
                ' Array values must go through the indexed overload, which only OnExecuteNonQuery
                ' calls.
                Throw New BaseException("配列のバインドの場合、この処理は通りません。プログラム側の問題です。", True)

        End Select
    End Sub

    ''' <summary>
    ''' idx picks one row from every array parameter's values. Nothing in that slot is sent as
    ''' DBNull, the same as in the single-value form.
    ''' </summary>
    Private Sub SetBindParameters(ByVal cmd As NpgsqlCommand, ByVal idx As Integer, ByVal mode As DbExecuteMode)
        cmd.Parameters.Clear()
        Select Case mode
            Case DbExecuteMode.sqlString
                Throw New BaseException("単一のバインドの場合、この処理は通りません。プログラム側の問題です。", True)

            Case DbExecuteMode.sqlStringArray

                For Each info As SqlBindArrayInfo In Me.BindArrayInfo.Values()
                    cmd.Parameters.AddWithValue(info.BindParamName, If(info.BindParamValue.Item(idx), DBNull.Value))
                Next
        End Select
    End Sub

    ''' <summary>
    ''' The result is passed as subMsg into every DataAccess exception thrown by the execute
    ''' methods.
    ''' </summary>
    Private Function CreateErrorSubMessage(ByVal ex As NpgsqlException) As String
        'Errors
        Dim sb As New System.Text.StringBuilder

        ' Starts at index 1, so with zero or one error the result is an empty string.
        ' Npgsql 6 reports one error per exception, so the list holds ex alone.
        Dim errors() As NpgsqlException = {ex}
        For idx As Integer = 1 To errors.Length - 1

            With errors(idx)

                sb.Append("エラー内容：").Append(.Message).AppendLine()
            End With
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' コネクションの文字列の値を取得・設定する
    '''  Default：　空文字
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Property ConnectionString() As String
        Set(ByVal value As String)
            Me._connectionString = value
        End Set
        Get
            Return Me._connectionString
        End Get
    End Property

    ''' <summary>
    ''' Always True in this class. Subclasses may override it.
    ''' </summary>
    Public Overridable ReadOnly Property IsUseNationalChar() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Read each time a command is built, so a change applies to the next statement, not to one
    ''' already running.
    ''' </summary>
    Public Overridable Property CommandTimeout() As Integer
        Get
            Return Me._commandTimeout
        End Get
        Set(ByVal value As Integer)
            Me._commandTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' [初期化] プロパティを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub ClearProperties()
        ' Resets only the timeout. The connection string and any open transaction are left as they
        ' are.
        Me.CommandTimeout = CommandTimeoutDefault

    End Sub

End Class

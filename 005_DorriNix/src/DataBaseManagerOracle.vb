' Runs SQL against an Oracle database through one OracleConnection, with the current
' OracleTransaction kept in a field. The protected overrides implement the abstract base's hooks.
' Each command takes its SQL from the caller and its bind values from the inherited BindInfo or
' BindArrayInfo, chosen by the execute mode. Oracle errors become DataAccessLockException,
' DataAccessUniqueException or DataAccessBaseException, each carrying the SQL and bind details.
' The lock variants turn a lock failure into a False return. The connection string must be set,
' directly or through Open(String), before the connection is opened.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Text
Imports ZenneNo
Imports ZenneNo.DataAccess
Imports ZenneNo.EnumType
Imports ZenneNo.Exceptions
Imports Oracle.DataAccess.Client

Public Class DataBaseManagerOracle
    Inherits AbstractDataBaseManager

    '■Oracle用データベース接続
    Protected _cnn As OracleConnection
    ''' <summary>
    ''' Applied to _cnn on every OnOpen, so a change made through ConnectionString or Open(String)
    ''' takes effect at the next open.
    ''' </summary>
    Protected _connectionString As String

    '■Oracle用トランザクション
    Protected _trn As OracleTransaction

#Region "トランザクション制御"

    '■開始
    Protected Overrides Sub OnBeginTransaction()
        ' Requires an open connection; the transaction object stays in _trn until OnCommit or the
        ' full OnRollback.
        _trn = _cnn.BeginTransaction
    End Sub

    '■セーブポイント設定
    Protected Overrides Sub OnSave(ByVal savepointName As String)
        ' Requires a transaction begun by OnBeginTransaction; the same name is later passed to
        ' OnRollback(savepointName).
        _trn.Save(savepointName)
    End Sub

    '■ロールバック
    Protected Overrides Sub OnRollback()
        _trn.Rollback()
        ' A full rollback ends the transaction, so its object is released here; the savepoint
        ' rollback below skips this because the transaction is still in use.
        Me.DisposeTransaction()
    End Sub

    '■セーブポイントにロールバック
    Protected Overrides Sub OnRollback(ByVal savepointName As String)
        ' Undoes only the work done after the named savepoint; the transaction stays open and _trn
        ' is kept.
        _trn.Rollback(savepointName)
    End Sub

    '■コミット
    Protected Overrides Sub OnCommit()
        _trn.Commit()
        ' Released after the commit because the transaction is finished.
        Me.DisposeTransaction()
    End Sub

#End Region

    '■データベースをオープン"
    Protected Overrides Sub OnOpen()

        ' Reusing the existing object lets the manager be closed and opened again without creating
        ' a new connection.
        If _cnn Is Nothing Then
            _cnn = New OracleConnection
        End If
        _cnn.ConnectionString = _connectionString
        _cnn.Open()
    End Sub

    '■データベースをオープン"
    Public Overloads Sub Open(ByVal cnnString As String)

        ' Stores the string before the inherited Open is called, so OnOpen reads the new value
        ' from _connectionString.
        _connectionString = cnnString
        Open()
    End Sub

    '■データベースクローズ"
    Protected Overrides Sub OnClose()

        _cnn.Close()
    End Sub

    '●■リーダー取得
    Protected Overrides Function OnExecuteReader(ByVal sql As String, ByVal mode As EnumType.DbExecuteMode) As AbstractDataReader
        Dim rd As OracleDataReader = Nothing
        ' The command exists only in this block, and SetBindParameters rebuilds its parameters
        ' from the current bind lists.
        Using cmd As New OracleCommand
            cmd.Connection = _cnn
            cmd.CommandText = sql
            Me.SetBindParameters(cmd, mode)
            '以下この下の■で例外が発生したらそのままスロー
            Try
                rd = cmd.ExecuteReader()
                'ここにnew DorriNix.DataReaderOracle(rd)を書くと
                'rdが破棄されるプレッシャーに襲われる（lock~wait~rd=Me.ExecuteReaderみたいだ）
            Catch ex As OracleException

                Dim message As String = Me.CreateErrorSubMessage(ex)
                ' Error 54 or 30006 becomes DataAccessLockException, which the lock variants
                ' catch. Any other number becomes DataAccessBaseException. Both carry the SQL,
                ' mode, bind lists and the extra error text.
                Select Case CType(ex.Number, MyOracleErrorNumber)
                    Case MyOracleErrorNumber.LockWait, MyOracleErrorNumber.LockNoWait
                        Throw New DataAccessLockException(ex.Message, sql, mode, Me.BindInfo, Me.BindArrayInfo, message)
                    Case Else
                        Throw New DataAccessBaseException(ex.Message, _
                                           sql, mode, _
                                           Me.BindInfo, Me.BindArrayInfo, message)
                End Select
            End Try
        End Using
        ' Only reached when ExecuteReader succeeded, so the wrapper is given the reader it
        ' returned.
        Return New DataReaderOracle(rd)
    End Function

    ''' <summary>
    ''' Hides the inherited method so callers get DataReaderOracle without casting; the inherited
    ''' result is cast to that type.
    ''' </summary>
    Public Shadows Function ExecuteReader(ByVal sql As String, ByVal mode As EnumType.DbExecuteMode) As DataReaderOracle
        Return CType(MyBase.ExecuteReader(sql, mode), DataReaderOracle)
    End Function

    '●■ロックリーダー取得　見つからない場合Falseを返す                                          
    Protected Overrides Function OnExecuteLockReader(ByVal sql As String, _
                                                     ByVal mode As EnumType.DbExecuteMode, ByRef reader As AbstractDataReader) As Boolean
        ' A lock failure leaves reader as Nothing and returns False. Any other error is rethrown
        ' wrapped in BaseException, so only a lock failure counts as a normal outcome.
        Try
            reader = Me.OnExecuteReader(sql, mode)
            Return True
        Catch ex As Exception
            If TypeOf ex Is DataAccessLockException Then
                reader = Nothing
                Return False
            Else
                Throw New BaseException(ex, True)
            End If
        End Try
    End Function
    Public Function ExecuteLockReader(ByVal sql As String, _
                                      ByVal mode As EnumType.DbExecuteMode, ByRef reader As DataReaderOracle) As Boolean
        ' The inherited method takes an AbstractDataReader by reference, so the value passes
        ' through a variable of that type and is cast back; a Nothing result stays Nothing.
        Dim baseReader As AbstractDataReader = reader
        Dim ret As Boolean = MyBase.ExecuteLockReader(sql, mode, baseReader)
        reader = CType(baseReader, DataReaderOracle)
        Return ret
    End Function

    '●■非問い合わせ実行
    Protected Overrides Function OnExecuteNonQuery(ByVal sql As String, ByVal mode As EnumType.DbExecuteMode) As Integer
        Dim ret As Integer
        Using cmd As New OracleCommand
            cmd.Connection = _cnn
            cmd.CommandText = sql
            Me.SetBindParameters(cmd, mode)
            '以下この下の■で例外が発生したらそのままスロー
            Try
                ret = cmd.ExecuteNonQuery()

            Catch ex As OracleException

                '一意成約がかかってる時
                Dim message As String = Me.CreateErrorSubMessage(ex)
                ' Adds a unique-constraint case to the reader's mapping: error 1 becomes
                ' DataAccessUniqueException, so callers can tell a duplicate key from other
                ' failures.
                Select Case CType(ex.Number, MyOracleErrorNumber)
                    Case MyOracleErrorNumber.Unique
                        Throw New DataAccessUniqueException(ex.Message, _
                                           sql, mode, Me.BindInfo, Me.BindArrayInfo, message)
                    Case MyOracleErrorNumber.LockWait, MyOracleErrorNumber.LockNoWait
                        Throw New DataAccessLockException(ex.Message, _
                                           sql, mode, Me.BindInfo, Me.BindArrayInfo, message)
                    Case Else

                        '1:一意制約　30006：ロック待ち失敗　54：ロック失敗、その他エラー
                        Throw New DataAccessBaseException(ex.Message, _
                                          sql, mode, _
                                          Me.BindInfo, Me.BindArrayInfo, message)
                End Select
            End Try
        End Using
        ' The number of rows the driver reports as affected.
        Return ret
    End Function

    '●■ロック非問い合わせ実行（ロック失敗時は処理スキップ)  ※処理成功時True
    Protected Overrides Function OnExecuteLockNonQuery(ByVal sql As String, ByVal mode As EnumType.DbExecuteMode) As Boolean
        ' The row count is discarded. True means the statement ran; False means error 54 or 30006
        ' stopped it. Every other error is wrapped in BaseException.
        Try
            Me.OnExecuteNonQuery(sql, mode)
            Return True
        Catch ex As Exception
            If TypeOf ex Is DataAccessLockException Then
                Return False
            Else
                Throw New BaseException(ex, True)
            End If
        End Try
    End Function

    '●DBサーバのシステム日付時刻を文字列で取得
    '返値例：20090101120101
    Public Overrides Function GetSysDateTime(ByVal isFormat As Boolean) As String

        Dim sql As SqlBuilder
        sql = New SqlBuilder

        ' TO_CHAR fixes the layout, e.g. 2009/01/01 12:01:01. Dual yields exactly one row, so the
        ' single Read lands on it.
        sql.AddSqlLine("Select TO_CHAR(SYSDATE,'YYYY/MM/DD HH24:MI:SS') As DB_SYS_DATE ")
        sql.AddSqlLine("  From Dual")

        Using rd As DataReaderOracle = Me.ExecuteReader(sql.ToSql, EnumType.DbExecuteMode.modeNone)
            rd.Read()
            If isFormat = True Then
                Return rd.ItemStr("DB_SYS_DATE")
            Else
                ' Stripping the separators turns 2009/01/01 12:01:01 into 20090101120101.
                Return rd.ItemStr("DB_SYS_DATE").Replace("/", "").Replace(":", "").Replace(" ", "")
            End If
        End Using
    End Function

    '●DBサーバのシステム日付を文字列で取得
    '返値例：20090101
    Public Overrides Function GetSysDate(ByVal isFormat As Boolean) As String

        Dim sql As SqlBuilder
        sql = New SqlBuilder

        sql.AddSqlLine("Select TO_CHAR(SYSDATE,'YYYY/MM/DD') As DB_SYS_DATE ")
        sql.AddSqlLine("  From Dual")

        Using rd As DataReaderOracle = Me.ExecuteReader(sql.ToSql, EnumType.DbExecuteMode.modeNone)
            rd.Read()
            If isFormat = True Then
                Return rd.ItemStr("DB_SYS_DATE")
            Else
                ' 2009/01/01 becomes 20090101.
                Return rd.ItemStr("DB_SYS_DATE").Replace("/", "")
            End If
        End Using
    End Function

    '●DBサーバのシステム時刻を文字列で取得
    '返値例：120101　※24時間表示
    Public Overrides Function GetSysTime(ByVal isFormat As Boolean) As String

        Dim sql As SqlBuilder
        sql = New SqlBuilder

        sql.AddSqlLine("Select TO_CHAR(SYSDATE,'HH24:MI:SS') As DB_SYS_DATE ")
        sql.AddSqlLine("  From Dual")

        Using rd As DataReaderOracle = Me.ExecuteReader(sql.ToSql, EnumType.DbExecuteMode.modeNone)
            rd.Read()
            If isFormat = True Then
                Return rd.ItemStr("DB_SYS_DATE")
            Else
                ' 12:01:01 becomes 120101, still on the 24-hour clock from HH24.
                Return rd.ItemStr("DB_SYS_DATE").Replace(":", "")
            End If
        End Using
    End Function

    '●破棄処理
    Protected Overrides Sub OnDisposable()

        ' The connection exists only after the first open, so nothing is disposed if it was never
        ' opened.
        If _cnn IsNot Nothing Then
            _cnn.Dispose()
        End If
    End Sub

    Public Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
        Set(ByVal value As String)
            _connectionString = value
        End Set
    End Property

    '■トランザクション破棄
    Private Sub DisposeTransaction()
        '最後にトランザクション指定を消しておきます：破棄できたりできなかったりするけど物によって更新有りで物によって更新無しになるとかい笑えんから
        'コミットかロールバックされたら完全に処理は終わったってことよね。
        Try
            ' Any exception from Dispose is swallowed, so a completed commit or rollback is not
            ' reported as a failure.
            _trn.Dispose()
        Catch ex As Exception

        End Try

    End Sub

#Region "プライベート処理"

    '■バインドパラメータの設定
    Private Sub SetBindParameters(ByVal cmd As OracleCommand, ByVal mode As EnumType.DbExecuteMode)

        ' Clearing first keeps parameters from an earlier call off this command; modes other than
        ' single and array leave it with none.
        cmd.Parameters.Clear()
        Select Case mode
            Case EnumType.DbExecuteMode.modeSingle
                ' Binding by name means the order of BindInfo entries need not match the order of
                ' placeholders in the SQL.
                cmd.BindByName = True
                For Each info As SqlBindInfo In Me.BindInfo
                    cmd.Parameters.Add(info.BindParamName, info.BindParamValue)
                Next
            Case EnumType.DbExecuteMode.modeArray
                cmd.BindByName = True
                Dim isFirst As Boolean = True
                Dim ary As OracleParameter
                For Each bindInfoArray As SqlBindArrayInfo In Me.BindArrayInfo.Values

                    '何行バインドさせるのかOracleBindじゃいけないみたいだから変数でとっておかなきゃいけないみたいね
                    '配列バインドカウントは一列目の行数で決まるという事？
                    If isFirst = True Then
                        ' The row count of the first column sets how many times the statement
                        ' runs; e.g. three values per column execute it three times.
                        cmd.ArrayBindCount = bindInfoArray.BindParamValue.Count
                        isFirst = False
                    End If

                    '1行以上バインドさせるからTrasl俺のマッピングできないからterget差し替え
                    Dim bindType As OracleDbType
                    ' Array binding is given an explicit OracleDbType, so each listed DbType is
                    ' mapped by hand: String to Varchar2, Binary to Raw, DateTime to TimeStamp.
                    Select Case bindInfoArray.BindDbType
                        Case DbType.String
                            bindType = OracleDbType.Varchar2
                        Case DbType.Decimal
                            bindType = OracleDbType.Decimal
                        Case DbType.Int32
                            bindType = OracleDbType.Int32
                        Case DbType.Double
                            bindType = OracleDbType.Double
                        Case DbType.Single
                            bindType = OracleDbType.Single
                        Case DbType.Int16
                            bindType = OracleDbType.Int16
                        Case DbType.Int64
                            bindType = OracleDbType.Int64
                        Case DbType.Byte
                            bindType = OracleDbType.Byte
                        Case DbType.Binary
                            bindType = OracleDbType.Raw
                        Case DbType.DateTime
                            bindType = OracleDbType.TimeStamp
                    End Select
                    ary = cmd.Parameters.Add(bindInfoArray.BindParamName, bindType, ParameterDirection.Input)
                    ' The whole list becomes one array value, with one element per execution.
                    ary.Value = bindInfoArray.BindParamValue.ToArray

                Next
        End Select
    End Sub

    '■エラーメッセージスタック作成
    Private Function CreateErrorSubMessage(ByVal ex As OracleException) As String

        Dim sb As New StringBuilder
        Dim key As OracleError
        Dim i As Integer
        ' Starts at index 1, so the entry at index 0 is not listed and an exception with one error
        ' gives an empty string. Each line shows the 1-based array row, e.g. ArrayBindIndex 4
        ' printed as 00005, and that row's message.
        For i = 1 To ex.Errors.Count - 1
            key = ex.Errors(i)
            sb.Append("配列番号(1～N)：").Append((key.ArrayBindIndex + 1).ToString("00000")).Append("　")
            sb.Append("エラー内容：").Append(key.Message).AppendLine()
        Next
        Return sb.ToString
    End Function

#End Region

    ''' <summary>
    ''' Values are compared with OracleException.Number to choose the exception type the execute
    ''' methods raise.
    ''' </summary>
    Private Enum MyOracleErrorNumber As Integer
        Unique = 1                  '一意制約
        LockNoWait = 54             'ロック失敗
        LockWait = 30006            'ロック待ち失敗
        NoConnect = 3114            '接続エラー
    End Enum

End Class

' Supplies the Oracle-specific SQL for a generic entity manager. A derived class writes the plain
' select for one entity, and this class appends the FOR UPDATE clause. It also builds the table
' lock and truncate statements and runs them through the manager from GetDatabaseManager. In the
' retrying TableLock, a lock failure is absorbed by the lock variant of the execute call on every
' attempt but the last.
Option Strict On
Option Explicit On
Option Infer Off

Imports ZenneNo
Imports ZenneNo.DataAccess
Imports ZenneNo.Exceptions

Public MustInherit Class DatabaseEntityManagerOracle(Of entityType)
    Inherits ZenneNo.Manager.DatabaseEntityManagerBase(Of entityType)

    '■取得SQL■　Readメソッド用の単体のエンティティをSQLを返す
    'entity：対象のエンティティ
    Protected MustOverride Sub ReadEntitySql(ByVal entity As Object, _
                                   ByRef sql As SqlBuilder)

    '■取得SQL■　Readメソッド用の単体のエンティティをSQLを返す（親クラスからの呼び出しポイント：ロックSQL作成のため）
    'entity：対象のエンティティ
    Protected Overrides Sub ReadEntityBaseSql(ByVal entity As Object, _
                                              ByRef sql As SqlBuilder, _
                                              ByVal isLock As Boolean, ByVal wait As Integer)
        '取得SQL作成
        ReadEntitySql(entity, sql)

        'ロックSQL加算する
        AppendLockSql(sql, isLock, wait)
    End Sub

    '■ロックSQL加算■
    'isLock：ロックをかけるかどうか
    Protected Overrides Sub AppendLockSql(ByRef sql As SqlBuilder, ByVal isLock As Boolean, ByVal wait As Integer)
        'ロックする？
        If isLock Then

            ' A wait of zero or less fails at once with NoWait. A positive value, e.g. 5, gives
            ' For Update Wait 5, which waits up to that many seconds for the row lock.
            If wait <= 0 Then

                sql.AddSqlLine("For Update NoWait")
            Else

                sql.AddSqlLine("For Update Wait " & CStr(wait))
            End If
        End If
    End Sub

    '■テーブルロック
    Public Overrides Sub TableLock()
        Dim sql As SqlBuilder = New SqlBuilder()

        sql.Clear()
        ' NoWait makes a lock held elsewhere fail immediately, and the manager raises
        ' DataAccessLockException.
        sql.AddSqlLine("Lock Table " & GetMyTableNmae() & " In Exclusive Mode NoWait")
        GetDatabaseManager.ExecuteNonQuery(sql.ToSql, EnumType.DbExecuteMode.modeNone)
    End Sub

    '■テーブルロック（ロック失敗時リトライ有り）
    'tryNum：リトライの数
    'wait：リトライ毎のウエイト（msec)
    Public Overrides Sub TableLock(ByVal tryNum As Integer, ByVal wait As Integer)
        Dim sql As SqlBuilder = New SqlBuilder()
        Dim cnt As Integer

        sql.Clear()
        sql.AddSqlLine("Lock Table " & GetMyTableNmae() & " In Exclusive Mode NoWait")
        ' With tryNum 3, attempts one and two use the lock variant, which returns False on a lock
        ' failure, and each is followed by a pause of wait milliseconds. Attempt three runs
        ' normally, so its failure is thrown. A tryNum of zero or less runs nothing.
        For cnt = 1 To tryNum
            If cnt < tryNum Then
                If GetDatabaseManager.ExecuteLockNonQuery(sql.ToSql, EnumType.DbExecuteMode.modeNone) = True Then
                    Return

                End If
            Else
                '最後の1回だけはまさかのロック解除とか考えずに通常実行
                GetDatabaseManager.ExecuteNonQuery(sql.ToSql, EnumType.DbExecuteMode.modeNone)
            End If
            Threading.Thread.Sleep(wait)
        Next
    End Sub

    '■テーブルトランケート
    Public Overrides Sub Truncate()
        Dim sql As SqlBuilder = New SqlBuilder()

        sql.Clear()
        ' In Oracle, Truncate is DDL and commits implicitly, so a transaction rollback cannot undo
        ' it.
        sql.AddSqlLine("Truncate Table " & GetMyTableNmae())
        GetDatabaseManager.ExecuteNonQuery(sql.ToSql, EnumType.DbExecuteMode.modeNone)
    End Sub

End Class

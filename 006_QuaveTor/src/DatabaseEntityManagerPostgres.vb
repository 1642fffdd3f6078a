' Base for per-entity managers on PostgreSQL. A subclass supplies the SELECT for its entity, and
' this class appends the row-lock clause and provides table lock and truncate statements. All of
' these go through the entity's database manager with no bind values. PostgreSQL allows LOCK TABLE
' only inside a transaction, so the table-lock methods need one already open.
Imports ZenneNo.DataAccess
Imports ZenneNo.EnumType
Imports ZenneNo.Exceptions

Public MustInherit Class DatabaseEntityManagerPostgres(Of entityType)
    Inherits ZenneNo.Manager.DatabaseEntityManagerBase(Of entityType)

    Protected Overrides Sub ReadEntityBaseSql(ByVal entity As Object, ByRef sql As SqlBuilder, ByVal isLock As Boolean, ByVal wait As Integer)
        ' The lock clause is appended after the subclass SQL, so that SQL must end where FOR
        ' UPDATE is valid.
        Me.ReadEntitySql(entity, sql)

        Me.AppendLockSql(sql, isLock, wait)
    End Sub

    Protected MustOverride Sub ReadEntitySql(ByVal entity As Object, ByRef sql As SqlBuilder)

    Protected Overrides Sub AppendLockSql(ByRef sql As ZenneNo.DataAccess.SqlBuilder, ByVal isLock As Boolean, ByVal wait As Integer)
        ' wait only acts as a switch here. Zero or less gives NOWAIT, which fails at once with a
        ' lock error. Any positive value waits with no limit set by this clause.
        If (isLock AndAlso wait <= 0) Then
            'NOWAIT仕様の場合
            sql.AddSqlLine("For Update NoWait")
        ElseIf (isLock AndAlso wait > 0) Then
            'ロックされるまで待つ場合
            sql.AddSqlLine("For Update")
        End If
    End Sub

    ''' <summary>
    ''' テーブルのロック処理を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub TableLock()
        Dim sql As New SqlBuilder
        sql.Clear()
        ' NoWait makes an already-held lock raise an error at once. That error is mapped to
        ' DataAccessLockException and stops processing.
        sql.AddSqlLine("Lock Table " & Me.GetMyTableNmae & " In Exclusive Mode NoWait")
        Me.GetDatabaseManager.ExecuteNonQuery(sql.ToSql, DbExecuteMode.sqlNone)
    End Sub

    ''' <summary>
    ''' テーブルのロック処理を行います。
    ''' </summary>
    ''' <param name="tryNum">試行回数</param>
    ''' <param name="wait">ロック取得成功できなかった場合の、処理待機時間(ミリ秒)</param>
    ''' <remarks></remarks>
    Public Overrides Sub TableLock(ByVal tryNum As Integer, ByVal wait As Integer)
        Dim sql As New SqlBuilder
        sql.Clear()
        sql.AddSqlLine("Lock Table " & Me.GetMyTableNmae & " In Exclusive Mode NoWait")

        ' Example with tryNum = 3: attempts 1 and 2 are quiet and return False on a lock failure,
        ' while attempt 3 throws. With tryNum of 0 or less, nothing runs.
        For i As Integer = 1 To tryNum
            If (i < tryNum) Then
                'ロック例外になっても処理ストップしない
                ' A failed statement aborts the whole PostgreSQL transaction, so a quiet attempt
                ' runs under a savepoint that its failure goes back to.
                Me.GetDatabaseManager.Save("TABLE_LOCK")
                If Me.GetDatabaseManager.ExecuteLockNonQuery(sql.ToSql, DbExecuteMode.sqlNone) = True Then
                    ' On success the loop ends without sleeping. The savepoint stays in place and
                    ' the lock is held until the transaction ends.
                    Exit For
                End If
                ' A failed statement aborts a PostgreSQL transaction, and rolling back to the
                ' savepoint clears that state so the next LOCK TABLE can run.
                Me.GetDatabaseManager.Rollback("TABLE_LOCK")
            Else
                'ロック例外は処理ストップ
                Me.GetDatabaseManager.ExecuteNonQuery(sql.ToSql, DbExecuteMode.sqlNone)
            End If

            ' After a failed quiet attempt, the thread pauses for wait milliseconds before trying
            ' again.
            System.Threading.Thread.Sleep(wait)

        Next
    End Sub

    ''' <summary>
    ''' テーブルのトランケート処理を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Truncate()
        Dim sql As New SqlBuilder
        sql.Clear()
        ' Removes all rows in one statement, and the affected-row count is not used. The table
        ' name is concatenated directly into the SQL.
        sql.AddSqlLine("Truncate Table " & Me.GetMyTableNmae)
        Me.GetDatabaseManager.ExecuteNonQuery(sql.ToSql, DbExecuteMode.sqlNone)
    End Sub

End Class

Imports DorriNix
Imports QuaveTor
Imports Xunit
Imports ZenneNo.DataAccess
Imports ZenneNo.EnumType
Imports ZenneNo.Exceptions

''' <summary>
''' The database managers as the program's MyPostgresManager / MyOracleManager open them and its
''' entity managers call them: binds through SqlBuilder and AddBindInfo, columns read by upper-case
''' name. Rows of their own (hanyo_code TEST_T2_DA…) are removed afterwards.
''' </summary>
Public Class DataAccessTests
    Implements IDisposable

    ' as MyPostgresManager.MyOpen builds it with the built-in account on port 59626
    Friend Const PgConnection As String = "Server=127.0.0.1;Port=59626;Database=scmain;Encoding=UTF-8;User Id=scmain;Password=YOUR_DB_PASSWORD"
    ' as MyOracleManager.MyOpen builds it without a connection file (no data source)
    Friend Const OraConnection As String = "user id=SPS_MAIN;password=YOUR_DB_PASSWORD;Pooling=false"
    ''' <summary>
    ''' Prefix of the codes these tests write. DeleteRows matches it with LIKE, so TEST_T2_DA_NONE
    ''' is covered too.
    ''' </summary>
    Private Const Code As String = "TEST_T2_DA"

    ''' <summary>
    ''' The caller owns the returned manager and disposes it through Using.
    ''' </summary>
    Friend Shared Function OpenPg() As DataBaseManagerPostgres
        Dim db As New DataBaseManagerPostgres
        db.Open(PgConnection)
        Return db
    End Function

    ''' <summary>
    ''' Opened like the Postgres one. Callers dispose it the same way.
    ''' </summary>
    Friend Shared Function OpenOra() As DataBaseManagerOracle
        Dim db As New DataBaseManagerOracle
        db.Open(OraConnection)
        Return db
    End Function

    ''' <summary>A builder holding one single bind, the way easy-register fills it.</summary>
    Friend Shared Function Bound(ByVal name As String, ByVal value As Object, ParamArray lines() As String) As SqlBuilder
        ' The lines are added in the given order.
        Dim sql As New SqlBuilder
        For Each l In lines
            sql.AddSqlLine(l)
        Next
        ' The item's name must match the :name placeholder in the lines, as "P" does for :P in
        ' DeleteRows.
        sql.AddEasyRegisterItem(name, value, DbType.String, True)
        Return sql
    End Function

    ''' <summary>Deletes the m_hanyo_m / m_hanyo_h rows whose code starts with prefix, on both sides (the Oracle side's tables are its own).</summary>
    Friend Shared Sub DeleteRows(ByVal prefix As String)
        ' Each manager is disposed once both of its tables are cleared.
        For Each db As AbstractDataBaseManager In {OpenPg(), OpenOra()}
            Using db
                For Each table In {"m_hanyo_m", "m_hanyo_h"}
                    ' "%" is appended so that every code starting with the prefix matches.
                    Dim sql = Bound("P", prefix & "%", "DELETE FROM " & table & " WHERE hanyo_code LIKE :P")
                    ' AddBindInfo is called on the manager before each DbExecuteMode.Bind
                    ' execution. Every bound statement in this file keeps that order.
                    db.AddBindInfo(sql)
                    db.ExecuteNonQuery(sql.ToSql, DbExecuteMode.Bind)
                Next
            End Using
        Next
    End Sub

    Public Sub New()
        ' Clearing first keeps rows left by an aborted run from causing unique violations.
        DeleteRows(Code)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clearing again leaves no test rows behind.
        DeleteRows(Code)
    End Sub

    Private Shared Function InsertSql(ByVal key As Integer, ByVal naiyo As String) As SqlBuilder
        ' Insert reads the statement and the execute mode from this builder through ToSqlEsRg and
        ' EsRgDbExecuteMode.
        Dim sql As New SqlBuilder With {.EasyRegisterMode = SqlBuilder.EasyRegisterModeList.BindInsert, .EasyRegisterTable = "M_HANYO_M"}
        sql.AddEasyRegisterItem("HANYO_CODE", Code, DbType.String, True)
        sql.AddEasyRegisterItem("HANYO_KEY", key, DbType.Int32, True)
        sql.AddEasyRegisterItem("NAIYO1_CHAR", naiyo, DbType.String, False)
        ' The column is bound as Nothing, and ItemStr later reads it back as "".
        sql.AddEasyRegisterItem("NAIYO2_CHAR", Nothing, DbType.String, False)
        Return sql
    End Function

    Private Shared Function Insert(ByVal db As AbstractDataBaseManager, ByVal key As Integer, ByVal naiyo As String) As Integer
        Dim sql = InsertSql(key, naiyo)
        db.AddBindInfo(sql)
        ' Returns the affected row count, which is 1 for one insert.
        Return db.ExecuteNonQuery(sql.ToSqlEsRg, sql.EsRgDbExecuteMode)
    End Function

    <Fact>
    Public Sub PostgresWritesAndReadsBoundRowsByUpperCaseName()
        Using db = OpenPg()
            Assert.Equal(1, Insert(db, 1, "内容"))
            Dim sql = Bound("HANYO_CODE", Code, "SELECT * FROM m_hanyo_m", " WHERE hanyo_code = :HANYO_CODE")
            db.AddBindInfo(sql)
            Using rd = db.ExecuteReader(sql.ToSql, DbExecuteMode.Bind)
                Assert.True(rd.HasRows)
                Assert.True(rd.Read())
                ' Columns are read by upper-case name although the query names the table in lower
                ' case.
                Assert.Equal(1, rd.ItemInt("HANYO_KEY"))
                Assert.Equal("内容", rd.ItemStr("NAIYO1_CHAR"))
                Assert.Equal("", rd.ItemStr("NAIYO2_CHAR"))
                ' A second Read returning False proves that exactly one row matched.
                Assert.False(rd.Read())
            End Using
            ' the server clock after a bound statement, as the program stamps rows
            Assert.Matches("^\d{4}/\d{2}/\d{2} \d{2}:\d{2}:\d{2}$", db.GetSysDateTime(True))
            ' With False the clock comes as digits only: 14 for date and time, 8 for the date.
            Assert.Matches("^\d{14}$", db.GetSysDateTime(False))
            Assert.Matches("^\d{8}$", db.GetSysDate(False))
            Assert.Matches("^\d{2}:\d{2}:\d{2}$", db.GetSysTime(True))
        End Using
    End Sub

    <Fact>
    Public Sub PostgresUniqueViolationAndHeldLockRaiseTheirExceptions()
        ' Two connections: holder takes the row lock and db runs into it.
        Using holder = OpenPg(), db = OpenPg()
            Insert(db, 1, "a")
            ' The same code and key a second time breaks uniqueness.
            Assert.Throws(Of DataAccessUniqueException)(Sub() Insert(db, 1, "b"))

            ' The transaction keeps the FOR UPDATE lock after the reader is disposed.
            holder.BeginTransaction()
            Try
                Dim lockSql = Bound("HANYO_CODE", Code, "SELECT * FROM m_hanyo_m WHERE hanyo_code = :HANYO_CODE", "FOR UPDATE NOWAIT")
                holder.AddBindInfo(lockSql)
                holder.ExecuteReader(lockSql.ToSql, DbExecuteMode.Bind).Dispose()

                db.AddBindInfo(lockSql)
                ' ExecuteReader throws on the held lock.
                Assert.Throws(Of DataAccessLockException)(Sub() db.ExecuteReader(lockSql.ToSql, DbExecuteMode.Bind))
                Dim reader As DataReaderPostgres = Nothing
                ' ExecuteLockReader reports the held lock by returning False and leaving reader as
                ' Nothing.
                Assert.False(db.ExecuteLockReader(lockSql.ToSql, DbExecuteMode.Bind, reader))
                Assert.Null(reader)

                db.BeginTransaction()
                Try
                    ' On Postgres the refused table lock throws through ExecuteNonQuery.
                    Assert.Throws(Of DataAccessLockException)(Sub() db.ExecuteNonQuery("LOCK TABLE m_hanyo_m IN EXCLUSIVE MODE NOWAIT", DbExecuteMode.Normal))
                Finally
                    ' Rolling back in Finally releases the locks even when an assertion fails, so
                    ' the cleanup in Dispose can delete the rows.
                    db.Rollback()
                End Try
            Finally
                holder.Rollback()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OracleStandInRunsTheProgramsOracleForms()
        Using db = OpenOra()
            ' Keys 1 and 2, so the descending sort puts key 2 first.
            Assert.Equal(1, Insert(db, 1, "古い"))
            Assert.Equal(1, Insert(db, 2, "新しい"))
            ' the ROWNUM form of OraEntityManagerPub.GetHakoDate: sort inside, first row outside
            Dim top = Bound("HANYO_CODE", Code, "SELECT NAIYO1_CHAR", "FROM (", "    SELECT NAIYO1_CHAR", "    FROM M_HANYO_M",
                            "    WHERE HANYO_CODE = :HANYO_CODE", "    ORDER BY HANYO_KEY DESC", ")", "WHERE ROWNUM <= 1")
            db.AddBindInfo(top)
            Using rd = db.ExecuteReader(top.ToSql, DbExecuteMode.Bind)
                Assert.True(rd.Read())
                Assert.Equal("新しい", rd.ItemStr("NAIYO1_CHAR"))
                Assert.False(rd.Read())
            End Using
            ' the NVL form of GetNextSequence, on a code with rows and on one without
            For Each c In {Code, Code & "_NONE"}
                ' For the code with keys 1 and 2, MAX is 2 and VAL is 3. For the code without rows
                ' MAX is NULL, NVL turns it into 0, and VAL is 1.
                Dim nvl = Bound("HANYO_CODE", c, "SELECT NVL(MAX(HANYO_KEY), 0) + 1 AS VAL", "  FROM M_HANYO_M WHERE HANYO_CODE = :HANYO_CODE")
                db.AddBindInfo(nvl)
                Using rd = db.ExecuteReader(nvl.ToSql, DbExecuteMode.Bind)
                    ' MAX with no GROUP BY yields one row even when nothing matches.
                    rd.Read()
                    Assert.Equal(If(c = Code, 3, 1), rd.ItemInt("VAL"))
                End Using
            Next
            ' SYSDATE from DUAL
            Dim now = db.GetSysDateTime(True)
            Assert.Matches("^\d{4}/\d{2}/\d{2} \d{2}:\d{2}:\d{2}$", now)
            Assert.Matches("^\d{14}$", db.GetSysDateTime(False))
            ' The date part of the same clock with the slashes removed. The two can differ only if
            ' the calls straddle midnight.
            Assert.Equal(now.Substring(0, 10).Replace("/", ""), db.GetSysDate(False))
            Assert.Matches("^\d{2}:\d{2}:\d{2}$", db.GetSysTime(True))
        End Using
    End Sub

    <Fact>
    Public Sub OracleStandInRaisesUniqueAndLockExceptions()
        Using holder = OpenOra(), db = OpenOra()
            Insert(db, 1, "a")
            Assert.Throws(Of DataAccessUniqueException)(Sub() Insert(db, 1, "b"))

            holder.BeginTransaction()
            Try
                Dim lockSql = Bound("HANYO_CODE", Code, "SELECT * FROM M_HANYO_M WHERE HANYO_CODE = :HANYO_CODE", "FOR UPDATE NOWAIT")
                holder.AddBindInfo(lockSql)
                holder.ExecuteReader(lockSql.ToSql, DbExecuteMode.Bind).Dispose()

                db.AddBindInfo(lockSql)
                Assert.Throws(Of DataAccessLockException)(Sub() db.ExecuteReader(lockSql.ToSql, DbExecuteMode.Bind))
                Dim reader As DataReaderOracle = Nothing
                Assert.False(db.ExecuteLockReader(lockSql.ToSql, DbExecuteMode.Bind, reader))
                Assert.Null(reader)
                db.BeginTransaction()
                Try
                    ' On this side ExecuteLockNonQuery reports the refused table lock by returning
                    ' False.
                    Assert.False(db.ExecuteLockNonQuery("LOCK TABLE M_HANYO_M IN EXCLUSIVE MODE NOWAIT", DbExecuteMode.Normal))
                Finally
                    db.Rollback()
                End Try
            Finally
                holder.Rollback()
            End Try
        End Using
    End Sub

End Class

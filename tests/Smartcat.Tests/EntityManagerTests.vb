Imports DorriNix
Imports QuaveTor
Imports Xunit
Imports ZenneNo.DataAccess
Imports ZenneNo.Exceptions
Imports ZenneNo.Manager

''' <summary>
''' DatabaseEntityManagerBase through QuaveTor's and DorriNix's entity managers, for an entity of
''' m_hanyo_h (rows TEST_T2_EM… of their own), and PrintEntityManagerBase as designed: a print
''' manager that reads its entity list for a search value.
''' </summary>
Public Class EntityManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Every row these tests write has a code starting with this prefix. The constructor and
    ''' Dispose delete rows by it, so each test starts and ends with none of its own rows in the
    ''' shared table.
    ''' </summary>
    Private Const Code As String = "TEST_T2_EM"
    ''' <summary>
    ''' Each connection Open creates is kept here so Dispose can close it, even when a test fails
    ''' partway through.
    ''' </summary>
    Private ReadOnly _dbs As New List(Of AbstractDataBaseManager)

    Public Class HanyoH
        Public Property HanyoCode As String
        Public Property AddDateTime As String
        Public Property UpdDateTime As String
        Public Property HanyoName As String
    End Class

    ' the subclass parts the program's entity managers write: columns, read SQL, row copy
    Private Shared Sub Register(ByVal entity As Object, ByVal sql As SqlBuilder)
        ' Adds the same four columns whatever the mode, so insert, update and delete all build
        ' from one item list. HANYO_CODE is the only item passed True as the last argument, the
        ' same flag ReadSql gives it.
        Dim e = DirectCast(entity, HanyoH)
        sql.AddEasyRegisterItem("HANYO_CODE", e.HanyoCode, DbType.String, True)
        sql.AddEasyRegisterItem("ADD_DATE_TIME", e.AddDateTime, DbType.String, False)
        sql.AddEasyRegisterItem("UPD_DATE_TIME", e.UpdDateTime, DbType.String, False)
        sql.AddEasyRegisterItem("HANYO_NAME", e.HanyoName, DbType.String, False)
    End Sub

    Private Shared Sub ReadSql(ByVal table As String, ByVal entity As Object, ByVal sql As SqlBuilder)
        ' The table name comes from the caller's Table field, so a manager pointed at another
        ' table reads from it too. The single row is picked by the bound :HANYO_CODE.
        sql.AddSqlLine("SELECT * FROM " & table & " WHERE HANYO_CODE = :HANYO_CODE")
        sql.AddEasyRegisterItem("HANYO_CODE", DirectCast(entity, HanyoH).HanyoCode, DbType.String, True)
    End Sub

    Private Shared Sub Write(ByVal entity As Object, ByVal rd As AbstractDataReader)
        Dim e = DirectCast(entity, HanyoH)
        ' Columns are copied by name. The first test expects a name stored as Nothing to come back
        ' from ItemStr as an empty string.
        e.HanyoCode = rd.ItemStr("HANYO_CODE")
        e.AddDateTime = rd.ItemStr("ADD_DATE_TIME")
        e.UpdDateTime = rd.ItemStr("UPD_DATE_TIME")
        e.HanyoName = rd.ItemStr("HANYO_NAME")
    End Sub

    Private Shared Function ListSql(ByVal table As String, ByVal prefix As String) As SqlBuilder
        ' The prefix gets "%" so LIKE matches every code that starts with it. For example, Code
        ' binds "TEST_T2_EM%", matching TEST_T2_EM1 to TEST_T2_EM3. ORDER BY puts them in code
        ' order, which the list assertions rely on.
        Return DataAccessTests.Bound("P", prefix & "%", "SELECT * FROM " & table & " WHERE HANYO_CODE LIKE :P ORDER BY HANYO_CODE")
    End Function

    ''' <summary>
    ''' Lets the tests and HanyoPrintManager read a code-prefixed list without knowing which
    ''' database manager they hold.
    ''' </summary>
    Public Interface IHanyoManager
        Function ReadList(ByVal prefix As String) As List(Of HanyoH)
    End Interface

    ''' <summary>
    ''' Postgres manager whose hooks all forward to the shared helpers above. Its connection and
    ''' table are public fields that the test sets after construction.
    ''' </summary>
    Public Class PgHanyoManager
        Inherits DatabaseEntityManagerPostgres(Of HanyoH)
        Implements IHanyoManager
        Public Db As DataBaseManagerPostgres
        ''' <summary>
        ''' The truncate test points this at a session-only table before any call, so every later
        ''' statement built from Table uses that table.
        ''' </summary>
        Public Table As String = "M_HANYO_H"
        Protected Overrides Sub RegisterEntity(entity As Object, sql As SqlBuilder, mode As EasyRgMode)
            Register(entity, sql)
        End Sub
        Protected Overrides Sub ReadEntitySql(entity As Object, ByRef sql As SqlBuilder)
            ReadSql(Table, entity, sql)
        End Sub
        Protected Overrides Sub ReadEntityWrite(entity As Object, reader As AbstractDataReader)
            Write(entity, reader)
        End Sub
        Protected Overrides Function GetDatabaseManager() As AbstractDataBaseManager
            Return Db
        End Function
        ''' <summary>
        ''' Returns the current Table, not a fixed name, so a changed Table applies here as well.
        ''' </summary>
        Protected Overrides Function GetMyTableNmae() As String
            Return Table
        End Function
        Public Function ReadList(prefix As String) As List(Of HanyoH) Implements IHanyoManager.ReadList
            Return MyCreateEntityList(ListSql(Table, prefix))
        End Function
    End Class

    ''' <summary>
    ''' Same wiring as PgHanyoManager, on the Oracle base class and connection.
    ''' </summary>
    Public Class OraHanyoManager
        Inherits DatabaseEntityManagerOracle(Of HanyoH)
        Implements IHanyoManager
        Public Db As DataBaseManagerOracle
        Public Table As String = "M_HANYO_H"
        Protected Overrides Sub RegisterEntity(entity As Object, sql As SqlBuilder, mode As EasyRgMode)
            Register(entity, sql)
        End Sub
        Protected Overrides Sub ReadEntitySql(entity As Object, ByRef sql As SqlBuilder)
            ReadSql(Table, entity, sql)
        End Sub
        Protected Overrides Sub ReadEntityWrite(entity As Object, reader As AbstractDataReader)
            Write(entity, reader)
        End Sub
        Protected Overrides Function GetDatabaseManager() As AbstractDataBaseManager
            Return Db
        End Function
        Protected Overrides Function GetMyTableNmae() As String
            Return Table
        End Function
        Public Function ReadList(prefix As String) As List(Of HanyoH) Implements IHanyoManager.ReadList
            Return MyCreateEntityList(ListSql(Table, prefix))
        End Function
    End Class

    ''' <summary>A print manager as designed: the search value in, the rows to print out.</summary>
    Public Class HanyoPrintManager
        Inherits PrintEntityManagerBase(Of String, List(Of HanyoH))
        ''' <summary>
        ''' Must be set before ReadPrintEntityList is called. The rows printed are whatever this
        ''' manager's current table holds.
        ''' </summary>
        Public Manager As IHanyoManager
        Public Overrides Function ReadPrintEntityList(sEntity As String) As List(Of HanyoH)
            ' The search value is used as the code prefix, so "TEST_T2_EM" returns every row of
            ' this class.
            Return Manager.ReadList(sEntity)
        End Function
    End Class

    ''' <summary>An entity manager of the kind on a connection of its own, closed at Dispose.</summary>
    Private Function Open(ByVal kind As String) As DatabaseEntityManagerBase(Of HanyoH)
        ' Any kind other than "pg" opens Oracle. The connection is registered in _dbs before the
        ' manager is returned, so Dispose closes it.
        If kind = "pg" Then
            Dim db = DataAccessTests.OpenPg()
            _dbs.Add(db)
            Return New PgHanyoManager With {.Db = db}
        End If
        Dim ora = DataAccessTests.OpenOra()
        _dbs.Add(ora)
        Return New OraHanyoManager With {.Db = ora}
    End Function

    Private Shared Function Db(ByVal m As DatabaseEntityManagerBase(Of HanyoH)) As AbstractDataBaseManager
        ' Any manager that is not a PgHanyoManager is cast as an OraHanyoManager, so this only
        ' handles the two kinds Open creates.
        Return If(TypeOf m Is PgHanyoManager, DirectCast(m, PgHanyoManager).Db, CType(DirectCast(m, OraHanyoManager).Db, AbstractDataBaseManager))
    End Function

    Private Shared Function Entity(ByVal suffix As String, Optional ByVal name As String = Nothing) As HanyoH
        ' UpdDateTime is left Nothing, and the name is Nothing unless given.
        Return New HanyoH With {.HanyoCode = Code & suffix, .AddDateTime = "2024/01/02 03:04:05", .HanyoName = name}
    End Function

    Public Sub New()
        ' Clears rows left behind by an earlier run, since each test gets a fresh instance of this
        ' class.
        DataAccessTests.DeleteRows(Code)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each d In _dbs
            d.Dispose()
        Next
        DataAccessTests.DeleteRows(Code)
    End Sub

    ''' <summary>
    ''' Runs the insert, read, update and delete calls of the entity manager against each database
    ''' kind, checking returned row counts.
    ''' </summary>
    <Theory>
    <InlineData("pg")>
    <InlineData("ora")>
    Public Sub InsertsReadsUpdatesAndDeletesEntities(ByVal kind As String)
        Dim m = Open(kind)
        Assert.Equal(1, m.InsertEntity(Entity("1")))

        Dim read As New HanyoH With {.HanyoCode = Code & "1"}
        ' False reads without a row lock. The lock test passes True for a lock read that fails at
        ' once.
        Assert.True(m.ReadEntity(read, False))
        Assert.Equal("2024/01/02 03:04:05", read.AddDateTime)
        ' The name was inserted as Nothing and is expected back as an empty string.
        Assert.Equal("", read.HanyoName)

        read.HanyoName = "名前"
        Assert.Equal(1, m.UpdateEntity(read))
        Dim again As New HanyoH With {.HanyoCode = Code & "1"}
        m.ReadEntity(again, False)
        Assert.Equal("名前", again.HanyoName)

        ' lists bind one row per entity; an empty list runs nothing
        Dim two As New List(Of HanyoH) From {Entity("2", "二"), Entity("3", "三")}
        ' An empty list is expected to return 0 rows.
        Assert.Equal(0, m.InsertEntityList(New List(Of HanyoH)))
        Assert.Equal(2, m.InsertEntityList(two))
        two(0).HanyoName = "に"
        ' Writing Nothing back is expected to read back as "" in the list below.
        two(1).HanyoName = Nothing
        Assert.Equal(2, m.UpdateEntityList(two))
        Dim got = DirectCast(m, IHanyoManager).ReadList(Code)
        ' Code order is 1, 2, 3, so the names are the updated row 1, then "に", then the cleared
        ' row 3.
        Assert.Equal({"名前", "に", ""}, got.Select(Function(e) e.HanyoName))

        Assert.Equal(2, m.DeleteEntityList(two))
        Assert.Equal(1, m.DeleteEntity(read))
        Dim gone As New HanyoH With {.HanyoCode = Code & "1", .HanyoName = "残る"}
        ' A missing row returns False and leaves the entity's fields as they were.
        Assert.False(m.ReadEntity(gone, False))
        Assert.Equal("残る", gone.HanyoName)
        Assert.Empty(DirectCast(m, IHanyoManager).ReadList(Code))
    End Sub

    ''' <summary>
    ''' The holder's transaction keeps a row lock on m's row while m tries each lock form and
    ''' expects DataAccessLockException.
    ''' </summary>
    <Theory>
    <InlineData("pg")>
    <InlineData("ora")>
    Public Sub LocksFailAtOnceWhileAnotherConnectionHoldsTheRow(ByVal kind As String)
        ' Two managers, each on its own connection, so the holder's lock really blocks m.
        Dim holder = Open(kind), m = Open(kind)
        m.InsertEntity(Entity("1", "行"))
        Dim e As New HanyoH With {.HanyoCode = Code & "1"}
        ' The lock taken by the holder's read lasts until this transaction is rolled back.
        Db(holder).BeginTransaction()
        Try
            ' a lock read that may wait gets the free row
            Assert.True(holder.ReadEntity(e, 5))
            Assert.Equal("行", e.HanyoName)

            ' True asks for a lock that does not wait, so the held row raises the lock exception
            ' at once.
            Assert.Throws(Of DataAccessLockException)(Sub() m.ReadEntity(e, True))
            ' A plain read is not blocked by another connection's row lock.
            Assert.True(m.ReadEntity(e, False))
            If kind = "ora" Then
                Dim watch = Stopwatch.StartNew()
                Assert.Throws(Of DataAccessLockException)(Sub() m.ReadEntity(e, 1))
                ' The call with 1 is expected to wait about a second before failing: at least 900
                ' ms, at most 5000.
                Assert.InRange(watch.ElapsedMilliseconds, 900, 5000)
            End If

            Db(m).BeginTransaction()
            Try
                ' m's table lock cannot be taken while the holder still locks a row of the table.
                Assert.Throws(Of DataAccessLockException)(Sub() m.TableLock())
            Finally
                Db(m).Rollback()
            End Try
            ' the tries before the last one pass over a lock failure; the last one raises it
            Db(m).BeginTransaction()
            Try
                ' The holder never releases during these tries, so every try fails.
                Assert.Throws(Of DataAccessLockException)(Sub() m.TableLock(3, 10))
            Finally
                Db(m).Rollback()
            End Try
            ' a lock released while the tries go on is taken
            Db(m).BeginTransaction()
            Try
                ' After 300 ms the background task rolls the holder back while m is still trying.
                ' TableLock(100, 20) must keep trying past that point to succeed.
                Dim release = Threading.Tasks.Task.Run(Sub()
                                                           Threading.Thread.Sleep(300)
                                                           Db(holder).Rollback()
                                                       End Sub)
                m.TableLock(100, 20)
                ' Waiting on the task also raises any exception thrown by its rollback.
                release.Wait()
            Finally
                Db(m).Rollback()
            End Try
        Finally
            Try
                ' The task may already have rolled the holder back, so a failure of this second
                ' rollback is ignored.
                Db(holder).Rollback()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Fills a session-only copy of the table, reads it through the print manager, then truncates
    ''' it.
    ''' </summary>
    <Theory>
    <InlineData("pg")>
    <InlineData("ora")>
    Public Sub TruncateEmptiesTheTableThePrintManagerReads(ByVal kind As String)
        Dim m = Open(kind)
        ' a session's own copy of m_hanyo_h, so the shared table keeps its rows
        Db(m).ExecuteNonQuery("CREATE TEMP TABLE T2_HANYO_H (LIKE M_HANYO_H INCLUDING ALL)", ZenneNo.EnumType.DbExecuteMode.Normal)
        ' Table is switched before any insert, so inserts, lists and the truncate all act on the
        ' temporary table.
        If kind = "pg" Then DirectCast(m, PgHanyoManager).Table = "T2_HANYO_H" Else DirectCast(m, OraHanyoManager).Table = "T2_HANYO_H"
        m.InsertEntityList(New List(Of HanyoH) From {Entity("1"), Entity("2")})

        Dim print As New HanyoPrintManager With {.Manager = DirectCast(m, IHanyoManager)}
        ' The print manager returns the rows by the prefix, in code order.
        Assert.Equal({Code & "1", Code & "2"}, print.ReadPrintEntityList(Code).Select(Function(e) e.HanyoCode))
        m.Truncate()
        Assert.Empty(print.ReadPrintEntityList(Code))
    End Sub

End Class

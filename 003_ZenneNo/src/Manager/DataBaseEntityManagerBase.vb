' Base class for data managers that each handle one table. Insert, update and delete, for one
' entity or for a list, all go through MyRegisterEntity. It builds one SqlBuilder with the
' register mode and the table name, has the subclass's RegisterEntity fill it for each entity,
' then binds and runs it as a non-query. Reads go through MyReadEntity, which fills the caller's
' entity from the first row, and through MyCreateEntityList, which makes a new entity for every
' row. Subclasses also supply the database manager, the table name, the lock SQL, table locking
' and truncation.
Imports ZenneNo.DataAccess

Namespace Manager
Public MustInherit Class DatabaseEntityManagerBase(Of entityType)
    Protected Enum EasyRgMode
        Insert
        Update
        Delete
    End Enum
    ''' <summary>
    ''' Called once per entity on the same SqlBuilder; it receives the mode already grouped to
    ''' Insert, Update or Delete by ErGropMode.
    ''' </summary>
    Protected MustOverride Sub RegisterEntity(ByVal entity As Object, ByVal sql As SqlBuilder, ByVal mode As EasyRgMode)
    Protected MustOverride Sub ReadEntityBaseSql(ByVal entity As Object, ByRef sql As SqlBuilder, ByVal isLock As Boolean, ByVal wait As Integer)
    Protected MustOverride Sub ReadEntityWrite(ByVal entity As Object, ByVal reader As AbstractDataReader)
    Protected MustOverride Function GetDatabaseManager() As AbstractDataBaseManager
    Protected MustOverride Function GetMyTableNmae() As String
    Protected MustOverride Sub AppendLockSql(ByRef sql As SqlBuilder, ByVal isLock As Boolean, ByVal wait As Integer)
    Public Function InsertEntity(ByVal entity As entityType) As Integer
        Return MyRegisterEntity(entity, SqlBuilder.EasyRegisterModeList.BindInsert)
    End Function
    Public Function InsertEntityList(ByVal elist As IList) As Integer
        Return MyRegisterEntity(elist, SqlBuilder.EasyRegisterModeList.BindArrayInsert)
    End Function
    Public Function UpdateEntity(ByVal entity As entityType) As Integer
        Return MyRegisterEntity(entity, SqlBuilder.EasyRegisterModeList.BindUpdate)
    End Function
    Public Function UpdateEntityList(ByVal elist As IList) As Integer
        Return MyRegisterEntity(elist, SqlBuilder.EasyRegisterModeList.BindArrayUpdate)
    End Function
    Public Function DeleteEntity(ByVal entity As entityType) As Integer
        Return MyRegisterEntity(entity, SqlBuilder.EasyRegisterModeList.BindDelete)
    End Function
    Public Function DeleteEntityList(ByVal elist As IList) As Integer
        Return MyRegisterEntity(elist, SqlBuilder.EasyRegisterModeList.BindArrayDelete)
    End Function
    ''' <summary>そのキーのデータをデータテーブルより読み込みます</summary>
    ''' <param name="entity">下記キーのいずれかが設定されている必要があります 
    ''' [ 運賃体系コード ] [ チケットコード ]
    ''' </param>
    ''' <param name="wait">デットロックになった際にリトライする秒数</param>
    ''' <returns> 成否 </returns>
    Public Function ReadEntity(ByVal entity As entityType, _
                               ByVal wait As Integer) As Boolean
        ' This overload always reads with a lock and passes the given wait on to
        ' ReadEntityBaseSql.
        Return MyReadEntity(entity, True, wait)
    End Function
    ''' <summary>そのキーのデータをデータテーブルより読み込みます</summary>
    ''' <param name="entity">下記キーのいずれかが設定されている必要があります 
    ''' [ 運賃体系コード ] [ チケットコード ]
    ''' </param>
    ''' <param name="isLock">読み込んだデータを更新の対象として保留する場合 Trueを設定</param>
    ''' <returns> 成否 </returns>
    Public Function ReadEntity(ByVal entity As entityType, _
                                ByVal isLock As Boolean) As Boolean
        ' The lock choice comes from the caller and the wait is always 0.
        Return MyReadEntity(entity, isLock, 0)
    End Function

    ''' <summary>テーブルデータをロックする　
    ''' 30秒のタイムアウト後に例外が発生する　必要に応じて呼び出し後デットロックが発生した場合のエラートラップを自前で用意する
    ''' （構造上タイムアウト値をコントロールできないため）
    ''' </summary>
    Public MustOverride Sub TableLock()
    ''' <summary>テーブルデータをロックする</summary>
    ''' <param name="tryNum">試行回数</param>
    ''' <param name="wait">デットロックになった際にリトライする秒数</param>
    Public MustOverride Sub TableLock(ByVal tryNum As Integer, ByVal wait As Integer)

    ''' <summary>トランケートを行う</summary>
    Public MustOverride Sub Truncate()

    ''' <summary>
    ''' Folds the six bind modes into three groups. Single and array insert give Insert, and single
    ''' and array update give Update. Every other value, including any mode added later, falls to
    ''' Delete.
    ''' </summary>
    Protected Function ErGropMode(ByVal rmode As SqlBuilder.EasyRegisterModeList) As EasyRgMode
        Select Case rmode
            Case SqlBuilder.EasyRegisterModeList.BindInsert, SqlBuilder.EasyRegisterModeList.BindArrayInsert
                Return EasyRgMode.Insert
            Case SqlBuilder.EasyRegisterModeList.BindUpdate, SqlBuilder.EasyRegisterModeList.BindArrayUpdate
                Return EasyRgMode.Update
            Case Else
                Return EasyRgMode.Delete
        End Select
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException when src is not an entityType.
    ''' </summary>
    Protected Function MyCast(ByVal src As Object) As entityType
        Return DirectCast(src, entityType)
    End Function

    Protected Function MyCreateEntityList(ByVal sql As SqlBuilder) _
                                            As List(Of entityType)
        Dim db As AbstractDataBaseManager = GetDatabaseManager()
        db.AddBindInfo(sql)
        ' Binding info is added to the manager before executing so that the bind-mode query can
        ' resolve its parameters.
        Using rd As AbstractDataReader = db.ExecuteReader(sql.ToSql, EnumType.DbExecuteMode.BindMode)
            ' An empty result gives an empty list, never Nothing.
            If Not rd.HasRows Then Return New List(Of entityType)
            Dim o As New List(Of entityType)
            Do While rd.Read
                ' Activator.CreateInstance needs entityType to have a public parameterless
                ' constructor, otherwise each row fails.
                Dim w As Object = Activator.CreateInstance(GetType(entityType))
                Me.ReadEntityWrite(w, rd)
                o.Add(DirectCast(w, entityType))
            Loop
            Return o
        End Using
    End Function

    Private Function MyRegisterEntity(ByVal entity As Object, ByVal rmode As SqlBuilder.EasyRegisterModeList) As Integer
        ' Unlike MyReadEntity, this builder is given the database manager.
        Dim sql As New SqlBuilder(GetDatabaseManager)
        sql.Clear()
        sql.EasyRegisterMode = rmode
        sql.EasyRegisterTable = GetMyTableNmae()
        '登録
        If TypeOf entity Is IList Then
            ' An empty list returns 0 and no SQL is run.
            If DirectCast(entity, IList).Count = 0 Then Return 0
            ' RegisterEntity sees EasyRegisterFirst as True only for the first element. For a list
            ' of three it sees True, False, False.
            sql.EasyRegisterFirst = True
            For Each ent As Object In DirectCast(entity, IList)
                Me.RegisterEntity(ent, sql, ErGropMode(rmode))
                sql.EasyRegisterFirst = False
            Next
        Else
            ' Anything that is not an IList is registered as a single entity.
            Me.RegisterEntity(entity, sql, ErGropMode(rmode))
        End If
        GetDatabaseManager.AddBindInfo(sql)
        ' Uses the register-specific SQL text and execute mode rather than ToSql and BindMode. The
        ' return value is whatever ExecuteNonQuery returns.
        Return GetDatabaseManager.ExecuteNonQuery(sql.ToSqlEsRg, sql.EsRgDbExecuteMode)
    End Function


    Private Function MyReadEntity(ByVal entity As entityType, ByVal isLock As Boolean, ByVal wait As Integer) As Boolean
        Dim db As AbstractDataBaseManager = GetDatabaseManager()

        '読み込みSQL作成
        Dim sql As New SqlBuilder
        sql.Clear()
        ' sql is passed ByRef, so the subclass may replace the builder instead of only filling it.
        Me.ReadEntityBaseSql(entity, sql, isLock, wait)

        db.AddBindInfo(sql)
        Using rd As AbstractDataReader = db.ExecuteReader(sql.ToSql, EnumType.DbExecuteMode.BindMode)
            ' With no rows the entity is left untouched and False is returned.
            If Not rd.HasRows Then Return False
            ' Only the first row is read; any further rows are ignored.
            rd.Read()
            Me.ReadEntityWrite(entity, rd)
        End Using
        Return True
    End Function

End Class
End Namespace

Imports ZenneNo.EnumType

Namespace DataAccess
''' <summary>
''' Base of the database managers. The public calls hand on to the On… methods a manager for
''' one database overrides; each executed statement is first appended to the SQL log file
''' when SqlLogExportMode is Enabled.
''' </summary>
Public MustInherit Class AbstractDataBaseManager
    Implements IDisposable

    Public Enum SqlLogExportModeList
        Disabled
        Enabled
    End Enum

    Private _bindInfo As New List(Of SqlBindInfo)
    Private _bindArrayInfo As New Dictionary(Of String, SqlBindArrayInfo)

    Public Property SqlLogExportMode As SqlLogExportModeList = SqlLogExportModeList.Disabled
    ''' <summary>Folder of the SQL log file.</summary>
    Public Property SqlLogFilePath As String
    Public Property SqlLogFileName As String

    Protected MustOverride Sub OnBeginTransaction()
    Protected MustOverride Sub OnSave(ByVal savepointName As String)
    Protected MustOverride Sub OnRollback()
    Protected MustOverride Sub OnRollback(ByVal savepointName As String)
    Protected MustOverride Sub OnCommit()
    Protected MustOverride Sub OnOpen()
    Protected MustOverride Sub OnClose()
    Protected MustOverride Sub OnDisposable()
    Protected MustOverride Function OnExecuteReader(ByVal sql As String, ByVal mode As DbExecuteMode) As AbstractDataReader
    Protected MustOverride Function OnExecuteLockReader(ByVal sql As String, ByVal mode As DbExecuteMode, ByRef reader As AbstractDataReader) As Boolean
    Protected MustOverride Function OnExecuteNonQuery(ByVal sql As String, ByVal mode As DbExecuteMode) As Integer
    Protected MustOverride Function OnExecuteLockNonQuery(ByVal sql As String, ByVal mode As DbExecuteMode) As Boolean

    ''' <summary>Server date and time as yyyy/MM/dd HH:mm:ss, or yyyyMMddHHmmss unformatted.</summary>
    Public MustOverride Function GetSysDateTime(ByVal isFormat As Boolean) As String
    ''' <summary>Server date as yyyy/MM/dd, or yyyyMMdd unformatted.</summary>
    Public MustOverride Function GetSysDate(ByVal isFormat As Boolean) As String
    ''' <summary>Server time as HH:mm:ss, or HHmmss unformatted.</summary>
    Public MustOverride Function GetSysTime(ByVal isFormat As Boolean) As String

    ''' <summary>Values of the single binds, set by AddBindInfo.</summary>
    Protected ReadOnly Property BindInfo As List(Of SqlBindInfo)
        Get
            Return _bindInfo
        End Get
    End Property

    ''' <summary>Array binds by name, set by AddBindInfo.</summary>
    Protected ReadOnly Property BindArrayInfo As Dictionary(Of String, SqlBindArrayInfo)
        Get
            Return _bindArrayInfo
        End Get
    End Property

    ''' <summary>
    ''' Replaces the bind values with those the builder holds, so a builder without values
    ''' leaves the next statement without binds.
    ''' </summary>
    Public Sub AddBindInfo(ByVal sql As SqlBuilder)
        _bindInfo = New List(Of SqlBindInfo)(sql.BindInfo)
        _bindArrayInfo = New Dictionary(Of String, SqlBindArrayInfo)(sql.BindArrayInfo)
    End Sub

    Public Sub Open()
        OnOpen()
    End Sub

    Public Sub Close()
        OnClose()
    End Sub

    Public Sub BeginTransaction()
        OnBeginTransaction()
    End Sub

    Public Sub Save(ByVal savepointName As String)
        OnSave(savepointName)
    End Sub

    Public Sub Rollback()
        OnRollback()
    End Sub

    Public Sub Rollback(ByVal savepointName As String)
        OnRollback(savepointName)
    End Sub

    Public Sub Commit()
        OnCommit()
    End Sub

    ''' <summary>Reads without binds.</summary>
    Public Function ExecuteReader(ByVal sql As String) As AbstractDataReader
        Return ExecuteReader(sql, DbExecuteMode.Normal)
    End Function

    Public Function ExecuteReader(ByVal sql As String, ByVal mode As DbExecuteMode) As AbstractDataReader
        WriteSqlLog(sql)
        Return OnExecuteReader(sql, mode)
    End Function

    ''' <summary>False with reader Nothing when the rows are locked elsewhere.</summary>
    Public Function ExecuteLockReader(ByVal sql As String, ByVal mode As DbExecuteMode, ByRef reader As AbstractDataReader) As Boolean
        WriteSqlLog(sql)
        Return OnExecuteLockReader(sql, mode, reader)
    End Function

    ''' <summary>Returns the number of rows affected.</summary>
    Public Function ExecuteNonQuery(ByVal sql As String, ByVal mode As DbExecuteMode) As Integer
        WriteSqlLog(sql)
        Return OnExecuteNonQuery(sql, mode)
    End Function

    ''' <summary>False when the rows are locked elsewhere.</summary>
    Public Function ExecuteLockNonQuery(ByVal sql As String, ByVal mode As DbExecuteMode) As Boolean
        WriteSqlLog(sql)
        Return OnExecuteLockNonQuery(sql, mode)
    End Function

    ''' <summary>Releases the connection; Dispose does the same.</summary>
    Public Sub Disposable()
        OnDisposable()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Disposable()
    End Sub

    Private Sub WriteSqlLog(ByVal sql As String)
        If SqlLogExportMode = SqlLogExportModeList.Disabled Then Return
        System.IO.File.AppendAllText(System.IO.Path.Combine(SqlLogFilePath, SqlLogFileName), Now.ToString("yyyy/MM/dd HH:mm:ss") & " " & sql & vbCrLf)
    End Sub

End Class
End Namespace

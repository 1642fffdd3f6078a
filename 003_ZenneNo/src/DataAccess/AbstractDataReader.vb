Namespace DataAccess
''' <summary>
''' Base of the readers a database manager returns. The public members hand on to the On…
''' members a reader for one database overrides. By-name access passes the name on unchanged,
''' so the column name is matched as the database's reader matches it.
''' </summary>
Public MustInherit Class AbstractDataReader
    Implements IDisposable

    Protected MustOverride Function OnRead() As Boolean
    Protected MustOverride Sub OnClose()
    Protected MustOverride ReadOnly Property OnItem(ByVal i As Integer) As Object
    Protected MustOverride ReadOnly Property OnItem(ByVal name As String) As Object
    Protected MustOverride Function OnIsItemKey(ByVal name As String) As Boolean
    Protected MustOverride Function OnGetName(ByVal i As Integer) As String
    Protected MustOverride Function OnGetFieldType(ByVal i As Integer) As Type
    Protected MustOverride ReadOnly Property OnFieldCount As Integer
    Protected MustOverride ReadOnly Property OnHasRows As Boolean
    Protected MustOverride Sub OnDisposable()

    ''' <summary>Moves to the next row; False after the last.</summary>
    Public Function Read() As Boolean
        Return OnRead()
    End Function

    Public ReadOnly Property HasRows As Boolean
        Get
            Return OnHasRows
        End Get
    End Property

    Public ReadOnly Property FieldCount As Integer
        Get
            Return OnFieldCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            Return OnItem(i)
        End Get
    End Property

    Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return OnItem(name)
        End Get
    End Property

    ''' <summary>The value as text; DBNull gives "".</summary>
    Public ReadOnly Property ItemStr(ByVal i As Integer) As String
        Get
            Return Convert.ToString(OnItem(i))
        End Get
    End Property

    ''' <summary>The value as text; DBNull gives "".</summary>
    Public ReadOnly Property ItemStr(ByVal name As String) As String
        Get
            Return Convert.ToString(OnItem(name))
        End Get
    End Property

    Public ReadOnly Property ItemInt(ByVal name As String) As Integer
        Get
            Return CInt(OnItem(name))
        End Get
    End Property

    Public Sub Close()
        OnClose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        OnDisposable()
    End Sub

End Class
End Namespace

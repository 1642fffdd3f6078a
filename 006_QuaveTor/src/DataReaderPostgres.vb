' Adapts an NpgsqlDataReader to AbstractDataReader by forwarding reads, item access, names, types
' and closing to it. The constructor records the result's column names in a dictionary, so
' OnIsItemKey can test for a column without touching the reader. The wrapper takes over the reader
' and closes and disposes it itself.
Imports ZenneNo.DataAccess
Imports ZenneNo.Exceptions
Imports Npgsql

Public Class DataReaderPostgres
    Inherits AbstractDataReader

    Private _pgReader As NpgsqlDataReader
    ''' <summary>
    ''' Keys and values are the same column name; only the keys are used for lookups.
    ''' </summary>
    Private _itemKeyList As New Dictionary(Of String, String)

    Sub New(ByVal reader As NpgsqlDataReader)
        Me._pgReader = reader

        ' The column set is fixed once the reader exists, so names are captured a single time. A
        ' repeated column name is stored once.
        For idx As Integer = 0 To Me._pgReader.FieldCount() - 1
            Dim key As String = reader.GetName(idx)
            If Not Me._itemKeyList.ContainsKey(key) Then
                Me._itemKeyList.Add(key, key)
            End If
        Next
    End Sub

    Protected Overrides Function OnRead() As Boolean
        Return Me._pgReader.Read()
    End Function

    Protected Overrides Sub OnClose()
        Me._pgReader.Close()
    End Sub

    Protected Overrides ReadOnly Property OnItem(ByVal i As Integer) As Object
        Get
            Return Me._pgReader(i)
        End Get
    End Property

    Protected Overrides ReadOnly Property OnItem(ByVal name As String) As Object
        Get
            Return Me._pgReader(name)

        End Get
    End Property

    Protected Overrides Function OnIsItemKey(ByVal name As String) As Boolean

        ' The dictionary uses the default comparer, so the name must match the column's exact
        ' case.
        Return Me._itemKeyList.ContainsKey(name)
    End Function

    Protected Overrides Function OnGetName(ByVal i As Integer) As String
        Return Me._pgReader.GetName(i)
    End Function

    Protected Overrides Function OnGetFieldType(ByVal i As Integer) As System.Type

        Return Me._pgReader.GetFieldType(i)
    End Function

    Protected Overrides ReadOnly Property OnFieldCount() As Integer
        Get
            Return Me._pgReader.FieldCount()
        End Get
    End Property

    Protected Overrides ReadOnly Property OnHasRows() As Boolean
        Get
            Return Me._pgReader.HasRows
        End Get
    End Property

    Protected Overrides Sub OnDisposable()
        ' The reader is closed before it is disposed, in both this path and OnClose.
        Me._pgReader.Close()
        Me._pgReader.Dispose()
    End Sub

End Class

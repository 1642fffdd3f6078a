Imports ZenneNo.EnumType

Namespace DataAccess
''' <summary>
''' Collects SQL text line by line. In easy-register mode it also collects the columns and
''' values of the entities registered, and ToSqlEsRg turns them into one INSERT, UPDATE or
''' DELETE statement with a :name bind per column. The values reach a manager through its
''' AddBindInfo.
''' </summary>
Public Class SqlBuilder

    ''' <summary>
    ''' Single modes bind one row; array modes, which come after them, bind one row per entity.
    ''' </summary>
    Public Enum EasyRegisterModeList
        BindInsert
        BindUpdate
        BindDelete
        BindArrayInsert
        BindArrayUpdate
        BindArrayDelete
    End Enum

    Private _sql As New System.Text.StringBuilder
    Private _keyColumns As New List(Of String)
    Private _setColumns As New List(Of String)

    Public Property EasyRegisterMode As EasyRegisterModeList
    Public Property EasyRegisterTable As String
    ''' <summary>
    ''' True while the first entity registers: only its items define the statement's columns,
    ''' later entities of an array mode add values only.
    ''' </summary>
    Public Property EasyRegisterFirst As Boolean = True

    Friend ReadOnly Property BindInfo As New List(Of SqlBindInfo)
    Friend ReadOnly Property BindArrayInfo As New Dictionary(Of String, SqlBindArrayInfo)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The manager is not needed to build the SQL: the values reach it through its AddBindInfo.
    ''' </summary>
    Public Sub New(ByVal db As AbstractDataBaseManager)
    End Sub

    Public Sub AddSqlLine(ByVal line As String)
        _sql.Append(line).Append(vbCrLf)
    End Sub

    ''' <summary>Empties the text, the easy-register columns and every bind value.</summary>
    Public Sub Clear()
        _sql.Clear()
        _keyColumns.Clear()
        _setColumns.Clear()
        BindInfo.Clear()
        BindArrayInfo.Clear()
        EasyRegisterFirst = True
    End Sub

    Public Function ToSql() As String
        Return _sql.ToString
    End Function

    ''' <summary>
    ''' Registers one column of the current entity. Key columns form the WHERE of UPDATE and
    ''' DELETE; a DELETE ignores the other columns. dbType is the type of an array bind.
    ''' </summary>
    Public Sub AddEasyRegisterItem(ByVal name As String, ByVal value As Object, ByVal dbType As DbType, ByVal isKey As Boolean)
        If Not isKey AndAlso (EasyRegisterMode = EasyRegisterModeList.BindDelete OrElse EasyRegisterMode = EasyRegisterModeList.BindArrayDelete) Then Return
        If EasyRegisterFirst Then
            If isKey Then _keyColumns.Add(name) Else _setColumns.Add(name)
        End If
        If EasyRegisterMode >= EasyRegisterModeList.BindArrayInsert Then
            If Not BindArrayInfo.ContainsKey(name) Then BindArrayInfo.Add(name, New SqlBindArrayInfo With {.BindParamName = name, .BindDbType = dbType})
            BindArrayInfo(name).BindParamValue.Add(value)
        Else
            BindInfo.Add(New SqlBindInfo With {.BindParamName = name, .BindParamValue = value})
        End If
    End Sub

    ''' <summary>The easy-register statement for EasyRegisterTable.</summary>
    Public Function ToSqlEsRg() As String
        Dim keys As String = String.Join(" AND ", _keyColumns.Select(Function(c) c & " = :" & c))
        Select Case EasyRegisterMode
            Case EasyRegisterModeList.BindInsert, EasyRegisterModeList.BindArrayInsert
                Dim cols As List(Of String) = _keyColumns.Concat(_setColumns).ToList
                Return "INSERT INTO " & EasyRegisterTable & " (" & String.Join(", ", cols) & ") VALUES (:" & String.Join(", :", cols) & ")"
            Case EasyRegisterModeList.BindUpdate, EasyRegisterModeList.BindArrayUpdate
                Return "UPDATE " & EasyRegisterTable & " SET " & String.Join(", ", _setColumns.Select(Function(c) c & " = :" & c)) & " WHERE " & keys
            Case Else
                Return "DELETE FROM " & EasyRegisterTable & " WHERE " & keys
        End Select
    End Function

    ''' <summary>The execute mode that fits ToSqlEsRg: a single bind or an array bind.</summary>
    Public ReadOnly Property EsRgDbExecuteMode As DbExecuteMode
        Get
            If EasyRegisterMode >= EasyRegisterModeList.BindArrayInsert Then Return DbExecuteMode.modeArray
            Return DbExecuteMode.BindMode
        End Get
    End Property

End Class
End Namespace

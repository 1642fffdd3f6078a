' Wraps an OracleDataReader so it can be used through the framework's AbstractDataReader. Each
' protected override forwards straight to the wrapped reader. Column names are captured up front,
' so key lookups work before any row is read, and disposing the wrapper closes and disposes the
' underlying reader.
Imports Oracle.DataAccess.Client

Public Class DataReaderOracle
    Inherits ZenneNo.DataAccess.AbstractDataReader

    Private _oraReader As OracleDataReader
    ''' <summary>
    ''' Key and value are both the column name; only the keys are used, by OnIsItemKey.
    ''' </summary>
    Private _itemKeyList As New Dictionary(Of String, String)

    Public Sub New(ByVal reader As OracleDataReader)

        _oraReader = reader

        'Readerは１レコード目を読み込んでいないとアイテムを取り出せないため
        Dim i As Integer
        ' Column names come from the result schema, which is available before the first Read. A
        ' duplicate column name makes Dictionary.Add throw, so column aliases must be distinct.
        For i = 0 To _oraReader.FieldCount - 1
            _itemKeyList.Add(reader.GetName(i), reader.GetName(i))
        Next
    End Sub

    '■次のレコードを読み込む　読み込めればTrue：Falseで終了
    Protected Overrides Function OnRead() As Boolean
        Return _oraReader.Read
    End Function

    '■クローズ
    Protected Overrides Sub OnClose()
        _oraReader.Close()
    End Sub

    '■アイテム(int) 未読込の場合例外発生
    Default Protected Overrides ReadOnly Property OnItem(ByVal i As Integer) As Object
        Get
            Return _oraReader.Item(i)
        End Get
    End Property

    '■アイテム(name) 未読込の場合例外発生
    Default Protected Overrides ReadOnly Property OnItem(ByVal name As String) As Object
        Get
            Return _oraReader.Item(name)
        End Get
    End Property

    '■アイテムキーを含むか
    Protected Overrides Function OnIsItemKey(ByVal name As String) As Boolean
        ' Uses the dictionary's default comparer, so the check is case-sensitive.
        Return _itemKeyList.ContainsKey(name)

    End Function

    '■名称取得 見つからない項目のi指定の場合はstring.empty
    Protected Overrides Function OnGetName(ByVal i As Integer) As String
        Return _oraReader.GetName(i)
    End Function

    '■型取得 見つからない項目指定の場合はnothing
    Protected Overrides Function OnGetFieldType(ByVal i As Integer) As Type
        Return _oraReader.GetFieldType(i)
    End Function

    '■項目数(数値) readerに格納されていない項目のgetoValueは例外発生
    Protected Overrides ReadOnly Property OnFieldCount() As Integer
        Get
            Return _oraReader.FieldCount
        End Get
    End Property

    '■レコードがあるかどうか
    Protected Overrides ReadOnly Property OnHasRows() As Boolean
        Get
            Return _oraReader.HasRows
        End Get
    End Property

    '■破棄処理
    Protected Overrides Sub OnDisposable()

        ' Closing first ends the result set explicitly before the reader object is released.
        _oraReader.Close()
        _oraReader.Dispose()

    End Sub
End Class

' Event data raised after imported data has been written to entities. It offers the row number,
' the entity holding the imported values, and a separate entity holding the edited values, all of
' them settable only from this assembly or derived classes. IsSkipRow, which starts False, is the
' one value any handler can change.
Namespace IO

    ''' <summary>
    ''' インポートデータエンティティ書込実行時イベントを定義するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ReadDataEntityWroteEventArgs(Of readEntity)
        Inherits EventArgs

        ''' <summary>
        ''' (初期読込を含む)データ読込行数
        ''' </summary>
        ''' <remarks></remarks>
        Private _readRowNo As Integer = 0
        Public Property ReadRowNo() As Integer
            Get
                Return Me._readRowNo
            End Get
            Protected Friend Set(ByVal value As Integer)
                Me._readRowNo = value
            End Set
        End Property

        Private _entityForImport As readEntity = Nothing
        ''' <summary>
        ''' インポートデータが書き込まれているエンティティ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property EntityForImport() As readEntity
            Get
                Return Me._entityForImport
            End Get
            Protected Friend Set(ByVal value As readEntity)
                Me._entityForImport = value
            End Set
        End Property

        ''' <summary>
        ''' Has its own field, so it can refer to a different object from EntityForImport; both
        ''' start at the type's default.
        ''' </summary>
        Private _entityForEdit As readEntity = Nothing
        ''' <summary>
        ''' データ編集後データが書き込まれているエンティティ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property EntityForEdit() As readEntity
            Get
                Return Me._entityForEdit
            End Get
            Protected Friend Set(ByVal value As readEntity)
                Me._entityForEdit = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the three members above, its setter is public, so the value a handler leaves here
        ''' is what the raising code can read once the event returns.
        ''' </summary>
        Private _isSkipRow As Boolean = False
        ''' <summary>
        ''' 取込対象外の行指定を行う場合にTrue
        ''' </summary>
        ''' <remarks></remarks>
        Public Property IsSkipRow() As Boolean
            Get
                Return Me._isSkipRow
            End Get
            Set(ByVal value As Boolean)
                Me._isSkipRow = value
            End Set
        End Property

    End Class

End Namespace

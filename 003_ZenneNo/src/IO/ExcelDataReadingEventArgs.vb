' Event data raised while Excel data is read into an entity of the generic type readEntity. The
' row number and the entity can be set only from this assembly or derived classes. IsReadEnd is
' public, so a handler can set it for the raising code to read afterwards.
Namespace IO

    ''' <summary>
    ''' Excelデータ読込実行時イベントを定義するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ExcelDataReadingEventArgs(Of readEntity)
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

        ''' <summary>
        ''' 読込が行われているエンティティ
        ''' </summary>
        ''' <remarks></remarks>
        Private _entityForImport As readEntity = Nothing
        ''' <summary>
        ''' Starts at the type's default: a null reference for a class, or a zeroed value for a
        ''' structure. For a class type the handler receives the same object, so changing its
        ''' properties changes the entity being read.
        ''' </summary>
        Public Property EntityForImport() As readEntity
            Get
                Return Me._entityForImport
            End Get
            Protected Friend Set(ByVal value As readEntity)
                Me._entityForImport = value
            End Set
        End Property

        ''' <summary>
        ''' 読込処理が行われないエンティティとなる場合にTrueを設定します
        ''' </summary>
        ''' <remarks></remarks>
        Private _isReadEnd As Boolean = False
        Public Property IsReadEnd() As Boolean
            Get
                Return Me._isReadEnd
            End Get
            Set(ByVal value As Boolean)
                Me._isReadEnd = value
            End Set
        End Property

    End Class

End Namespace

' Event data for a CSV row being read. It carries the row number and the parsed field values, both
' settable only from this assembly or a derived class. IsSkipRow is the only member with a public
' setter, and it starts False.
Namespace IO

    ''' <summary>
    ''' CSVデータ読込実行時イベントを定義するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CsvDataReadingEventArgs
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
        ''' 読み込まれた値群
        ''' </summary>
        ''' <remarks></remarks>
        Private _readFields As String()
        ''' <summary>
        ''' The getter returns the stored array itself, so a handler that changes an element changes
        ''' the same array the raising code holds; the field is Nothing until set.
        ''' </summary>
        Public Property ReadFields() As String()
            Get
                Return Me._readFields
            End Get
            Protected Friend Set(ByVal value As String())
                Me._readFields = value
            End Set
        End Property

        ''' <summary>
        ''' 取込対象外の行指定を行う場合にTrue
        ''' </summary>
        ''' <remarks></remarks>
        Private _isSkipRow As Boolean = False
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

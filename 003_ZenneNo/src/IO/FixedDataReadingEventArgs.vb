' Event data for a fixed-length line being read. It carries the row number and the raw line text,
' and IsSkipRow, which starts False, is the only member with a public setter.
Namespace IO

    ''' <summary>
    ''' 固定長データ読込実行時イベントクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FixedDataReadingEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' (初期読込を含む)データ読込行数
        ''' </summary>
        ''' <remarks></remarks>
        Private _readRowNo As Integer = 0
        ''' <summary>
        ''' The setter is Protected Friend, so code in this assembly or a derived class assigns the
        ''' row number while outside handlers only read it; it starts at 0.
        ''' </summary>
        Public Property ReadRowNo() As Integer
            Get
                Return Me._readRowNo
            End Get
            Protected Friend Set(ByVal value As Integer)
                Me._readRowNo = value
            End Set
        End Property

        ''' <summary>
        ''' 読込が行われている内容
        ''' </summary>
        ''' <remarks></remarks>
        Private _readLine As String = ""
        Public Property ReadLine() As String
            Get
                Return Me._readLine
            End Get
            Protected Friend Set(ByVal value As String)
                Me._readLine = value
            End Set
        End Property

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

Namespace Print
''' <summary>印刷メニューのイベント引数です</summary>
Public Class PrintMenuClickEventArgs
    ''' <summary>
    ''' The zero defaults on both fields are always overwritten, because the only constructor
    ''' assigns them.
    ''' </summary>
    Private _totalPage As Integer = 0
    Private _nowPage As Integer = 0
    ''' <summary>ページ数</summary>
    Public Sub New(ByVal totalPage As Integer, ByVal nowPage As Integer)
        ' Values are stored as given with no range check, so nowPage may be negative or exceed
        ' totalPage.
        Me._totalPage = totalPage
        Me._nowPage = nowPage
    End Sub
    ''' <summary>印刷ページ数</summary>
    Public ReadOnly Property TotalPage() As Integer
        Get
            ' No setter exists, so both values stay fixed after construction.
            Return Me._totalPage
        End Get
    End Property
    ''' <summary>現在選択されているページ数</summary>
    Public ReadOnly Property NowPage() As Integer
        Get
            Return Me._nowPage
        End Get
    End Property
End Class
End Namespace

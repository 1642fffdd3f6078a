' Holds a caller's print order: which pages to print (all, the current one, or a given range) and
' how many copies, and whether copies are collated. It only stores values; nothing here checks
' them against each other or against a document. A new instance means every page, one copy, not
' collated.
Namespace Print
Public Class PrintOrderSetting

#Region "印刷ページ範囲列挙体"
    ''' <summary>
    ''' 印刷ページ範囲列挙体
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum PrintPageRangeList
        ''' <summary>
        ''' 全てのページ
        ''' </summary>
        ''' <remarks></remarks>
        AllPage = 0
        ''' <summary>
        ''' 現在のページ
        ''' </summary>
        ''' <remarks></remarks>
        NowPage
        ''' <summary>
        ''' 指定されたページ
        ''' </summary>
        ''' <remarks></remarks>
        OrderPage
    End Enum
#End Region

#Region " プロパティ"
    ''' <summary>
    ''' AllPage is the enum's zero value, so this default matches an uninitialised
    ''' PrintPageRangeList; NowPage is 1 and OrderPage is 2 by implicit numbering.
    ''' </summary>
    Private _printPageRange As PrintPageRangeList = PrintPageRangeList.AllPage
    ''' <summary>
    ''' 印刷ページ範囲を取得、設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PrintPageRange() As PrintPageRangeList
        Get
            Return Me._printPageRange
        End Get
        Set(ByVal value As PrintPageRangeList)
            Me._printPageRange = value
        End Set
    End Property


    ''' <summary>
    ''' Both bounds default to 0 and are stored as given: nothing here requires start &lt;= end,
    ''' keeps them within the page count, or ties them to PrintPageRange.
    ''' </summary>
    Private _orderPageStart As Integer = 0
    ''' <summary>
    ''' 印刷ページ範囲開始を設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OrderPageStart() As Integer
        Get
            Return Me._orderPageStart
        End Get
        Set(ByVal value As Integer)
            Me._orderPageStart = value
        End Set
    End Property

    Private _orderPageEnd As Integer = 0
    Public Property OrderPageEnd() As Integer
        Get
            Return Me._orderPageEnd
        End Get
        Set(ByVal value As Integer)
            Me._orderPageEnd = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from NCopies; setting one never changes the other.
    ''' </summary>
    Private _isCollated As Boolean = False
    ''' <summary>
    ''' 部数分の印刷
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property isCollated() As Boolean
        Get
            Return Me._isCollated
        End Get
        Set(ByVal value As Boolean)
            Me._isCollated = value
        End Set
    End Property

    ''' <summary>
    ''' One copy by default; the setter accepts any integer, zero or negative included.
    ''' </summary>
    Private _nCopies As Integer = 1
    ''' <summary>
    ''' 印刷部数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NCopies() As Integer
        Get
            Return Me._nCopies
        End Get
        Set(ByVal value As Integer)
            Me._nCopies = value
        End Set
    End Property

#End Region

End Class
End Namespace

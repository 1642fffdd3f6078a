' Carries one printer setup as a serializable value: printer name, paper size and paper source
' each as an integer and a name, a two-state orientation flag, and two margins. Each margin has a
' numeric property and a text property over the same field. The text getter formats with one
' decimal place, and the text setter parses and silently ignores unparseable input. Only a caller
' can set IsReadComplete; filling the other properties leaves it False.
Namespace Print
<Serializable()> _
Public Class PrintSettingEx

#Region "プロパティ"
    ''' <summary>
    ''' 印刷設定を読み込んだ（情報の有無のチェック)
    ''' </summary>
    ''' <remarks></remarks>
    Private _isReadComplete As Boolean = False
    ''' <summary>
    ''' Defaults to False and changes only through this setter; loading values into the other
    ''' properties does not set it.
    ''' </summary>
    Public Property IsReadComplete() As Boolean
        Get
            Return Me._isReadComplete
        End Get
        Set(ByVal value As Boolean)
            Me._isReadComplete = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so an unset name reads as "".
    ''' </summary>
    Private _myPrinterName As String = ""
    ''' <summary>
    ''' 印刷プリンタ名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyPrinterName() As String
        Get
            Return Me._myPrinterName
        End Get
        Set(ByVal value As String)
            Me._myPrinterName = value
        End Set
    End Property

    ''' <summary>
    ''' The integer and the name are separate fields; setting one never updates the other.
    ''' </summary>
    Private _myPaperSize As Integer = 0
    ''' <summary>
    ''' 印刷ページサイズ(int)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyPaperSize() As Integer
        Get
            Return Me._myPaperSize
        End Get
        Set(ByVal value As Integer)
            Me._myPaperSize = value
        End Set
    End Property

    Private _myPaperSizeName As String = ""
    ''' <summary>
    ''' 印刷ページサイズ(名前）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyPaperSizeName() As String
        Get
            Return Me._myPaperSizeName
        End Get
        Set(ByVal value As String)
            Me._myPaperSizeName = value
        End Set
    End Property


    ''' <summary>
    ''' As with paper size, the integer and MyPaperSourceName are stored separately and can
    ''' disagree.
    ''' </summary>
    Private _myPaperSource As Integer = 0
    ''' <summary>
    ''' 印刷ページソース（int)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyPaperSource() As Integer
        Get
            Return Me._myPaperSource
        End Get
        Set(ByVal value As Integer)
            Me._myPaperSource = value
        End Set
    End Property

    Private _myPaperSourceName As String = ""
    ''' <summary>
    '''  印刷ページソース（名前)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyPaperSourceName() As String
        Get
            Return Me._myPaperSourceName
        End Get
        Set(ByVal value As String)
            Me._myPaperSourceName = value
        End Set
    End Property


    ''' <summary>
    ''' A Boolean, so only two orientations can be recorded; it defaults to False.
    ''' </summary>
    Private _myPaperOrientation As Boolean = False
    ''' <summary>
    ''' 印刷ページ用紙向き
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyPaperOrientation() As Boolean
        Get
            Return Me._myPaperOrientation
        End Get
        Set(ByVal value As Boolean)
            Me._myPaperOrientation = value
        End Set
    End Property

    ''' <summary>
    ''' Shared with JustifyLeftRightToString, so a write through either property is seen by both.
    ''' </summary>
    Private _justifyLeftRight As Single = 0
    ''' <summary>
    ''' 左右マージン
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property JustifyLeftRight() As Single
        Get
            Return Me._justifyLeftRight
        End Get
        Set(ByVal value As Single)
            Me._justifyLeftRight = value
        End Set
    End Property

    Public Property JustifyLeftRightToString() As String
        Get
            ' The "0.0" format always gives one decimal place in the current culture, rounding to
            ' it: 12.34 reads back as "12.3" and 5 as "5.0".
            Return Me._justifyLeftRight.ToString("0.0")
        End Get
        Set(ByVal value As String)
            Dim setJust As Single = 0
            ' The parse uses the current culture. When it fails (empty text, Nothing, "abc"), the
            ' previous margin is kept. Any parsed value is accepted, negatives included, and it is
            ' stored unrounded: "7.26" stores 7.26 and reads back as "7.3".
            If Not Single.TryParse(value, setJust) Then
                '設定なかった場合（とりあえず何もなし)-------------------------▼▼▼
                Exit Property
                '-------------------------▲▲▲
            End If
            '値設定-------▼▼▼
            Me._justifyLeftRight = setJust
            '-------------▲▲▲
        End Set
    End Property

    Private _justifyTopBottom As Single = 0
    ''' <summary>
    ''' 上下マージン
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property JustifyTopBottom() As Single
        Get
            Return Me._justifyTopBottom
        End Get
        Set(ByVal value As Single)
            Me._justifyTopBottom = value
        End Set
    End Property

    Public Property JustifyTopBottomToString() As String
        Get
            ' Same one-decimal formatting as the left/right margin.
            Return Me._justifyTopBottom.ToString("0.0")
        End Get
        Set(ByVal value As String)
            Dim setJust As Single = 0
            ' Same rule as the left/right text setter: unparseable text leaves the stored margin
            ' unchanged, and any parsed number is stored as is.
            If Not Single.TryParse(value, setJust) Then
                '設定なかった場合（とりあえず何もなし)-------------------------▼▼▼
                Exit Property
                '-------------------------▲▲▲
            End If
            '値設定-------▼▼▼
            Me._justifyTopBottom = setJust
            '-------------▲▲▲
        End Set
    End Property


#End Region

End Class
End Namespace

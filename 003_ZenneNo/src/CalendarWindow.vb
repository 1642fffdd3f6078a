' Lets the user pick a single date from a month calendar and hands it back to the caller once the
' dialog has closed. The caller seeds the starting date through one of the two write-only
' properties before showing the form. When the user picks a date, the form records the pick and
' closes. The caller then reads IsDateSelect, and if it is True, reads the date as a DateTime or
' as a "yyyy/MM/dd" string.
Imports ZenneNo.Forms


Public Class CalendarWindow
    Inherits FormExBase
    Dim _isDateSelect As Boolean = False

    ''' <summary>
    ''' [ InitDate ]の設定が必要
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub


    ''' <summary>
    ''' 初期化する日付の設定(DateTime)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WriteOnly Property InitDateToDate() As DateTime
        Set(ByVal value As DateTime)
            ' Only moves the calendar's selection; it does not set _isDateSelect, so a seeded date
            ' is never reported as a user choice.
            MyCalendar.SetDate(value)
        End Set
    End Property

    ''' <summary>
    ''' 初期化する日付の設定
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WriteOnly Property InitDateToString() As String
        Set(ByVal value As String)
            ' Slashes are stripped before the value goes to DateYmdF. Convert.ToDateTime throws a
            ' FormatException if the formatted result cannot be parsed.
            MyCalendar.SetDate(Convert.ToDateTime(Utility.SharedFormat.DateYmdF(Replace(value, "/", ""))))
        End Set
    End Property


    ''' <summary>
    ''' 日付選択が行われたならTrue
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDateSelect() As Boolean
        Get
            Return _isDateSelect
        End Get
    End Property

    ''' <summary>
    ''' 選択された日付(DateTime)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectDateToDate As DateTime
        Get
            ' Returning Nothing from a DateTime property gives DateTime.MinValue, so callers must
            ' check IsDateSelect rather than compare against Nothing.
            If _isDateSelect = False Then Return Nothing
            Return MyCalendar.SelectionStart
        End Get
    End Property


    ''' <summary>
    ''' 選択された日付
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectDateToString() As String
        Get
            ' With no selection the caller gets an empty string, not a formatted date.
            If _isDateSelect = False Then Return ""
            Return MyCalendar.SelectionStart.ToString("yyyy/MM/dd")
        End Get
    End Property


    Private Sub CalendarWindow_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Shrinks the window by the gap between its client area and the calendar, so the client
        ' area fits the calendar exactly; e.g. a client height of 200 with a 162-high calendar
        ' lowers Height by 38.
        Me.Height -= Me.ClientSize.Height - myCalendar.Height
        Me.Width -= Me.ClientSize.Width - myCalendar.Width
    End Sub

    ''' <summary>
    ''' Doubleクリック時かEnterキー押下時に選択処理し，画面をClose
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub myCalendar_DateSelected(sender As Object, e As DateRangeEventArgs) Handles myCalendar.DateSelected
        ' The flag must be set before Close so that a caller reading the properties after
        ' ShowDialog sees the selection; closing any other way leaves it False.
        Me._isDateSelect = True
        Me.Close()
    End Sub
End Class

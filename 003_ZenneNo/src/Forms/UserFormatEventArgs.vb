Namespace Forms
''' <summary>
''' UserFormatEnter イベントのデータ。TextValue に編集用の書式にした値を設定します。
''' </summary>
Public Class UserFormatEnterEventArgs
    Inherits EventArgs

    Public Sub New(ByVal value As String)
        TextValue = value
    End Sub

    ''' <summary>書式化する値(初期値は元の値)</summary>
    Public Property TextValue() As String
End Class

''' <summary>
''' UserFormatLeave イベントのデータ。TextValue に表示用の書式にした値を設定します。
''' </summary>
Public Class UserFormatLeaveEventArgs
    Inherits EventArgs

    Public Sub New(ByVal value As String)
        TextValue = value
    End Sub

    ''' <summary>書式化する値(初期値は元の値)</summary>
    Public Property TextValue() As String
End Class

''' <summary>
''' UserFormatGetText イベントのデータ。TextValue に Text として返す値を設定します。
''' </summary>
Public Class UserFormatGetTextEventArgs
    Inherits EventArgs

    Public Sub New(ByVal value As String)
        TextValue = value
    End Sub

    ''' <summary>Text として返す値(初期値は表示中の値)</summary>
    Public Property TextValue() As String
End Class

''' <summary>
''' UserFormatSetText イベントのデータ。TextValue にコントロールへ設定する値を設定します。
''' </summary>
Public Class UserFormatSetTextEventArgs
    Inherits EventArgs

    Public Sub New(ByVal value As String, ByVal isEnter As Boolean)
        TextValue = value
        Me.IsEnter = isEnter
    End Sub

    ''' <summary>コントロールに設定する値(初期値は Enter/Leave で書式化した値)</summary>
    Public Property TextValue() As String
    ''' <summary>True: 編集用(フォーカスあり)の書式、False: 表示用の書式</summary>
    Public ReadOnly Property IsEnter() As Boolean
End Class
End Namespace

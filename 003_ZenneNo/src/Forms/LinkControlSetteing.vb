' Names another control and whether its Enabled and Visible states are to be linked. Being
' expandable, it appears in the property grid as one nested entry holding the target and both
' flags. The class only records the choice and changes no control itself.
Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' 連携コントロールを定義するコンポーネント
    ''' </summary>
    ''' <remarks></remarks>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class LinkControlSetteing

        ''' <summary>
        ''' Holds a reference without owning it: nothing here disposes the control or detaches from
        ''' it. Nothing, the default, names no control.
        ''' </summary>
        Private _linkControl As Control = Nothing
        ''' <summary>
        ''' 連動するコントロール
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), _
            DefaultValue(GetType(Control), "Nothing"), _
            Category("Extend - その他"), _
            Description("リンクするコントロールを設定します")> _
        Public Property LinkControl() As Control
            Get
                Return Me._linkControl
            End Get
            Set(ByVal value As Control)
                Me._linkControl = value
            End Set
        End Property

        ''' <summary>
        ''' Both link flags start True, so choosing a control links Enabled and Visible together
        ''' unless one is turned off.
        ''' </summary>
        Private _linkEnabled As Boolean = True
        ''' <summary>
        ''' 連動するコントロールのEnabled状態を取得または設定する
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), _
            Category("Extend - その他"), _
            Description("Enabledをリンクする場合はTrueを設定してください"), _
            DefaultValue(True)> _
        Public Property LinkEnabled() As Boolean
            Get
                Return Me._linkEnabled
            End Get
            Set(ByVal value As Boolean)
                Me._linkEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' The two flags are independent; either can be False while the other stays True.
        ''' </summary>
        Private _linkVisible As Boolean = True
        ''' <summary>
        ''' 連動するコントロールのVisible状態を取得または設定する
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("Visibleをリンクする場合はTrueを設定してください"), _
            Category("Extend - その他"), _
            Browsable(True), _
            DefaultValue(True)> _
        Public Property LinkVisible() As Boolean
            Get
                Return Me._linkVisible
            End Get
            Set(ByVal value As Boolean)
                Me._linkVisible = value
            End Set
        End Property

    End Class

End Namespace

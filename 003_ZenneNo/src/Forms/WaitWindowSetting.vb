' Keeps the initial look of a wait window and applies it through InitForm. The four properties
' only store values, and nothing reaches a window until InitForm copies them onto a WaitWindow.
' Changes made after that need another InitForm call before they take effect.
Namespace Forms

    ''' <summary>
    ''' WaitWindowの初期設定を行うクラスです
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class WaitWindowSetting

        ''' <summary>
        ''' The initializer and DefaultValue both read "Please Wait", so the designer leaves an
        ''' unchanged title out of generated code; keep the two equal.
        ''' </summary>
        Private _title As String = "Please Wait"
        ''' <summary>
        ''' WaitWindowのタイトル設定プロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(True), _
            System.ComponentModel.Category("Extend - 全般"), _
            System.ComponentModel.Description("メニュータイトルを設定します"), _
            System.ComponentModel.DefaultValue("Please Wait")> _
        Public Property Title() As String
            Get
                Return Me._title
            End Get
            Set(ByVal value As String)
                Me._title = value
            End Set
        End Property

        ''' <summary>
        ''' Off by default, unlike the progress bar, which starts shown.
        ''' </summary>
        Private _showCancelButton As Boolean = False
        ''' <summary>
        ''' キャンセルボタンの表示状態を取得または設定するプロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(True), _
            System.ComponentModel.Category("Extend - 全般"), _
            System.ComponentModel.Description("キャンセルボタンを表示する場合はTrueを設定してください"), _
            System.ComponentModel.DefaultValue(False)> _
         Public Property ShowCancelButton() As Boolean
            Get
                Return Me._showCancelButton
            End Get
            Set(ByVal value As Boolean)
                Me._showCancelButton = value
            End Set
        End Property

        Private _showProgressBar As Boolean = True
        ''' <summary>
        ''' ProgressBarの表示状態を取得または設定するプロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(True), _
           System.ComponentModel.Category("Extend - 全般"), _
           System.ComponentModel.Description("プログレスバーを表示する場合はTrueを設定してください"), _
           System.ComponentModel.DefaultValue(True)> _
        Public Property ShowProgressBar() As Boolean
            Get
                Return Me._showProgressBar
            End Get
            Set(ByVal value As Boolean)
                Me._showProgressBar = value
            End Set
        End Property

        ''' <summary>
        ''' Continuous fills the bar in proportion to its value, while Marquee animates without
        ''' showing one, which suits work of unknown length; the default is Continuous.
        ''' </summary>
        Private _useProgressBarStyle As System.Windows.Forms.ProgressBarStyle = ProgressBarStyle.Continuous
        ''' <summary>
        ''' ProgressBarのスタイル設定プロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(True), _
            System.ComponentModel.Category("Extend - 全般"), _
            System.ComponentModel.Description("使用するプログレスバーのスタイルを設定してください"), _
            System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.ProgressBarStyle), "Continuous")> _
         Public Property UseProgressBarStyle() As System.Windows.Forms.ProgressBarStyle
            Get
                Return Me._useProgressBarStyle
            End Get
            Set(ByVal value As System.Windows.Forms.ProgressBarStyle)
                Me._useProgressBarStyle = value
            End Set
        End Property

        ''' <summary>
        ''' WaitWindowの初期設定を行います
        ''' </summary>
        ''' <param name="frm"></param>
        ''' <remarks></remarks>
        Public Sub InitForm(ByVal frm As WaitWindow)

            ' frm must not be Nothing and must already have its MyProgressBar created; otherwise a
            ' NullReferenceException is raised at the first access that reaches Nothing.
            With frm
                ' The title becomes the window caption through Text. All four assignments read the
                ' private fields directly rather than the property getters.
                .Text = Me._title
                .ShowCancelButton = Me._showCancelButton
                .ShowProgressBar = Me._showProgressBar
                ' The style is set on the progress bar control itself, and it is assigned even
                ' when ShowProgressBar is False.
                .MyProgressBar.Style = Me._useProgressBarStyle
            End With

        End Sub
    End Class
End Namespace

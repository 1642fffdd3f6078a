' Describes one entry of a simple search window. The entry records which entity property it reads,
' its title, its column width and the IME mode for typing a keyword. It also records whether it
' serves as a keyword, as a result column, or both. Every setting is a plain field behind a
' property whose DefaultValue equals the field's initializer, so designer output lists only
' changed values.
Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' 簡易検索画面が持つ検索項目一覧の項目(キーワード項目・結果一覧表示項目)を定義するクラス
    ''' </summary>
    ''' <remarks></remarks>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class EasySearchWindowParamItems

        ''' <summary>
        ''' NoControl leaves the IME state untouched. The DefaultValue names it by the string
        ''' "NoControl", which is converted to the enum by name, so that text must keep matching a
        ''' member.
        ''' </summary>
        Private _imeMode As System.Windows.Forms.ImeMode = System.Windows.Forms.ImeMode.NoControl
        <Browsable(True), _
           DefaultValue(GetType(System.Windows.Forms.ImeMode), "NoControl"), _
           Category("Extend - その他"), _
           Description("検索キーワード入力コントロールのIME(Input Method Editor)モードを取得または設定します")> _
        Public Property ImeMode() As System.Windows.Forms.ImeMode
            Get
                Return Me._imeMode
            End Get
            Set(ByVal value As System.Windows.Forms.ImeMode)
                Me._imeMode = value
            End Set
        End Property

        Private _text As String = ""
        <Browsable(True), _
            DefaultValue(""), _
            Category("Extend - その他"), _
            Description("検索キーワード・表示項目の論理タイトルを取得または設定します")> _
        Public Property Text() As String
            Get
                Return Me._text
            End Get
            Set(ByVal value As String)
                Me._text = value
            End Set
        End Property

        ''' <summary>
        ''' The two flags are independent and both start True, so a new item is a keyword and a
        ''' result column at once; nothing in this class stops both from being set False.
        ''' </summary>
        Private _isKeyWordMember As Boolean = True
        ''' <summary>
        ''' キーワード項目かどうかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>キーワード検索対象としたい場合はTrueを設定します。</remarks>
        <Browsable(True), _
            DefaultValue(True), _
            Category("Extend - その他"), _
            Description("項目をキーワードとして使用する場合はTrueを設定します")> _
        Public Property IsKeyWordMember() As Boolean
            Get
                Return Me._isKeyWordMember
            End Get
            Set(ByVal value As Boolean)
                Me._isKeyWordMember = value
            End Set
        End Property

        Private _isDisplayMember As Boolean = True
        <Browsable(True), _
            DefaultValue(True), _
           Category("Extend - その他"), _
           Description("項目を検索結果の一覧に表示する場合はTrueを設定します")> _
        Public Property IsDisplayMember() As Boolean
            Get
                Return Me._isDisplayMember
            End Get
            Set(ByVal value As Boolean)
                Me._isDisplayMember = value
            End Set
        End Property

        ''' <summary>
        ''' Empty by default, so a new item names no entity property until one is entered; the name
        ''' is not checked against any type here.
        ''' </summary>
        Private _dataPropertyName As String = ""
        <Browsable(True), _
            DefaultValue(""), _
            Category("Extend - その他"), _
            Description("検索ソースに指定されたエンティティのプロパティ名を取得または設定します")> _
        Public Property DataPropertyName() As String
            Get
                Return Me._dataPropertyName
            End Get
            Set(ByVal value As String)
                Me._dataPropertyName = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 100 and accepts any integer, zero and negatives included.
        ''' </summary>
        Private _width As Integer = 100
        <Browsable(True), _
            DefaultValue(100), _
            Category("Extend - その他"), _
            Description("項目の表示幅を取得または設定します")> _
        Public Property Width() As Integer
            Get
                Return Me._width
            End Get
            Set(ByVal value As Integer)
                Me._width = value
            End Set
        End Property

    End Class

End Namespace

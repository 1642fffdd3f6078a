' Label control adding three designer flags that FormEx reads on Load to choose which fixed style
' to force onto the label; the style is applied at that point, not when the label is added.
' IsDefaultTitleLabel starts True and the other two start False, so an untouched LabelEx gets the
' default title style. Setting another flag without clearing the default one layers both styles.
Imports System.Drawing
Imports ZenneNo.Forms

Namespace Forms
    ''' <summary>
    ''' Labelをカスタマイズコントロール
    ''' </summary>
    Public Class LabelEx
        Inherits LabelExBase

#Region "コンストラクタ..."
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

#End Region
#Region "プロパティ引き継ぎ・パラメタ(検証)..."
        ''' <summary>
        ''' このプロジェクトで使用する標準タイトルラベルならばTrueを設定します。Trueが設定されるとコントロールが追加されたタイミングで強制的にプロパティを書き換えます。
        ''' </summary>
        <System.ComponentModel.Category("Extend - 初期化")>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("このプロジェクトで使用する標準タイトルラベルならTrueを設定します。Trueが設定されるとコン" _
&"トロールが追加されたタイミングで強制的にプロパティを書き換えます。")>
        <System.ComponentModel.DefaultValue(True)>
        Public Property IsDefaultTitleLabel() As Boolean
            Get
                Return _isDefaultTitleLabel
            End Get
            Set(ByVal Value As Boolean)
                _isDefaultTitleLabel = Value
            End Set
        End Property
        ''' <summary>
        ''' This initial value must stay equal to DefaultValue(True) above. The designer omits the
        ''' property from generated code when they match, so a mismatch would change the value on
        ''' existing forms when they are reloaded.
        ''' </summary>
        Private _isDefaultTitleLabel As Boolean = True

        ''' <summary>
        ''' このプロジェクトで使用する必須タイトルラベルならばTrueを設定します。Trueが設定されるとコントロールが追加されたタイミングで強制的にプロパティを書き換えます。
        ''' </summary>
        <System.ComponentModel.Category("Extend - 初期化")>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("このプロジェクトで使用する必須タイトルラベルならTrueを設定します。Trueが設定されるとコン" _
&"トロールが追加されたタイミングで強制的にプロパティを書き換えます。")>
        <System.ComponentModel.DefaultValue(False)>
        Public Property IsMustTitleLabel() As Boolean
            Get
                Return _isMustTitleLabel
            End Get
            Set(ByVal Value As Boolean)
                _isMustTitleLabel = Value
            End Set
        End Property
        ''' <summary>
        ''' Initial False matches DefaultValue(False); change both together.
        ''' </summary>
        Private _isMustTitleLabel As Boolean = False

        ''' <summary>
        ''' このプロジェクトで使用する標準項目名の表示ラベルならばTrueを設定します。Trueが設定されるとコントロールが追加されたタイミングで強制的にプロパティを書き換えます。
        ''' </summary>
        <System.ComponentModel.Category("Extend - 初期化")>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("このプロジェクトで使用する標準項目名の表示ラベルならTrueを設定します。Trueが設定されるとコン" _
&"トロールが追加されたタイミングで強制的にプロパティを書き換えます。")>
        <System.ComponentModel.DefaultValue(False)>
        Public Property IsNamesLabel() As Boolean
            Get
                Return _isNamesLabel
            End Get
            Set(ByVal Value As Boolean)
                _isNamesLabel = Value
            End Set
        End Property
        ''' <summary>
        ''' As with the other flags, keep this initializer and DefaultValue in step.
        ''' </summary>
        Private _isNamesLabel As Boolean = False


#End Region

    End Class
End Namespace

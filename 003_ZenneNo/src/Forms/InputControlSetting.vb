' Holds two per-control input settings: whether Enter moves focus to the next control, and the
' item name used in messages about that control. This class only stores them.
Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' 入力を行うコントロールに関する設定群を保持するコンポーネント
    ''' </summary>
    ''' <remarks></remarks>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class InputControlSetting

        ''' <summary>
        ''' True by default with a matching DefaultValue, so only controls set to False get a line
        ''' in designer code.
        ''' </summary>
        Private _isMoveEnterKey As Boolean = True
        ''' <summary>
        ''' Enterキーにて、次のコントロールにフォーカスを移動する
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True), _
            DefaultValue(True), _
            Category("Extend - 動作"), _
            Description("Enterキーで次のコントロールに移動する場合はTrueを設定してください。")> _
        Public Property IsMoveEnterKey() As Boolean
            Get
                Return Me._isMoveEnterKey
            End Get
            Set(ByVal value As Boolean)
                Me._isMoveEnterKey = value
            End Set
        End Property

        ''' <summary>
        ''' The default is an empty string and is kept as is; this class has no fallback to any
        ''' other name.
        ''' </summary>
        Private _viewItemName As String = ""
        ''' <summary>
        ''' エラー等のメッセージ表示にて使用する項目名称
        ''' </summary>
        ''' <remarks></remarks>
        <Category("Extend - 表示"), _
            Description("エラー表示などで使用される項目の論理名を設定します"), _
            DefaultValue(""), _
            Browsable(True)> _
        Public Property ViewItemName() As String
            Get
                Return Me._viewItemName
            End Get
            Set(ByVal value As String)
                Me._viewItemName = value
            End Set
        End Property

    End Class

End Namespace

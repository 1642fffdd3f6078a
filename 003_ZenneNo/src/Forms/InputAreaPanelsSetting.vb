' Pairs one input area panel with a flag saying whether that panel takes part in the user-modified
' check. Several instances together describe multiple input areas.
Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' 複数の入力対象エリアを保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class InputAreaPanelsSetting

        ''' <summary>
        ''' Holds a reference only: the panel is neither created nor disposed here, and it stays
        ''' Nothing until assigned.
        ''' </summary>
        Private _inputPanel As PanelExBase = Nothing
        <Browsable(True), _
            Description("入力エリアパネルを設定してください"), _
            DefaultValue(GetType(PanelExBase), "Nothing"), _
            Category("Extend - その他")> _
        Public Property InputPanel() As PanelExBase
            Get
                Return Me._inputPanel
            End Get
            Set(ByVal value As PanelExBase)
                Me._inputPanel = value
            End Set
        End Property

        ''' <summary>
        ''' With no Category attribute, this property is listed under the property grid's default
        ''' Misc group, apart from InputPanel.
        ''' </summary>
        Private _isUserModifiedTarget As Boolean = False
        ''' <summary>
        ''' 値変更チェックの対象とするかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), _
            Description("UserModifiedの判定対象とする場合はTrueを設定してください"), _
            DefaultValue(False)> _
         Public Property IsUserModifiedTarget() As Boolean
            Get
                Return Me._isUserModifiedTarget
            End Get
            Set(ByVal value As Boolean)
                Me._isUserModifiedTarget = value
            End Set
        End Property

    End Class

End Namespace

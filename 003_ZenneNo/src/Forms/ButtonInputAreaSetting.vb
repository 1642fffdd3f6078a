Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' 入力エリアが有効になった時のボタンの状態を定義するコンポーネント
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class ButtonInputAreaSetting

        ''' <summary>対象の入力エリアパネル(Name で照合します)</summary>
        <DefaultValue(GetType(PanelExBase), "Nothing"), Description("対象となる入力エリアパネルを設定してください")> _
        Public Property InputAreaPanel() As PanelExBase = Nothing

        ''' <summary>True の場合、SetText をボタンの Text に設定します</summary>
        <DefaultValue(False), Description("Textを変更する場合はTrueを設定してください")> _
        Public Property IsTextChange() As Boolean = False

        ''' <summary>ボタンに設定する Text</summary>
        <DefaultValue(""), Description("入力エリアが有効になった時に設定するTextです")> _
        Public Property SetText() As String = ""

        ''' <summary>ボタンに設定する Enabled</summary>
        <DefaultValue(True), Description("入力エリアが有効になった時に設定するEnabledです")> _
        Public Property SetEnabled() As Boolean = True

        ''' <summary>ボタンに設定する Visible</summary>
        <DefaultValue(True), Description("入力エリアが有効になった時に設定するVisibleです")> _
        Public Property SetVisible() As Boolean = True

    End Class

End Namespace

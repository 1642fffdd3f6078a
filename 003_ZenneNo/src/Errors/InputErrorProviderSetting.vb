Imports System.ComponentModel

Namespace Errors

    ''' <summary>
    ''' コントロール独自のエラープロバイダ表示設定
    ''' </summary>
    ''' <remarks>Nothing means the ErrorProviderExBase default applies.</remarks>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class InputErrorProviderSetting

        ''' <summary>エラーアイコンとコントロールの間隔</summary>
        <DefaultValue(GetType(Integer?), Nothing), Description("エラーアイコンとコントロールとの間隔を指定します。未指定の場合は標準の設定となります。")> _
        Public Property IconPadding() As Integer?

        ''' <summary>エラーアイコンの配置位置</summary>
        <DefaultValue(GetType(ErrorIconAlignment?), Nothing), Description("エラーアイコンの配置位置を指定します。未指定の場合は標準の設定となります。")> _
        Public Property IconAlignment() As ErrorIconAlignment?

    End Class

End Namespace

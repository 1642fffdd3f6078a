Imports System.ComponentModel

Namespace Errors

    ''' <summary>
    ''' コントロールで処理するエラー処理(動作など)の設定
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class InputErrorSetting

        ''' <summary>[ Enabled=False ]の場合にも自動エラーチェックを実行するか</summary>
        <DefaultValue(False), Description("[ Enabled=False ]の場合に自動エラーチェックを実行する場合はTrueを設定してください")> _
        Public Property IsErrorCheckForDisabled() As Boolean = False

        ''' <summary>[ Visible=False ]の場合にも自動エラーチェックを実行するか</summary>
        <DefaultValue(False), Description("[ Visible=False ]の場合に自動エラーチェックを実行する場合はTrueを設定してください")> _
        Public Property IsErrorCheckForHide() As Boolean = False

        ''' <summary>[ ReadOnly=True ]の場合にも自動エラーチェックを実行するか</summary>
        <DefaultValue(False), Description("[ ReadOnly=True ]の場合に自動エラーチェックを実行する場合はTrueを設定してください")> _
        Public Property IsErrorCheckForReadOnly() As Boolean = False

        ''' <summary>自動エラーチェックの実行モード</summary>
        <DefaultValue(GetType(EnumType.ControlErrorCheckMode), "AllCheck"), Description("自動エラーチェックの実行モードを設定してください")> _
        Public Property RunErrorCheck() As EnumType.ControlErrorCheckMode = EnumType.ControlErrorCheckMode.AllCheck

    End Class

End Namespace

Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' コンボの選択変更時に連動してテキストを書き込むコントロールを定義するコンポーネント
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class ComboChangeItemLinkSetting

        ''' <summary>連動先に書き込む値の種類</summary>
        Public Enum LinkActionList
            ''' <summary>表示値</summary>
            DisplayMemberToText
            ''' <summary>ValueMember の値</summary>
            ValueMemberToText
            ''' <summary>選択項目の LinkPropertyName の値</summary>
            DataSourceItemToText
            ''' <summary>マルチカラム1列目の表示値</summary>
            MColumn1DisplayMemberToText
            ''' <summary>マルチカラム2列目の表示値</summary>
            MColumn2DisplayMemberToText
            ''' <summary>マルチカラム3列目の表示値</summary>
            MColumn3DisplayMemberToText
            ''' <summary>マルチカラム4列目の表示値</summary>
            MColumn4DisplayMemberToText
        End Enum

        ''' <summary>連動先に書き込む値の種類</summary>
        <DefaultValue(GetType(LinkActionList), "DisplayMemberToText"), Description("連動先に書き込む値の種類を設定します")> _
        Public Property LinkAction() As LinkActionList = LinkActionList.DisplayMemberToText

        ''' <summary>書き込み先のコントロール</summary>
        <DefaultValue(GetType(Control), "Nothing"), Description("値を書き込むコントロールを設定します")> _
        Public Property LinkControl() As Control = Nothing

        ''' <summary>未選択時に書き込む値</summary>
        <DefaultValue(""), Description("未選択時に書き込む値を設定します")> _
        Public Property NullValue() As String = ""

        ''' <summary>DataSourceItemToText で読み込むプロパティ名</summary>
        <DefaultValue(""), Description("DataSourceItemToTextの場合に読み込むプロパティ名を設定します")> _
        Public Property LinkPropertyName() As String = ""

    End Class

End Namespace

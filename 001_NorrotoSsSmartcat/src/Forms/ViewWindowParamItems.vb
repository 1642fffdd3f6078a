Imports System.ComponentModel

Namespace Forms
    ''' <summary>
    ''' 検索セレクター・検索ダイアログに指定する項目の定義クラス
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class ViewWindowParamItems
        ''' <summary>
        ''' 検索キーワード・表示項目の論理タイトルを取得または設定します
        ''' </summary>
        <Category("Extend - その他")>
        <Browsable(True)>
        <Description("検索キーワード・表示項目の論理タイトルを取得または設定します")>
        <DefaultValue("")>
        Public Property Text() As String = ""

        ''' <summary>
        ''' 検索ソースに指定されたエンティティのプロパティ名を取得または設定します
        ''' </summary>
        <Category("Extend - その他")>
        <Browsable(True)>
        <Description("検索ソースに指定されたエンティティのプロパティ名を取得または設定します")>
        <DefaultValue("")>
        Public Property DataPropertyName() As String = ""

        ''' <summary>
        ''' 項目の表示幅を取得または設定します
        ''' </summary>
        <Category("Extend - その他")>
        <Browsable(True)>
        <Description("項目の表示幅を取得または設定します")>
        <DefaultValue(100)>
        Public Property Width() As Int32 = 100

    End Class
End Namespace

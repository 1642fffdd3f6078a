' Extends the search call parameters with what the search window needs at run time: how results
' are bound, the data source, the member to return, and slots for the outcome. The three outcome
' properties are hidden from the property grid, so they are set and read from code. Typing the
' source and the results as Object keeps this class free of any entity type.
Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' 簡易検索画面呼び出し時に必要なパラメータクラス
    ''' </summary>
    ''' <remarks></remarks>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class EasySearchWindowParams
        Inherits EasySearchWindowCallParams

        ''' <summary>
        ''' The members carry implicit values, DataSource = 0 and Manual = 1. The DefaultValue on
        ''' SearchBindMode names DataSource by string, so renaming the member means updating that
        ''' text too.
        ''' </summary>
        Public Enum SearchBindModeList
            DataSource
            Manual
        End Enum

        Private _searchBindMode As SearchBindModeList = SearchBindModeList.DataSource
        <Browsable(True), _
            DefaultValue(GetType(SearchBindModeList), "DataSource"), _
            Category("Extend - その他"), _
            Description("検索画面で使用するバインドモードを設定してください")> _
        Public Property SearchBindMode() As SearchBindModeList
            Get
                Return Me._searchBindMode
            End Get
            Set(ByVal value As SearchBindModeList)
                Me._searchBindMode = value
            End Set
        End Property

        ''' <summary>
        ''' Any object is accepted; nothing here checks that it is a list or that it matches the
        ''' items' DataPropertyName values.
        ''' </summary>
        Private _searchDataSource As Object = Nothing
        ''' <summary>
        ''' 検索時にデータソースとして使用するプロパティ
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True), _
             DefaultValue(GetType(Object), "Nothing"), _
             Description("簡易検索画面で使用するデータソースを設定してください"), _
             Category("Extend - その他")> _
         Public Property SearchDataSource() As Object
            Get
                Return Me._searchDataSource
            End Get
            Set(ByVal value As Object)
                Me._searchDataSource = value
            End Set
        End Property

        ''' <summary>
        ''' Kept in its own field, separate from DefaultResultMember in the base class, and this
        ''' class copies neither into the other.
        ''' </summary>
        Private _resultMember As String = ""
        ''' <summary>
        ''' 検索時に結果として返すべきメンバ名称
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True), _
            Category("Extend - その他"), _
            Description("検索結果として返されるメンバ名を設定してください。また、自動で設定が読込まれる場合でもここに値を設定することでこの内容に上書きできます。"), _
            DefaultValue("")> _
        Public Property ResultMember() As String
            Get
                Return Me._resultMember
            End Get
            Set(ByVal value As String)
                Me._resultMember = value
            End Set
        End Property

        ''' <summary>
        ''' Starts False on each new instance and is never reset here, so an instance reused across
        ''' searches keeps the last value until code sets it again.
        ''' </summary>
        Private _isSearchCancel As Boolean = False
        <Browsable(False), _
            DefaultValue(False)> _
        Public Property IsSearchCancel() As Boolean
            Get
                Return Me._isSearchCancel
            End Get
            Set(ByVal value As Boolean)
                Me._isSearchCancel = value
            End Set
        End Property

        Private _resultSelectValue As Object = Nothing
        <Browsable(False), _
            DefaultValue(GetType(Object), "Nothing")> _
        Public Property ResultSelectValue() As Object
            Get
                Return Me._resultSelectValue
            End Get
            Set(ByVal value As Object)
                Me._resultSelectValue = value
            End Set
        End Property

        Private _resultSelectDataBoundItem As Object = Nothing
        ''' <summary>
        ''' 画面にて選択されたオブジェクト
        ''' </summary>
        ''' <remarks>この値を直接参照してしまうと参照エンティティへの型依存を増大してしまうため要注意</remarks>
        <Browsable(False), _
            DefaultValue(GetType(Object), "Nothing")> _
        Public Property ResultSelectDataBoundItem() As Object
            Get
                Return Me._resultSelectDataBoundItem
            End Get
            Set(ByVal value As Object)
                Me._resultSelectDataBoundItem = value
            End Set
        End Property

    End Class

End Namespace

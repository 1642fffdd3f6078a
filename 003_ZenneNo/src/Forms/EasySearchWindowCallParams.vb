' Carries the list of search items for a simple search window, plus a member name to return as the
' result by default. The list is exposed read-only but can be replaced wholesale through
' SetSearchItems, and the getter hands out the current list object itself rather than a copy.
Imports System.ComponentModel

Namespace Forms

    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class EasySearchWindowCallParams

        ''' <summary>
        ''' 検索項目一覧
        ''' </summary>
        ''' <remarks></remarks>
        Protected _searchItems As New System.Collections.Generic.List(Of EasySearchWindowParamItems)
        ''' <summary>
        ''' Content visibility makes the designer serialize the list's items, adding each into the
        ''' existing list, so the property needs no setter.
        ''' </summary>
        <Browsable(True), _
             Category("Extend - その他"), _
             Description("検索キーワード・結果表示項目を設定してください"), _
             DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property SearchItems() As System.Collections.Generic.List(Of EasySearchWindowParamItems)
            Get
                Return Me._searchItems
            End Get
        End Property

        Private _defaultResultMember As String = ""
        ''' <summary>
        ''' 検索結果として返すメンバ名称
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(False), _
             Description("自動設定で初期値として使用する検索結果として返されるメンバ名を設定してください"), _
             DefaultValue(""), _
             Category("Extend - その他")> _
         Public Property DefaultResultMember() As String
            Get
                Return Me._defaultResultMember
            End Get
            Set(ByVal value As String)
                Me._defaultResultMember = value
            End Set
        End Property

        ''' <summary>
        ''' Stores the passed reference itself: later edits to that list show through SearchItems,
        ''' and passing Nothing makes SearchItems return Nothing.
        ''' </summary>
        Public Sub SetSearchItems(ByVal value As System.Collections.Generic.List(Of EasySearchWindowParamItems))
            Me._searchItems = value
        End Sub

    End Class

End Namespace

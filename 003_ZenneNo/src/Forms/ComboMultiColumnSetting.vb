' Holds two designer-editable settings for a multi-column combo box: which data source property
' the combo shows, and how wide that display is. The ExpandableObjectConverter lets the property
' grid open an instance as a nested, expandable entry.
Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' マルチカラムコンボボックス用の設定を保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class ComboMultiColumnSetting

        ''' <summary>
        ''' The initializer matches DefaultValue(""), so an untouched value stays out of
        ''' designer-generated code; change both together.
        ''' </summary>
        Private _displayMember As String = ""

        <Browsable(True), _
            DefaultValue(""), _
            Category("Extend - 表示"), _
            Description("コンボに表示されるデータソースのプロパティを設定してください")> _
         Public Property DisplayMember() As String
            Get
                Return Me._displayMember
            End Get
            Set(ByVal value As String)
                Me._displayMember = value
            End Set
        End Property

        ''' <summary>
        ''' 0 is both the initial value and the DefaultValue; nothing here rejects a negative width.
        ''' </summary>
        Private _displayWidth As Integer = 0
        <DefaultValue(0), _
             Browsable(True), _
             Description("コンボに表示される内容の幅を設定してください"), _
             Category("Extend - 表示")> _
         Public Property DisplayWidth() As Integer
            Get
                Return Me._displayWidth
            End Get
            Set(ByVal value As Integer)
                Me._displayWidth = value
            End Set
        End Property

    End Class

End Namespace

' Holds the settings for a data import as a component that can be placed on a form in the
' designer. It covers whether automatic field checks run, whether error messages carry the field's
' logical name, the fields to read, the standard error texts, the captions for row-level and
' whole-table errors, and how field values are trimmed. Each member here only stores a value, and
' nothing in this class reads them, so their effect lies with the code that consumes this
' component. Defaults come from the field initializers, and each DefaultValue attribute repeats
' that value so the designer writes a property into the form's code only when it differs.
Imports ZenneNo.Errors
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

Namespace Forms

    <ToolboxBitmap(GetType(UserControl))> _
    Public Class ImportDataSetting
        Inherits Component

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The designer calls this overload with the form's components container, and adding the
        ''' component there ties its disposal to the form's.
        ''' </summary>
        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        ''' <summary>
        ''' The clean up.
        ''' </summary>
        ''' <param name="disposing">
        ''' The disposing.
        ''' </param>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        Private _isAutoFieldsCheck As Boolean = True
        ''' <summary>
        ''' 自動項目チェックを実行する場合はTrueを設定します。
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(True)> _
        <Category("その他")> _
        <Browsable(True)> _
        <Description("自動項目チェックを実行する場合はTrueを設定します。")> _
        Public Property IsAutoFieldsCheck() As Boolean
            Get
                Return _isAutoFieldsCheck
            End Get
            Set(ByVal value As Boolean)
                _isAutoFieldsCheck = value
            End Set
        End Property


        Private _isAppendErrorFiledName As Boolean = False
        ''' <summary>
        ''' エラーメッセージに、[エラー項目の論理名]を付加する場合はTrueを設定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Category("その他")> _
        <DefaultValue(False)> _
        <Browsable(True)> _
        <Description("エラーメッセージに[ エラー項目の論理名 ]を付加する場合はTrueを設定します。")> _
        Public Property IsAppendErrorFiledName() As Boolean
            Get
                Return _isAppendErrorFiledName
            End Get
            Set(ByVal value As Boolean)
                _isAppendErrorFiledName = value
            End Set
        End Property

        ''' <summary>
        ''' Like the error message object below, this list is created once and has no setter; with
        ''' Content serialization the designer emits additions to this existing instance, so the
        ''' reference stays the same and is never Nothing.
        ''' </summary>
        Private _fields As New List(Of ImportDataField)
        ''' <summary>
        ''' 本階層の下にあるフィールドをとりこみます。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True)> _
        <Category("その他")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        <Description("読み込みを行うフィールド情報を設定します。")> _
        Public ReadOnly Property Fields() As List(Of ImportDataField)
            Get
                Return _fields
            End Get
        End Property

        Private _errorMsg As New InputErrorMessageImport
        ''' <summary>
        ''' 標準チェックで使用するエラーメッセージです。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True)> _
        <Category("Extend - エラーチェック")> _
        <Description("標準チェックで使用するエラーメッセージです。")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ErrorMsg() As InputErrorMessageImport
            Get
                Return _errorMsg
            End Get
        End Property

        ''' <summary>
        ''' This initializer and the DefaultValue string below must stay equal (the same holds for
        ''' the whole-table title), or the designer will misjudge which forms hold a customised
        ''' caption.
        ''' </summary>
        Private _rowErrorTitle As String = "行エラー"
        ''' <summary>
        ''' 行レベルエラーで表示される[エラー項目の論理名]を設定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True)> _
        <DefaultValue("行エラー")> _
        <Category("その他")> _
        <Description("行レベルエラーで表示される[ エラー項目の論理名 ]を設定します。")> _
        Public Property RowErrorTitle() As String
            Get
                Return _rowErrorTitle
            End Get
            Set(ByVal value As String)
                ' Any string is stored as given, including an empty string or Nothing; no check is
                ' made here.
                _rowErrorTitle = value
            End Set
        End Property

        Private _tableErrorTitle As String = "全体エラー"
        ''' <summary>
        ''' 全体レベルエラーで表示される[エラー項目の論理名]を設定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True)> _
        <DefaultValue("全体エラー")> _
        <Category("その他")> _
        <Description("全体レベルエラーで表示される[ エラー項目の論理名 ]を設定します。")> _
        Public Property TableErrorTitle() As String
            Get
                Return _tableErrorTitle
            End Get
            Set(ByVal value As String)
                _tableErrorTitle = value
            End Set
        End Property


        ''' <summary>
        ''' Defaults to AllTrimEndEntity (3). The enum values come in two matching runs: 1 to 3 act
        ''' on all fields, and 4 to 6 act only on fields named in the EditTrimEntity setting. Each
        ''' run is ordered both ends, start, end, so an EditOnly value equals its all-fields
        ''' counterpart plus 3, for example EditTrimEndEntityOnly 6 against AllTrimEndEntity 3.
        ''' </summary>
        Private _fieldsTrim As FieldTrimType = FieldTrimType.AllTrimEndEntity
        ''' <summary>
        ''' 各フィールドに対しての 自動Trim を指定します(Trimされる文字⇒全角／半角スペース)。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True)> _
        <Category("ＣＳＶ／固定長")> _
        <DefaultValue(GetType(FieldTrimType), "AllTrimEndEntity")> _
        <Description("各フィールドに対して自動でTrimを実行するかを設定します。Trimされる文字は、全角／半角スペースです。")> _
        Public Property FieldsTrim() As FieldTrimType
            Get
                Return _fieldsTrim
            End Get
            Set(ByVal value As FieldTrimType)
                _fieldsTrim = value
            End Set
        End Property

        ''' <summary>
        ''' 自動Trim種別
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum FieldTrimType
            ''' <summary>
            ''' 全てのフィールドでTrimを実行しない
            ''' </summary>
            ''' <remarks></remarks>
            None = 0
            ''' <summary>
            ''' 全てのフィールドで全角／半角Trimを実行
            ''' </summary>
            ''' <remarks></remarks>
            AllTrimEntity = 1
            ''' <summary>
            ''' 全てのフィールドで先端の全角／半角Trimを実行
            ''' </summary>
            ''' <remarks></remarks>
            AllTrimStartEntity = 2
            ''' <summary>
            ''' 全てのフィールドで後端の全角／半角Trimを実行
            ''' </summary>
            ''' <remarks></remarks>
            AllTrimEndEntity = 3
            ''' <summary>
            ''' EditTrimEntity設定で指定されているフィールドにて全角／半角Trimを実行
            ''' </summary>
            ''' <remarks></remarks>
            EditTrimEntityOnly = 4
            ''' <summary>
            ''' EditTrimEntity設定で指定されているフィールドにて先端の全角／半角Trimを実行
            ''' </summary>
            ''' <remarks></remarks>
            EditTrimStartEntityOnly = 5
            ''' <summary>
            ''' EditTrimEntity設定で指定されているフィールドにて後端の全角／半角Trimを実行
            ''' </summary>
            ''' <remarks></remarks>
            EditTrimEndEntityOnly = 6
        End Enum

    End Class

End Namespace

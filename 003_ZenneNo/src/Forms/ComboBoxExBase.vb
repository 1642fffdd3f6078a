' A ComboBox that adds per-key input filtering, whole-value error checks, clearing, a modal search
' dialog, pushing the selection into linked controls, saving and restoring its value, multi-column
' owner drawing, and automatic case, width and padding conversion of its text. Typed characters
' pass through OnKeyPress, which applies the byte-length limit, case conversion and the type
' filter. On Enter it runs ErrorCheck, updates linked controls and moves focus. ErrorCheck and
' ControlClear raise before/after events, and when IsControlValueManagement is on they save or
' restore the value through the hosting FormExBase. A dictionary from ValueMember values to item
' indexes is rebuilt on data-source changes and backs the lookups used by typed text, restore and
' search. Text reads and writes go through the auto-format helpers, so callers can see a different
' string from the one the base control holds.
Option Explicit On 
Option Strict On
Imports System.ComponentModel
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports ZenneNo.Intfs
Imports ZenneNo.Errors
Imports ZenneNo.Utility
Imports ZenneNo.EnumType
Imports ZenneNo.Exceptions
Namespace Forms

    ''' <summary>
    ''' The settings below are plain stored fields that are only read when a key, draw, focus,
    ''' clear, search or check event happens. Changing a setting takes effect at the next such event
    ''' and does not re-check or reformat text that is already in the control.
    ''' </summary>
    <ToolboxBitmap(GetType(ComboBox))> _
    Public Class ComboBoxExBase
        Inherits ComboBox
            Implements IInputControl, _
                    IInputError, _
                    IControlClear, _
                    IControlSearch, _
                    IUserModified, _
                    ILinkControl, _
                    IControlValueManagement

#Region "コンストラクタ"
        ''' <summary>
        ''' No setup happens here; every piece of state comes from the field initializers, so a new
        ''' instance starts with no lookup map, no link settings and an empty modified snapshot.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

#Region "ILinkControl - 変数"
        ''' <summary>
        ''' The list is returned live and the property has no setter, so Content serialization makes
        ''' the designer add entries to this same list instead of assigning a new one. Callers
        ''' change the links by editing the returned list.
        ''' </summary>
        <Browsable(True), Category("Extend - 動作"), _
            Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。"), _
            DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property LinkControl() As List(Of LinkControlSetteing) Implements ILinkControl.LinkControl
            Get
                Return _linkControl
            End Get
        End Property
#End Region

#Region "ILinkControl - イベント"
        ''' <summary>
        ''' EnabledまたはVisibleいずれかのプロパティ変更時のイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event EnabledAnyChanged(ByVal sender As Object, e As EventArgs) Implements ILinkControl.EnabledAnyChanged

        ''' <summary>
        ''' Visibleプロパティ変更時のイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event VisibleAnyChanged(ByVal sender As Object, e As EventArgs) Implements ILinkControl.VisibleAnyChanged
#End Region

#Region "ILinkControl - Enabledプロパティ"
        ''' <summary>
        ''' Enabledプロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shadows Property Enabled() As Boolean Implements ILinkControl.Enabled
            Get
                ' Shadows only hides the base member by name. Code that sets Enabled through a
                ' Control or ComboBox reference goes straight to the base property and raises no
                ' EnabledAnyChanged; only calls typed as this class or as ILinkControl reach the
                ' setter below.
                Return MyBase.Enabled
            End Get
            Set(value As Boolean)
                ' The base value is set before the event is raised, so handlers read the new
                ' state. The event fires on every assignment, even when the value does not change.
                MyBase.Enabled = value
                OnEnabledAnyChanged(New EventArgs)
            End Set
        End Property
#End Region

#Region "ILinkControl - Visibleプロパティ"
        ''' <summary>
        ''' Visiblerプロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shadows Property Visible() As Boolean Implements ILinkControl.Visible
            Get
                ' The getter reads MyBase.Visible, which is also False when any parent is hidden,
                ' so it can report False even though True was last assigned here.
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                ' As with Enabled, the base value changes first and the event is raised on every
                ' assignment, including ones that repeat the current value.
                MyBase.Visible = value
                OnVisibleAnyChanged(New EventArgs)
            End Set
        End Property
#End Region

#Region "ILinkControl - OnEnabledAnyChanged"
        ''' <summary>
        ''' Property changes made in the designer would otherwise raise the runtime link event
        ''' inside the designer host, so the event is suppressed there.
        ''' </summary>
        Protected Friend Sub OnEnabledAnyChanged(e As EventArgs) Implements ILinkControl.OnEnabledAnyChanged
            If DesignMode Then Exit Sub
            RaiseEvent EnabledAnyChanged(Me, e)
        End Sub
#End Region

#Region "ILinkControl - OnVisibleAnyChanged"
        ''' <summary>
        ''' Uses the same design-time guard as OnEnabledAnyChanged, so Visible edits made in the
        ''' designer raise nothing.
        ''' </summary>
        Protected Friend Sub OnVisibleAnyChanged(e As EventArgs) Implements ILinkControl.OnVisibleAnyChanged
            If DesignMode Then Exit Sub
            RaiseEvent VisibleAnyChanged(Me, e)
        End Sub
#End Region
        
#Region "IInputError - イベント"
        ''' <summary>
        ''' エラーチェック直前に発生するイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event ErrorChecking(ByVal sender As Object, ByVal e As ErrorCheckingEventArgs) Implements IInputError.ErrorChecking

        ''' <summary>
        ''' エラーチェック実行時のイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event ErrorChecked(ByVal sender As Object, ByVal e As ErrorCheckedEventArgs) Implements IInputError.ErrorChecked
#End Region

#Region "IInputControl　- イベント"
        ''' <summary>
        ''' KeyPressイベントでEnterキーが押された時に発生するイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event KeyPressEnter(ByVal sender As Object, ByVal e As KeyPressEnterEventArgs) Implements IInputControl.KeyPressEnter
#End Region

#Region "IControlClear - イベント"
        ''' <summary>
        ''' コントロールがクリアされる前に発生するイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event ControlClearing(ByVal sender As Object, ByVal e As ControlClearingEventArgs) Implements IControlClear.ControlClearing

        ''' <summary>
        ''' コントロールがクリアされる後に発生するイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event ControlCleared(ByVal sender As Object, ByVal e As ControlClearedEventArgs) Implements IControlClear.ControlCleared
#End Region

#Region "IControlSearch - イベント"
        ''' <summary>
        ''' 検索実行前のイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event ControlSearching(ByVal sender As Object, ByVal e As ControlSearchingEventArgs) Implements IControlSearch.ControlSearching

        ''' <summary>
        ''' 検索実行後のイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event ControlSearched(ByVal sender As Object, ByVal e As ControlSearchedEventArgs) Implements IControlSearch.ControlSearched

        ''' <summary>
        ''' ユーザー独自の検索が必要の場合に発生するイベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Event UserControlSearch(ByVal sender As Object, ByVal e As UserControlSearchEventArgs) Implements IControlSearch.UserControlSearch
#End Region

#Region "独自イベント - 定義"
        ''' <summary>
        ''' Raised from AutoFormatGetText on every read of Text, including the control's own
        ''' internal reads, when IsAutoFormat is UserFormat and the style is not DropDownList. The
        ''' handler's TextValue becomes the value returned.
        ''' </summary>
        Public Event UserFormatGetText(ByVal sender As Object, ByVal e As UserFormatGetTextEventArgs)
        ''' <summary>
        ''' Raised last on every Text assignment in UserFormat mode. It receives the text already
        ''' shaped by the Enter or Leave handler plus a flag telling which one ran, and its
        ''' TextValue is what gets stored.
        ''' </summary>
        Public Event UserFormatSetText(ByVal sender As Object, ByVal e As UserFormatSetTextEventArgs)
        ''' <summary>
        ''' Raised when the control gains focus and on Text assignments made while this control is
        ''' the form's active control. It converts display text into the form used for editing.
        ''' </summary>
        Public Event UserFormatEnter(ByVal sender As Object, ByVal e As UserFormatEnterEventArgs)
        ''' <summary>
        ''' Raised when focus leaves and on Text assignments made while the control is not active.
        ''' It converts edit text into the form used for display.
        ''' </summary>
        Public Event UserFormatLeave(ByVal sender As Object, ByVal e As UserFormatLeaveEventArgs)
#End Region

#Region "IInputControl、IInputError、IControlClear・・・ - 共通使用"
        ''' <summary>
        ''' 共通使用項目
        ''' </summary>
        ''' <remarks></remarks>
        Private _myControlSetting As New InputControlSetting

        ''' <summary>
        ''' Maxlengthの制御方法をSJis文字とするか
        ''' </summary>
        ''' <remarks></remarks>
        Private _isMaxLengthSJis As Boolean = True
#End Region

#Region "IInputControl　- 自動ON/OFF"
        ''' <summary>
        ''' キー入力の関連動作をONとする場合
        ''' </summary>
        ''' <remarks></remarks>
        Private _isAutoFormat As AutoFormatList = AutoFormatList.None

        ''' <summary>
        ''' 選択内容が変更された場合にコントロール内容を連動して書き込みする場合の内容
        ''' </summary>
        ''' <remarks></remarks>
        Private _changeItemLinkSetting As New List(Of ComboChangeItemLinkSetting)

        ''' <summary>
        ''' 入力内容を自動的に大文字／小文字に変換する設定
        ''' </summary>
        ''' <remarks></remarks>
        Private _autoCast As AutoCastList = AutoCastList.None
#End Region

#Region "IInputControl　- 自動ON/OFF - ILinkControl"
        ''' <summary>
        ''' 自コントロールに連動する他のコントロールリスト(ILinkControl)
        ''' </summary>
        ''' <remarks></remarks>
        Private _linkControl As New List(Of LinkControlSetteing)
#End Region

#Region "IInputError　- 自動チェック"
        ''' <summary>
        ''' エラーチェックの方法
        ''' </summary>
        ''' <remarks></remarks>
        Private _errorCheckType As ErrorCheckTypeList = ErrorCheckTypeList.None

        ''' <summary>
        ''' ErrorCheckTypeがNumericの場合にマイナスを設定可能とする場合はTrue
        ''' </summary>
        ''' <remarks></remarks>
        Private _isNumericMinus As Boolean = False

        ''' <summary>
        ''' ErrorCheckTypeがNumericの場合に許容される整数部の桁数
        ''' </summary>
        ''' <remarks></remarks>
        Private _maxNumericSeisu As Integer = 0

        ''' <summary>
        ''' ErrorCheckTypeがNumericの場合に許容される小数部の桁数
        ''' </summary>
        ''' <remarks></remarks>
        Private _maxNumericSyosu As Integer = 0

        ''' <summary>
        ''' コントロールに存在するエラー文字列
        ''' </summary>
        ''' <remarks></remarks>
        Private _errorInfo As New InputErrorInfo

        ''' <summary>
        ''' エラーチェックにおける必須チェック方法
        ''' </summary>
        ''' <remarks></remarks>
        Private _mustInputType As MustInputTypeList = MustInputTypeList.None

        ''' <summary>
        ''' エラープロバイダ表示設定情報
        ''' </summary>
        ''' <remarks></remarks>
        Private _errorProviderSetting As New InputErrorProviderSetting

        ''' <summary>
        ''' エラー情報
        ''' </summary>
        ''' <remarks></remarks>
        Private _errorSetting As New InputErrorSetting

        ''' <summary>
        ''' DropDownStyleが必須入力で無い場合に適用
        ''' コンボに設定された内容と一致しなかった場合にエラーとするかを表す
        ''' </summary>
        ''' <remarks></remarks>
        Private _unMatchListError As Boolean = True
#End Region

#Region "IControlClear - 変数定義"
        ''' <summary>
        ''' クリアを行うかを表す値
        ''' </summary>
        ''' <remarks></remarks>
        Private _isControlClear As Boolean = True

        ''' <summary>
        ''' クリアを行う場合の種別
        ''' </summary>
        ''' <remarks></remarks>
        Private _clearTypeList As ClearTypeList = ClearTypeList.TopItem

        ''' <summary>
        ''' ClearKeyが押された時に自動的にコントロールをクリアする場合は、True
        ''' </summary>
        ''' <remarks></remarks>
        Private _clearKeyDown As Boolean = True

        ''' <summary>
        ''' ClearTypeがUserSelectの場合のクリア値
        ''' </summary>
        ''' <remarks></remarks>
        Private _clearValue As Object = Nothing
#End Region

#Region "IInputControl　- MultiColumn - 定義"
        ''' <summary>
        ''' マルチカラムを使用するかを設定するフラグ　True:使用
        ''' </summary>
        ''' <remarks></remarks>
        Private _isMultiColumn As Boolean = False

        ''' <summary>
        ''' カラム情報１
        ''' </summary>
        ''' <remarks></remarks>
        Private _multiColumnSetting1 As New ComboMultiColumnSetting

        ''' <summary>
        ''' カラム情報２
        ''' </summary>
        ''' <remarks></remarks>
        Private _multiColumnSetting2 As New ComboMultiColumnSetting

        ''' <summary>
        ''' カラム情報３
        ''' </summary>
        ''' <remarks></remarks>
        Private _multiColumnSetting3 As New ComboMultiColumnSetting

        ''' <summary>
        ''' カラム情報４
        ''' </summary>
        ''' <remarks></remarks>
        Private _multiColumnSetting4 As New ComboMultiColumnSetting
#End Region

#Region "IControlExDropDown - 変数"
        ''' <summary>
        ''' Enterキーが押された後の動作
        ''' </summary>
        ''' <remarks></remarks>
        Private _enterKeyWaitAction As EnterKeyWaitActions = EnterKeyWaitActions.None
#End Region

#Region "IUserModified - 定義"
        ''' <summary>
        ''' ユーザーが内容を変更していればTrueを返す
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public ReadOnly Property UserModified() As Boolean Implements IUserModified.UserModified
            Get
                '非表示であればFalse
                If Not Enabled Then Return False
                ' A disabled or hidden control never counts as modified, whatever its value. The
                ' shadowed properties read the base values, so a control inside a hidden parent
                ' also reports unmodified.
                If Not Visible Then Return False
                ' DropDownList compares SelectedIndex; editable styles compare Text. Both
                ' snapshots start at -1 and "", so a DropDownList showing item 0 reports modified
                ' until UserModifiedReset is called once.
                If DropDownStyle = ComboBoxStyle.DropDownList Then
                    If SelectedIndex = _modifiedValueSelectedIndex Then Return False
                Else
                    ' This comparison uses the formatted Text. UserModifiedReset also stores the
                    ' formatted Text, so the two sides are formatted the same way.
                    If Text = _modifiedValueText Then Return False
                End If
                '変更あり 
                Return True
            End Get
        End Property

        ''' <summary>
        ''' ユーザーの内容比較用 - SelectedIndexの値
        ''' </summary>
        ''' <remarks></remarks>
        Private _modifiedValueSelectedIndex As Integer = -1

        ''' <summary>
        ''' ユーザーの内容比較用 - DropDownStyleがDropDownListでない場合のText
        ''' </summary>
        ''' <remarks></remarks>
        Private _modifiedValueText As String = ""
#End Region

#Region "IInputControl - プロパティ"
        ''' <summary>
        ''' 入力関連のコントロール全般での共通設定
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue(False), Browsable(True), _
            DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
            Category("Extend - 動作"), _
            Description("入力関連のコントロール全般での共通設定を行います。")> _
        Public ReadOnly Property ControlSetting() As InputControlSetting Implements IInputControl.ControlSetting
            Get
                ' The returned object is shared. OnKeyPress reads its IsMoveEnterKey flag on every
                ' Enter key, so edits to the object take effect at once.
                Return _myControlSetting
            End Get
        End Property

        ''' <summary>
        ''' MaxLengthの制御をShift_JISとするか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue(True), Browsable(True), Category("Extend - 動作"), _
            Description("MaxLengthの制御をShift_JISとする場合はTrueを設定してください。")> _
        Public Property IsMaxLengthSJis() As Boolean
            Get
                ' When False, MaxLengthTextChanged stops trimming text by byte count, and the flag
                ' is also passed to the key-press limit check in OnKeyPress.
                Return _isMaxLengthSJis
            End Get
            Set(value As Boolean)
                _isMaxLengthSJis = value
            End Set
        End Property

        ''' <summary>
        ''' 自動書式変換の設定
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - 動作"), _
            DefaultValue(GetType(AutoFormatList), "None"), _
            Description("設定した内容で自動的に書式を変換して表示やTextプロパティの内容などを取得／設定します。")> _
        Public Property IsAutoFormat() As AutoFormatList
            Get
                ' PadZero and PadZeroOnly both left-pad numeric text with zeros to MaxLength on
                ' read, write and leave. Only PadZero strips the padding again when focus enters.
                ' UserFormat hands all conversion to the UserFormat events.
                Return _isAutoFormat
            End Get
            Set(value As AutoFormatList)
                _isAutoFormat = value
            End Set
        End Property

        ''' <summary>
        ''' 選択内容が変更された場合に連動するコントロールの設定
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
            Browsable(True), Category("Extend - 動作"), _
            Description("選択内容が変更された場合に連動するコントロールの動作方法を設定します。")> _
        Public ReadOnly Property ChangeItemLinkSetting() As List(Of ComboChangeItemLinkSetting)
            Get
                ' Each entry is applied in list order whenever the selected index changes, on
                ' Enter in OnKeyPress, and on Leave. The same target can therefore be written
                ' several times during one user action.
                Return _changeItemLinkSetting
            End Get
        End Property

        ''' <summary>
        ''' 入力内容の自動変換設定
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作"), Browsable(True), _
            Description("入力内容の自動変換に関する内容を設定します(大文字／小文字など)。"), _
            DefaultValue(GetType(AutoCastList), "None")> _
        Public Property AutoCast() As AutoCastList
            Get
                ' Applied to each typed character in AutoCastKeyPress and to the whole text on
                ' each TextChanged. Neither step runs when the style is DropDownList.
                Return _autoCast
            End Get
            Set(value As AutoCastList)
                _autoCast = value
            End Set
        End Property
#End Region

#Region "IInputError　- プロパティ"
        ''' <summary>
        ''' エラーチェックの方法
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - エラーチェック"), _
            Description("エラーチェックの動作を設定します。設定値の詳しい内容は、[ ZenneNo.Forms.ComboBoxExBase.ErrorCheckTypeList ]を参照してください。"), _
            DefaultValue(GetType(ErrorCheckTypeList), "None"), Browsable(True)> _
        Public Property ErrorCheckType() As ErrorCheckTypeList
            Get
                ' This one value drives three separate steps: the per-key filter in
                ' ErrorCheckKeyPress, the whole-text check in MyErrorCheck, and the width
                ' conversion in AutoCastTextChanged. The width conversion only runs when AutoCast
                ' is not None.
                Return _errorCheckType
            End Get
            Set(value As ErrorCheckTypeList)
                _errorCheckType = value
            End Set
        End Property

        ''' <summary>
        ''' Numericの場合にマイナスを許可するか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("エラーチェックでNumericが選択されている場合にマイナスを許可す場合はTrueを設定します。"), _
            Category("Extend - エラーチェック"), DefaultValue(False), Browsable(True)> _
        Public Property IsNumericMinus() As Boolean
            Get
                ' Lets the '-' key through the Numeric key filter, is passed to
                ' SharedCheck.IsNumeric, and chooses the wording put into the $param3$ slot of the
                ' error message.
                Return _isNumericMinus
            End Get
            Set(value As Boolean)
                _isNumericMinus = value
            End Set
        End Property

        ''' <summary>
        ''' Numericの場合の整数部の桁数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue(0), Category("Extend - エラーチェック"), Browsable(True), _
            Description("エラーチェックでNumericが選択されている場合の許容される整数部の桁数を設定します。")> _
        Public Property MaxNumericSeisu() As Integer
            Get
                ' Passed unchanged to SharedCheck.IsNumeric and substituted into $param1$ of the
                ' Numeric error message.
                Return _maxNumericSeisu
            End Get
            Set(value As Integer)
                _maxNumericSeisu = value
            End Set
        End Property

        ''' <summary>
        ''' Numericの場合の小数部の桁数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - エラーチェック"), _
            Description("エラーチェックでNumericが選択されている場合の許容される小数部の桁数を設定します。"), _
            DefaultValue(0)> _
        Public Property MaxNumericSyosu() As Integer
            Get
                ' When this is 0, the Numeric key filter rejects '.', so a decimal point can only
                ' arrive through pasted or assigned text. The value is also substituted into
                ' $param2$.
                Return _maxNumericSyosu
            End Get
            Set(value As Integer)
                _maxNumericSyosu = value
            End Set
        End Property

        ''' <summary>
        ''' コントロールに存在するエラー情報
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public ReadOnly Property ErrorInfo() As InputErrorInfo Implements IInputError.ErrorInfo
            Get
                ' ClearErrorItem replaces this object rather than emptying it, so a reference a
                ' caller kept from an earlier call goes stale after the next ErrorCheck or
                ' ControlClear.
                Return _errorInfo
            End Get
        End Property

        ''' <summary>
        ''' 必須選択チェックの方法
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue(GetType(MustInputTypeList), "None"), Category("Extend - エラーチェック"), _
            Description("必須選択チェックを行うかを設定します。必須チェックは、DropDownの設定を確認して正しく設定する必要があります。"), _
            Browsable(True)> _
        Public Property MustInputType() As MustInputTypeList
            Get
                ' None and Normal share the value 0, and NotNull shares the value of
                ' MustInputText, so each pair produces exactly the same checks in ErrorCheck and
                ' MyErrorCheck.
                Return _mustInputType
            End Get
            Set(value As MustInputTypeList)
                _mustInputType = value
            End Set
        End Property

        ''' <summary>
        ''' エラープロバイダ表示設定情報
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - エラーチェック"), _
            Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。"), _
            DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ErrorProviderSetting() As InputErrorProviderSetting Implements IInputError.ErrorProviderSetting
            Get
                ' Passed with every SetError call that reports a message. The call that clears
                ' errors does not use it.
                Return _errorProviderSetting
            End Get
        End Property

        ''' <summary>
        ''' エラー処理の設定情報
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("コントロールで処理するエラー処理(動作など)を指定する場合に設定する内容です。"), _
            DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
            Browsable(True), Category("Extend - エラーチェック")> _
        Public ReadOnly Property ErrorSetting() As InputErrorSetting Implements IInputError.ErrorSetting
            Get
                ' Given to SharedControl.IsNeedControlAutoCheck at the start of ErrorCheck, and
                ' its RunErrorCheck value decides whether the Enter key triggers ErrorCheck.
                Return _errorSetting
            End Get
        End Property

        ''' <summary>
        ''' DropDownStyleが必須入力で無い場合にコンボリストにある選択内容と一致しない場合にエラーとするか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue(True), Browsable(True), Category("Extend - エラーチェック"), _
            Description("DropDonwStyleがDropDownList以外で必須入力としない場合にコンボに設定されたリストと一致しなければエラーとする場合はTrueを設定します。")> _
        Public Property UnMatchListError() As Boolean
            Get
                ' Only editable styles use this flag. Non-empty text that matches no list entry
                ' (SelectedIndex -1) is reported before any MustInputType or type check runs.
                Return _unMatchListError
            End Get
            Set(value As Boolean)
                _unMatchListError = value
            End Set
        End Property
#End Region

#Region "IControlClear - プロパティ"
        ''' <summary>
        ''' クリアを行うかの値のプロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), DefaultValue(True), Category("Extend - 初期化"), _
            Description("自動でクリア処理を行う場合はTrueを設定します。")> _
        Public Property IsControlClear() As Boolean Implements IControlClear.IsControlClear
            Get
                ' When False, ControlClear still clears the error display, raises both clear
                ' events and restores the saved value; only the reset of the selection and text is
                ' skipped.
                Return _isControlClear
            End Get
            Set(value As Boolean)
                _isControlClear = value
            End Set
        End Property

        ''' <summary>
        ''' クリアを行う場合の種別プロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - 初期化"), _
            DefaultValue(GetType(ClearTypeList), "TopItem"), _
            Description("自動でクリア処理が行われた場合の動作を設定します")> _
        Public Property ClearType() As ClearTypeList
            Get
                ' Read only inside ControlClear, which switches on it to choose between the top
                ' item, no selection, or ClearValue.
                Return _clearTypeList
            End Get
            Set(value As ClearTypeList)
                _clearTypeList = value
            End Set
        End Property

        ''' <summary>
        ''' ClearKeyが押された時に自動的にコントロールをクリアする場合のプロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - 初期化"), DefaultValue(True), _
            Description("DropDownListが選択されている場合にBackSpaceかDeleteキーが押されたタイミングでControlClearメソッドを実行し、自動的に内容をクリアする場合はTrueを設定してください")> _
        Public Property ClearKeyDown() As Boolean
            Get
                ' The OnKeyDown test compares KeyData exactly, so Back or Delete pressed together
                ' with Shift, Ctrl or Alt does not clear. The test also only applies when
                ' DropDownStyle is DropDownList.
                Return _clearKeyDown
            End Get
            Set(value As Boolean)
                _clearKeyDown = value
            End Set
        End Property

        ''' <summary>
        ''' ClearTypeがUserSelectの場合のクリア値プロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False), Category("Extend - 初期化"), _
            DefaultValue(GetType(Object), "Nothing"), _
            Description("[ ClearTypeプロパティ = UserSelect ]が選択されており、自動でクリア処理が行われた場合に設定される文字です")> _
        Public Property ClearValue() As Object
            Get
                ' Applied by assigning SelectedValue, so the value must be of the same type as the
                ' ValueMember values of the items to select anything.
                Return _clearValue
            End Get
            Set(value As Object)
                _clearValue = value
            End Set
        End Property
#End Region

#Region "IInputControl　- MultiColumn - プロパティ"
        ''' <summary>
        ''' マルチカラムを使用するかを設定するフラグ　True:使用
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - マルチカラム"), DefaultValue(False), _
            Description("マルチカラムを使用する場合はTrueを指定します。このプロパティを使用する場合は、[ DrawMode = OwnerDrawFixed ]に設定してください")> _
        Public Property IsMultiColumn() As Boolean
            Get
                ' OnDrawItem is only called when DrawMode is owner-drawn, so this flag has no
                ' visible effect with the normal draw mode.
                Return _isMultiColumn
            End Get
            Set(value As Boolean)
                _isMultiColumn = value
            End Set
        End Property

        ''' <summary>
        ''' マルチカラムを使用する場合の設定情報（カラム１）です。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - マルチカラム"), _
            DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
            Description("マルチカラムを使用する場合の設定情報(１)です。１から順に設定してください")> _
        Public ReadOnly Property MultiColumnSetting1() As ComboMultiColumnSetting
            Get
                ' Drawing stops at the first setting whose DisplayMember is empty. A column set in
                ' slot 3 while slot 2 is empty is never drawn.
                Return _multiColumnSetting1
            End Get
        End Property

        ''' <summary>
        ''' マルチカラムを使用する場合の設定情報（カラム２）です。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - マルチカラム"), _
            DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
            Description("マルチカラムを使用する場合の設定情報(２)です。１から順に設定してください")> _
        Public ReadOnly Property MultiColumnSetting2() As ComboMultiColumnSetting
            Get
                ' Also feeds SelectedMultiColumnText2 and the MColumn2DisplayMemberToText link
                ' action.
                Return _multiColumnSetting2
            End Get
        End Property

        ''' <summary>
        ''' マルチカラムを使用する場合の設定情報（カラム３）です。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - マルチカラム"), _
            DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
            Description("マルチカラムを使用する場合の設定情報(３)です。１から順に設定してください")> _
        Public ReadOnly Property MultiColumnSetting3() As ComboMultiColumnSetting
            Get
                ' Also feeds SelectedMultiColumnText3 and the MColumn3DisplayMemberToText link
                ' action.
                Return _multiColumnSetting3
            End Get
        End Property

        ''' <summary>
        ''' マルチカラムを使用する場合の設定情報（カラム４）です。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - マルチカラム"), _
            DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
            Description("マルチカラムを使用する場合の設定情報(４)です。１から順に設定してください")> _
        Public ReadOnly Property MultiColumnSetting4() As ComboMultiColumnSetting
            Get
                ' Also feeds SelectedMultiColumnText4 and the MColumn4DisplayMemberToText link
                ' action.
                Return _multiColumnSetting4
            End Get
        End Property
#End Region

#Region "IControlExDropDown - プロパティ群"
        ''' <summary>
        ''' Enterキーが押された時の動作プロパティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - 表示"), _
            DefaultValue(GetType(EnterKeyWaitActions), "None"), _
            Description("Enterキーが押された場合に行う待ち合わせ動作を設定します。" & vbCrLf & _
                        "WaitCursor：マウスポインタを砂時計に変更")> _
        Public Property EnterKeyWaitAction() As EnterKeyWaitActions
            Get
                ' Read by EnterKeyWaitActionStart and EnterKeyWaitActionEnd, which wrap the whole
                ' Enter-key handling in OnKeyPress.
                Return _enterKeyWaitAction
            End Get
            Set(value As EnterKeyWaitActions)
                _enterKeyWaitAction = value
            End Set
        End Property
#End Region

#Region "IInputError - メソッド"
        ''' <summary>
        ''' エラー情報をクリアします
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearErrorItem() Implements IInputError.ClearErrorItem
            ' A fresh InputErrorInfo is created instead of emptying the old one. The form's error
            ' provider is then cleared, which requires the control to be hosted on a FormExBase.
            _errorInfo = New InputErrorInfo
            MyForm.MyErrProvider.SetError(Me, "")
        End Sub

        ''' <summary>
        ''' エラーチェックを実行します
        ''' </summary>
        ''' <returns>エラーが無ければTrue</returns>
        ''' <remarks></remarks>
        Public Function ErrorCheck() As Boolean Implements IInputError.ErrorCheck
            ' Earlier messages are removed first, so the result and the displayed messages
            ' describe this call only.
            ClearErrorItem()
            ' When no automatic check is needed, the call counts as a success. The value is still
            ' saved, because saving happens on every path that returns True.
            If Not SharedControl.IsNeedControlAutoCheck(Me, ErrorSetting) Then
                If IsControlValueManagement Then ControlValueWrite()
                Return True
            End If

            ' A handler that sets Cancel skips every check, and the call is treated as a success,
            ' including saving the value.
            Dim checkingEvent As New ErrorCheckingEventArgs
            RaiseEvent ErrorChecking(Me, checkingEvent)
            If checkingEvent.Cancel Then
                If IsControlValueManagement Then ControlValueWrite()
                Return True
            End If

            ' An empty value that is not required passes without any type check. For example,
            ' ErrorCheckType Number with MustInputType None and Text "" returns True.
            If DropDownStyle = ComboBoxStyle.DropDownList Then
                If MustInputType = MustInputTypeList.None AndAlso SelectedIndex = -1 Then
                    If IsControlValueManagement Then ControlValueWrite()
                    Return True
                End If
            Else
                If MustInputType = MustInputTypeList.None AndAlso Text = "" Then
                    If IsControlValueManagement Then ControlValueWrite()
                    Return True
                End If
            End If

            ' A built-in failure returns before ErrorChecked is raised, so handlers only see
            ' values that passed the built-in checks. Failed values are never saved.
            If Not MyErrorCheck() Then Return False

            Dim checkedEvent As New ErrorCheckedEventArgs
            RaiseEvent ErrorChecked(Me, checkedEvent)
            ' Any message a handler adds becomes an error. All messages are stored and shown in
            ' the provider joined by CRLF, and the value is not saved.
            If checkedEvent.ErrorMessage.Count > 0 Then
                For Each errMsg As String In checkedEvent.ErrorMessage
                    _errorInfo.AddError(errMsg)
                Next
                MyForm.MyErrProvider.SetError(Me, _errorInfo(vbCrLf), _errorProviderSetting)
                Return False
            End If

            ' The value is written only after every check and handler has passed, which makes this
            ' the save point for value management.
            If IsControlValueManagement Then ControlValueWrite()
            Return True
        End Function
#End Region

#Region "IControlClear - メソッド"
        ''' <summary>
        ''' コントロールの内容をクリアします
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ControlClear() Implements IControlClear.ControlClear
            ' Errors are removed before the Clearing event, so they are gone even when a handler
            ' cancels the clear.
            ClearErrorItem()
            Dim clearingEvent As New ControlClearingEventArgs
            RaiseEvent ControlClearing(Me, clearingEvent)
            ' Cancelling skips the reset, the restore and the ControlCleared event.
            If clearingEvent.Cancel Then Exit Sub

            If IsControlClear Then
                Select Case _clearTypeList
                    ' With no items, index -1 is used instead, because setting index 0 on an empty
                    ' list is out of range.
                    Case ClearTypeList.TopItem
                        If Items.Count >= 1 Then
                            SelectedIndex = 0
                        Else
                            SelectedIndex = -1
                        End If
                    ' When items exist, the index passes through 0 before -1. This makes at least
                    ' one SelectedIndexChanged, and so one link update, happen even when the index
                    ' was already 0 or -1.
                    Case ClearTypeList.UnSelect
                        If Items.Count > 0 Then
                            SelectedIndex = 0
                        End If
                        SelectedIndex = -1
                        ' Editable styles keep typed text after the index is reset, so the text is
                        ' blanked through MyBase.Text to bypass the auto-format setter.
                        If DropDownStyle <> ComboBoxStyle.DropDownList Then
                            MyBase.Text = ""
                        End If
                    Case ClearTypeList.UserSelect
                        ' Selects the item whose ValueMember value equals ClearValue. It depends
                        ' on ValueMember being set.
                        Me.SelectedValue = _clearValue
                End Select
            End If

            ' The restore runs after the reset, so a saved value wins over the ClearType result.
            ' ControlValueRead leaves the control as it is when nothing is stored.
            If IsControlValueManagement Then ControlValueRead()

            ' Raised last, after both the reset and the restore, so handlers see the final value.
            Dim clearedEvent As New ControlClearedEventArgs
            RaiseEvent ControlCleared(Me, clearedEvent)
        End Sub
#End Region

#Region "IUserModified - メソッド"
        ''' <summary>
        ''' ユーザー変更チェック用の内容をリセットする
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub UserModifiedReset() Implements IUserModified.UserModifiedReset
            ' Takes the baseline that UserModified compares against. Text is read through the
            ' auto-format getter, the same way UserModified reads it.
            _modifiedValueSelectedIndex = SelectedIndex
            _modifiedValueText = Text
        End Sub
#End Region

#Region "IInputControl　- メソッド群 - ValueMember"
        ''' <summary>
        ''' 設定するValueMemberが存在するかを調べます
        ''' </summary>
        ''' <param name="key"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsValueMember(key As Object) As Boolean
            ' The map is Nothing when there are no items, no ValueMember, or no data-source change
            ' since binding. Keys are compared with Object equality, so the String "5" never
            ' matches an Integer value 5.
            If _findIndexValueMember Is Nothing Then Return False
            Return _findIndexValueMember.ContainsKey(key)
        End Function

        ''' <summary>
        ''' 該当するValueMember文字列が標ＳＩれているSelectedIndexを返します
        ''' </summary>
        ''' <param name="key"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetValueMemberIndex(key As Object) As Integer
            ' Returns -1, the ComboBox "no selection" index, when the key is not present.
            If Not IsValueMember(key) Then Return -1
            Return _findIndexValueMember(key)
        End Function

        ''' <summary>
        ''' 該当するValueMember文字列が標ＳＩれているItemオブジェクトを返します
        ''' </summary>
        ''' <param name="key"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetValueMemberItem(key As Object) As Object
            ' Returns the item itself, not its ValueMember value. It returns Nothing when the key
            ' is unknown.
            If Not IsValueMember(key) Then Return Nothing
            Return Me.Items(_findIndexValueMember(key))
        End Function

        ''' <summary>
        ''' 該当するValueMember文字列が標ＳＩれているItemオブジェクトにあるDisplayMember文字列を返します
        ''' </summary>
        ''' <param name="key"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetValueMemberDisplayMember(key As Object) As String
            ' Returns "" for an unknown key. Otherwise the DisplayMember property of the matching
            ' item is read by reflection and converted with CStr.
            If Not IsValueMember(key) Then Return ""
            Dim idx As Integer = _findIndexValueMember(key)
            ' If DisplayMember is empty or names a missing property, the result depends on
            ' SharedReflection.GetProperty; nothing here guards that case.
            Return CStr(SharedReflection.GetProperty(Me.Items(idx), Me.DisplayMember))
        End Function
#End Region

#Region "IInputControl　- メソッド群 - MultiColumn"
        ''' <summary>
        ''' マルチカラム１設定のDisplayMemberに指定されたデータを返します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SelectedMultiColumnText1() As String
            ' Returns "" when nothing is selected, and also for index 0 when MustInputType is
            ' TopIndexError (see SelectedItemText).
            Return SelectedItemText(MultiColumnSetting1.DisplayMember)
        End Function

        ''' <summary>
        ''' マルチカラム２設定のDisplayMemberに指定されたデータを返します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SelectedMultiColumnText2() As String
            Return SelectedItemText(MultiColumnSetting2.DisplayMember)
        End Function

        ''' <summary>
        ''' マルチカラム３設定のDisplayMemberに指定されたデータを返します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SelectedMultiColumnText3() As String
            Return SelectedItemText(MultiColumnSetting3.DisplayMember)
        End Function

        ''' <summary>
        ''' マルチカラム４設定のDisplayMemberに指定されたデータを返します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SelectedMultiColumnText4() As String
            Return SelectedItemText(MultiColumnSetting4.DisplayMember)
        End Function
#End Region

#Region "検索関連"
        ''' <summary>
        ''' Maps each item's ValueMember value to its index. It is rebuilt by CreateValueMember and
        ''' set to Nothing whenever the data source changes.
        ''' </summary>
        Private _findIndexValueMember As Dictionary(Of Object, Integer) = Nothing

        ''' <summary>
        ''' Declared WithEvents so that when the BindingSource swaps its own underlying data, the
        ''' handler at the end of the class rebuilds the lookup map.
        ''' </summary>
        Private WithEvents _myBindindSource As BindingSource = Nothing

        ''' <summary>
        ''' Read only in ControlSearchExcute. Any value other than UserSearch or EasySearch makes
        ''' that method throw.
        ''' </summary>
        Private _controlSearchMode As ControlSearchModeList = ControlSearchModeList.None

        ''' <summary>
        ''' The same object is handed to the search window on every search and also carries the
        ''' result back: IsSearchCancel and ResultSelectValue.
        ''' </summary>
        Private _easySearchParams As New EasySearchWindowParams

        ''' <summary>
        ''' Applies only when the Searching handler supplies no data source and the control's
        ''' DataSource implements IList.
        ''' </summary>
        Private _searchDsRemoveTop As Boolean = False

        ''' <summary>
        ''' 検索動作モード
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 検索"), Browsable(True), _
            Description("検索動作モードを取得／設定します。"), _
            DefaultValue(GetType(ControlSearchModeList), "None")> _
        Public Property ControlSearchMode() As ControlSearchModeList Implements IControlSearch.ControlSearchMode
            Get
                Return _controlSearchMode
            End Get
            Set(value As ControlSearchModeList)
                _controlSearchMode = value
            End Set
        End Property

        ''' <summary>
        ''' 検索画面とのやり取りに使用するパラメータ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
            Category("Extend - 検索"), _
            Description("検索画面とのやり取りに使用するパラメータを設定してください。"), _
            Browsable(True)> _
        Public ReadOnly Property EasySearchParams() As EasySearchWindowParams Implements IControlSearch.EasySearchParams
            Get
                Return _easySearchParams
            End Get
        End Property

        ''' <summary>
        ''' 簡易検索時にデータソースの先頭アイテムを除外するか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 検索"), DefaultValue(False), _
            Description("簡易検索実行時コンボのデータソースをそのまま検索に使用する場合に先頭アイテムを除外するかを取得／設定します。先頭に[ すべて ]など検索に不要なものを挿入している場合に使用します。"), _
            Browsable(True)> _
        Public Property SearchDsRemoveTop() As Boolean
            Get
                Return _searchDsRemoveTop
            End Get
            Set(value As Boolean)
                _searchDsRemoveTop = value
            End Set
        End Property

        ''' <summary>
        ''' The wait cursor is set before anything else and restored in Finally, so it is reset even
        ''' when a handler or the dialog throws.
        ''' </summary>
        Public Sub ControlSearchExcute() Implements IControlSearch.ControlSearchExcute
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Try
                ' UserSearch raises only UserControlSearch. ControlSearching and ControlSearched
                ' are not raised, and the Return still passes through Finally.
                If _controlSearchMode = ControlSearchModeList.UserSearch Then
                    Dim useEvent2 As New UserControlSearchEventArgs
                    RaiseEvent UserControlSearch(Me, useEvent2)
                    Return
                End If

                ' A handler can put its own list in UseSearchDataSource; otherwise the control's
                ' DataSource is used.
                Dim useEvent As New ControlSearchingEventArgs
                RaiseEvent ControlSearching(Me, useEvent)

                Select Case _controlSearchMode
                    Case ControlSearchModeList.EasySearch
                        Using searchWin As New EasySearchWindow
                            Dim ds As Object
                            ' SearchDataSource is rewritten on every search, so a list supplied by
                            ' a handler last time does not carry over to the next search.
                            If useEvent.UseSearchDataSource Is Nothing Then
                                _easySearchParams.SearchDataSource = Me.DataSource

                                If _searchDsRemoveTop Then
                                    If Not Me.DataSource Is Nothing Then
                                        If TypeOf Me.DataSource Is IList Then
                                            Dim dsList As IList = DirectCast(Me.DataSource, IList)
                                            ' Copies items 1 to Count-1 into a new list. For
                                            ' example, ["All","A","B"] becomes ["A","B"]. An empty
                                            ' list, or a DataSource that is not an IList, leaves
                                            ' the full DataSource from above.
                                            If dsList.Count >= 1 Then
                                                ds = New List(Of Object)
                                                For i As Integer = 1 To dsList.Count - 1
                                                    DirectCast(ds, List(Of Object)).Add(dsList(i))
                                                Next
                                                _easySearchParams.SearchDataSource = ds
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                _easySearchParams.SearchDataSource = useEvent.UseSearchDataSource
                            End If

                            searchWin.EsParams = _easySearchParams
                            ' Shown modally with the form as owner, so execution waits here until
                            ' the window closes and the result is in _easySearchParams.
                            searchWin.ShowDialog(Me.FindForm())
                            ' On confirmation the result is selected through SelectedValue and
                            ' checked at once, which also saves the value when value management is
                            ' on.
                            If _easySearchParams.IsSearchCancel = False Then
                                If Me.DropDownStyle = ComboBoxStyle.DropDownList Then
                                    Me.SelectedValue = _easySearchParams.ResultSelectValue
                                Else
                                    Me.SelectedValue = _easySearchParams.ResultSelectValue
                                End If
                                ErrorCheck()
                            End If
                            ' Raised whether the search was confirmed or cancelled. Handlers read
                            ' IsSearchCancel from the params.
                            Dim usedEvent As New ControlSearchedEventArgs(_easySearchParams)
                            RaiseEvent ControlSearched(Me, usedEvent)
                        End Using
                    ' Reached for None or any other unsupported mode. ControlSearching has already
                    ' been raised by this point.
                    Case Else
                        Throw New BaseException("ComboBox.ControlSearchModeには[ " & _controlSearchMode.ToString & "] は使用できません。", False)
                End Select
            Finally
                Windows.Forms.Cursor.Current = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' IControlSearchコントロールの場合にDataSearch機能でのSearchIconClickイベントに
        ''' 該当メソッドを追加します
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Sub SearchIconClickAddHandler(ctl As LabelExBase) Implements IControlSearch.SearchIconClickAddHandler
            ' Each call adds one more subscription. Registering the same label twice runs the
            ' search twice per click.
            AddHandler ctl.SearchIconClick, AddressOf CallSearchIconClick
        End Sub

        ''' <summary>
        ''' IControlSearch-コントロールの場合のAPIからのCall時
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Sub CallSearchIconClick(ByVal sender As Object, _
                                       ByVal e As SearchIconClickEventArgs)
            ' The shadowed Enabled and Visible read the base values, so a control inside a hidden
            ' parent also ignores the click.
            If Not Enabled Then Exit Sub
            If Not Visible Then Exit Sub
            ' When one click may reach several search controls, only the control that is already
            ' active runs, so a single click does not start several searches.
            If e.isManySearchControl Then
                'スマートフォン対応時にユーザーコントロールでも処理を行う場合
                'CASE：ユーザーコントロール内の複数の処理を行う値コントロールでもう１つの値コントロールも同時に実行してしまう。
                'ユーザーコントロールからの場合は、自身がアクティブでなければ動作しない様に変更
                If Not Me.FindForm.ActiveControl.Equals(Me) Then
                    Exit Sub
                End If
            End If
            ' Focus is moved here before the search so that the error check after the dialog, and
            ' any later Enter handling, apply to this control.
            If Not Me.FindForm.ActiveControl.Equals(Me) Then
                Me.Focus()
            End If
            ControlSearchExcute()
        End Sub
#End Region

#Region "IControlValueManagement"
        ''' <summary>
        ''' Off by default. When on, ControlClear restores the value and every successful ErrorCheck
        ''' saves it.
        ''' </summary>
        Private _isControlValueManagement As Boolean = False
        ''' <summary>
        ''' Passed to the form indirectly through this control's IControlValueManagement
        ''' implementation. The storage key is chosen by FormExBase, not here.
        ''' </summary>
        Private _controlValueAccessKey As ControlValueAccessKeyList = ControlValueAccessKeyList.UniqueKey
        ''' <summary>
        ''' Only meaningful when the access key is OriginalKey. Controls that share the string share
        ''' one stored value.
        ''' </summary>
        Private _controlValueOriginalKey As String = ""

        ''' <summary>
        ''' Nothing from the form means no stored value, and the control is left unchanged.
        ''' </summary>
        Public Sub ControlValueRead() Implements IControlValueManagement.ControlValueRead
            Dim readStr As String = MyForm.ControlValueRead(Me)
            If readStr Is Nothing Then Return
            If Me.DropDownStyle = ComboBoxStyle.DropDownList Then
                ' The stored string only selects an item when the ValueMember values are Strings
                ' equal to it, because the lookup map uses Object equality. Otherwise the
                ' selection stays as it is.
                If Me.IsValueMember(readStr) Then
                    SelectedValue = readStr
                End If
            Else
                ' Assigned through the auto-format setter, so the stored text is formatted again
                ' as it is restored.
                Me.Text = readStr
            End If
        End Sub

        Public Sub ControlValueWrite() Implements IControlValueManagement.ControlValueWrite
            If Me.DropDownStyle = ComboBoxStyle.DropDownList Then
                ' With no selection nothing is written, so the previously stored value remains and
                ' is restored on the next clear.
                If Not Me.SelectedValue Is Nothing Then
                    MyForm.ControlValueWrite(Me, Me.SelectedValue.ToString)
                End If
            Else
                ' Saves the formatted Text, so padded or user-formatted text is what gets stored.
                MyForm.ControlValueWrite(Me, Me.Text)
            End If
        End Sub

        ''' <summary>
        ''' Form項目の保存／復元機能を使用する場合の設定 - ON時、設定ファイルへ自動的に内容を保存／復元    
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - 保存／復元"), DefaultValue(False), _
            Description("コントロール内容(SelectedValue or Textプロパティ)を設定ファイルより復元／保存する場合はTrueを設定します。設定ファイルは、" & _
                        "[ MyApplication.GetAppDataRoot ] + [ \ZenneNoControlValues.xml ]に保存されます。また、復元のタイミングはControlClear(クリア時)で行われ、" & _
                        "保存のタイミングはErrorCheck(エラーチェック成功時)に行われます。")> _
        Public Property IsControlValueManagement() As Boolean Implements IControlValueManagement.IsControlValueManagement
            Get
                Return _isControlValueManagement
            End Get
            Set(value As Boolean)
                _isControlValueManagement = value
            End Set
        End Property

        ''' <summary>
        ''' Form項目の保存／復元機能を使用する場合に使用するアクセスキーの設定 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - 保存／復元"), DefaultValue(GetType(ControlValueAccessKeyList), "UniqueKey"), _
            Description("コントロール内容を設定ファイルに保存、復元する場合に使用するアクセスキーを設定してください。")> _
        Public Property ControlValueAccessKey() As ControlValueAccessKeyList Implements IControlValueManagement.ControlValueAccessKey
            Get
                Return _controlValueAccessKey
            End Get
            Set(value As ControlValueAccessKeyList)
                _controlValueAccessKey = value
            End Set
        End Property

        ''' <summary>
        ''' Form項目の保存／復元機能を使用する場合に使用するオリジナルキー文字列の設定 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), Category("Extend - 保存／復元"), DefaultValue(""), _
            Description("[ ControlValueAccessKey = OriginalKey ]とした場合は、ここで使用するキー文字列を設定してください。ここで指定されたキー" & _
                        "文字列で設定が保存されるので複数のコントロールで保存内容を共有できます。")> _
        Public Property ControlValueOriginalKey() As String Implements IControlValueManagement.ControlValueOriginalKey
            Get
                Return _controlValueOriginalKey
            End Get
            Set(value As String)
                _controlValueOriginalKey = value
            End Set
        End Property
#End Region

#Region "変数・プロパティ - Text・MaxLength"
        ''' <summary>
        ''' Overloads hides the base Text only for references typed as this class. Code using a
        ''' Control reference, and MyBase.Text inside this class, bypass the formatting.
        ''' </summary>
        Public Overloads Property Text As String
            Get
                Return AutoFormatGetText()
            End Get
            Set(value As String)
                MyBase.Text = AutoFormatSetText(value)
            End Set
        End Property

        ''' <summary>
        ''' Keeps the last limit set through the MaxLength property below. AutoFormatLeave raises
        ''' MyBase.MaxLength to 32767 in UserFormat mode, and GetEditMaxLength uses this field to
        ''' put the limit back on Enter.
        ''' </summary>
        Private _baseMaxLength As Integer = 0
        Public Overloads Property MaxLength As Integer
            Get
                Return MyBase.MaxLength
            End Get
            Set(value As Integer)
                MyBase.MaxLength = value
                _baseMaxLength = value
            End Set
        End Property
#End Region

#Region "イベント - オーバーライド"
        ''' <summary>
        ''' The clear runs before MyBase.OnKeyDown, so KeyDown handlers, including the F4 handler at
        ''' the end of the class, see the control already cleared.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If _clearKeyDown AndAlso (DropDownStyle = ComboBoxStyle.DropDownList And (e.KeyData = Keys.Back Or e.KeyData = Keys.Delete)) Then
                ControlClear()
            End If
            MyBase.OnKeyDown(e)
            ' With autocomplete on, Enter is fed into OnKeyPress from here as character 13, which
            ' is the value of Keys.Enter, so the Enter handling starts from KeyDown.
            If AutoCompleteMode <> AutoCompleteMode.None AndAlso e.KeyCode = Keys.Enter Then
                OnKeyPress(New KeyPressEventArgs(ChrW(e.KeyCode)))
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            ' When this returns True the method exits before MyBase.OnKeyPress, so KeyPress
            ' handlers never see a key that would exceed the width limit.
            ' A MaxLength of 0, the ComboBox default, means no limit.
            If MaxLength > 0 AndAlso SharedControl.MaxLengthSJisKeyPress(MyBase.Text, MaxLength, SelectedText, e, _isMaxLengthSJis) Then Exit Sub
            ' Case conversion runs before the type filter, so the filter sees the converted
            ' character. For example, with Upper and UpperNarrowChar, 'a' becomes 'A' and is then
            ' accepted.
            AutoCastKeyPress(e)
            ' A rejected key is marked Handled and the base call is skipped, so KeyPress handlers
            ' never see it.
            If ErrorCheckKeyPress(e) Then
                e.Handled = True
                Exit Sub
            End If
            If SharedControl.IsKeyPressEnterOnly(e) Then
                EnterKeyWaitActionStart()
                Try
                    ' Typed text that equals a ValueMember value selects that item. The lookup
                    ' uses the formatted Text and, because of Object equality, only matches String
                    ' values.
                    If DropDownStyle <> ComboBoxStyle.DropDownList AndAlso MyBase.Text.Length <> 0 AndAlso IsValueMember(Text) Then
                        Me.SelectedValue = Text
                    End If
                    Dim isError As Boolean = False
                    ' Enter runs the check unless RunErrorCheck is NoCheck or UserCallOnly.
                    ' Otherwise isError stays False.
                    If ErrorSetting.RunErrorCheck <> ControlErrorCheckMode.NoCheck AndAlso ErrorSetting.RunErrorCheck <> ControlErrorCheckMode.UserCallOnly Then
                        isError = Not ErrorCheck()
                    End If
                    ' Linked controls are updated before the error result is looked at, so they
                    ' reflect the selection even when the check fails.
                    ChangeItemLinkAction()
                    ' On failure the text is selected for retyping in editable styles, and focus
                    ' stays because the move below is skipped.
                    If isError Then
                        If DropDownStyle <> ComboBoxStyle.DropDownList Then
                            SelectAll()
                        End If
                        e.Handled = True
                        Exit Sub
                    End If
                    Dim enterEvent As New KeyPressEnterEventArgs
                    RaiseEvent KeyPressEnter(Me, enterEvent)
                    ' When Enter moves focus, the key is always consumed, even if a handler
                    ' cancelled the move. The SelectNextControl arguments mean forward, tab stops
                    ' only, nested controls and wrap around.
                    If _myControlSetting.IsMoveEnterKey Then
                        If Not enterEvent.MoveCancel Then
                            Me.FindForm.SelectNextControl(Me, True, True, True, True)
                        End If
                        e.Handled = True
                        SharedControl.EnterKeyMoveClick(Me.FindForm)
                        Exit Sub
                    End If
                Finally
                    ' Restores the cursor on every path out of the Enter handling, including the
                    ' early Exit Subs and exceptions.
                    EnterKeyWaitActionEnd()
                End Try
            End If
            ' Reached for all other keys and for Enter when IsMoveEnterKey is off and no error
            ' stopped it, so the base KeyPress event is raised for those.
            MyBase.OnKeyPress(e)
        End Sub

        ''' <summary>
        ''' The columns are drawn before the base call, so DrawItem handlers draw on top of them.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            DrawMultiColumn(e)
            MyBase.OnDrawItem(e)
        End Sub

        ''' <summary>
        ''' Both helpers may reassign MyBase.Text, which re-enters this method. The nested call
        ''' changes nothing once the text is within the limit and already converted, so the
        ''' recursion ends.
        ''' </summary>
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MaxLengthTextChanged()
            AutoCastTextChanged()
            MyBase.OnTextChanged(e)
        End Sub

        ''' <summary>
        ''' Converts display text into its edit form and restores the edit length limit before base
        ''' Enter handlers run.
        ''' </summary>
        Protected Overrides Sub OnEnter(e As EventArgs)
            AutoFormatEnter()
            MyBase.OnEnter(e)
        End Sub

        ''' <summary>
        ''' The text is reformatted for display first; the value match and link update then run on
        ''' the formatted text.
        ''' </summary>
        Protected Overrides Sub OnLeave(e As EventArgs)
            AutoFormatLeave()
            If DropDownStyle <> ComboBoxStyle.DropDownList AndAlso MyBase.Text.Length <> 0 AndAlso IsValueMember(Text) Then
                Me.SelectedValue = Text
            End If
            ChangeItemLinkAction()
            MyBase.OnLeave(e)
        End Sub

        ''' <summary>
        ''' The old map is dropped before the base call, so DataSourceChanged handlers during the
        ''' base call find no stale entries. A map is only built here, so ValueMember must already
        ''' be set when DataSource is assigned.
        ''' </summary>
        Protected Overrides Sub OnDataSourceChanged(e As EventArgs)
            _findIndexValueMember = Nothing
            MyBase.OnDataSourceChanged(e)
            If DataSource Is Nothing Then
                _myBindindSource = Nothing
                Exit Sub
            End If
            ' A BindingSource is kept so that its own DataSourceChanged can rebuild the map later.
            ' The ComboBox's DataSource stays the same object when the BindingSource changes its
            ' data.
            If TypeOf DataSource Is BindingSource Then
                _myBindindSource = DirectCast(DataSource, BindingSource)
                CreateValueMember()
                Exit Sub
            End If
            _myBindindSource = Nothing
            CreateValueMember()
        End Sub

        ''' <summary>
        ''' Linked controls are updated before SelectedIndexChanged handlers run, so those handlers
        ''' see the updated targets.
        ''' </summary>
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            ChangeItemLinkAction()
            MyBase.OnSelectedIndexChanged(e)
        End Sub
#End Region

#Region "内部処理 - 入力制御"
        ''' <summary>
        ''' Returns True when the text was trimmed. For example, with MaxLength 4 and three
        ''' characters that GetByteCount counts as two bytes each (6 bytes), the text is cut by
        ''' ByteSubString to fit 4 bytes.
        ''' </summary>
        Private Function MaxLengthTextChanged() As Boolean
            If DropDownStyle = ComboBoxStyle.DropDownList Then Return False
            If Not _isMaxLengthSJis OrElse MaxLength = 0 Then Return False
            If SharedString.GetByteCount(MyBase.Text) > MaxLength Then
                Dim selStart As Integer = SelectionStart
                MyBase.Text = SharedString.ByteSubString(MyBase.Text, MaxLength)
                ' The caret keeps its position when that position is within MaxLength; otherwise
                ' it moves to MaxLength.
                If 0 <= selStart And selStart <= MaxLength Then
                    SelectionStart = selStart
                Else
                    SelectionStart = MaxLength
                End If
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns True to reject the key. System keys always pass, so editing keys still work
        ''' under every check type.
        ''' </summary>
        Private Function ErrorCheckKeyPress(e As KeyPressEventArgs) As Boolean
            If _errorCheckType = ErrorCheckTypeList.None Then Return False
            If SharedControl.IsKeyPressSystemKey(e) Then Return False
            Dim keyStr As String = e.KeyChar.ToString
            Select Case _errorCheckType
                Case ErrorCheckTypeList.Number
                    If Not SharedCheck.IsNumber(keyStr) Then Return True
                Case ErrorCheckTypeList.Numeric
                    ' A digit, '-' when minus is allowed, or '.' when MaxNumericSyosu > 0 is
                    ' accepted. Position is not checked, so "1-2" can be typed; the whole text is
                    ' judged by SharedCheck.IsNumeric in MyErrorCheck.
                    If Not Regex.IsMatch(keyStr, "^[0-9]$") _
                        AndAlso Not (_isNumericMinus AndAlso keyStr = "-") _
                        AndAlso Not (_maxNumericSyosu > 0 AndAlso keyStr = ".") Then
                        Return True
                    End If
                Case ErrorCheckTypeList.NarrowChar
                    Dim narrowStr As String = keyStr
                    If Not SharedCheck.IsNarrowChar(narrowStr) Then Return True
                    ' When the check hands back a string different from the typed one, the
                    ' converted character replaces the typed key, so the accepted key is inserted
                    ' in its converted form.
                    If keyStr <> narrowStr Then
                        e.KeyChar = Char.Parse(narrowStr)
                    End If
                Case ErrorCheckTypeList.WideChar
                    Dim wideStr As String = keyStr
                    If Not SharedCheck.IsWideChar(wideStr) Then Return True
                    If keyStr <> wideStr Then
                        e.KeyChar = Char.Parse(wideStr)
                    End If
                Case ErrorCheckTypeList.LowerNarrowChar
                    Dim lowerStr As String = keyStr
                    ' Both the narrow check and the lower-case check must pass. Or evaluates both
                    ' calls, and the converted string from them can replace the key below.
                    If Not SharedCheck.IsNarrowChar(lowerStr) Or Not SharedCheck.IsLowerChar(lowerStr) Then Return True
                    If keyStr <> lowerStr Then
                        e.KeyChar = Char.Parse(lowerStr)
                    End If
                Case ErrorCheckTypeList.UpperNarrowChar
                    Dim upperStr As String = keyStr
                    If Not SharedCheck.IsNarrowChar(upperStr) Or Not SharedCheck.IsUpperChar(upperStr) Then Return True
                    If keyStr <> upperStr Then
                        e.KeyChar = Char.Parse(upperStr)
                    End If
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Checks run in a fixed order: unmatched list text, then required input, then type. Each
        ''' failure adds one message and returns at once, so one call reports at most one message.
        ''' </summary>
        Private Function MyErrorCheck() As Boolean
            ' This is MyBase.SelectedIndex, so free text that matches no list entry fails here
            ' when UnMatchListError is on, even if its type would be valid.
            If DropDownStyle <> ComboBoxStyle.DropDownList AndAlso UnMatchListError AndAlso MyBase.Text <> "" AndAlso MyBase.SelectedIndex = -1 Then
                SetErrorItem(MyForm.MyErrMessage.ErrMsgUnMatchComboList)
                Return False
            End If

            If MustInputType <> MustInputTypeList.None Then
                ' One rule gives three messages: "must select" for DropDownList, "must input" for
                ' empty text, and "unmatched list" for text that matches no entry.
                If MustInputType = MustInputTypeList.MustSelectIndex AndAlso MyBase.SelectedIndex = -1 Then
                    If DropDownStyle = ComboBoxStyle.DropDownList Then
                        SetErrorItem(MyForm.MyErrMessage.ErrMsgMustSelect)
                    ElseIf MyBase.Text = "" Then
                        SetErrorItem(MyForm.MyErrMessage.ErrMsgMustInput)
                    Else
                        SetErrorItem(MyForm.MyErrMessage.ErrMsgUnMatchComboList)
                    End If
                    Return False
                End If
                If MustInputType = MustInputTypeList.MustInputText AndAlso MyBase.Text = "" Then
                    SetErrorItem(MyForm.MyErrMessage.ErrMsgMustInput)
                    Return False
                End If
                ' Index 0 counts as unselected, so a placeholder first item such as "All" fails
                ' the required check.
                If MustInputType = MustInputTypeList.TopIndexError AndAlso MyBase.SelectedIndex <= 0 Then
                    SetErrorItem(MyForm.MyErrMessage.ErrMsgMustSelect)
                    Return False
                End If
            End If

            ' Type checks only apply to editable styles, because a DropDownList can only show list
            ' entries. The formatted Text is checked, so zero padding is part of what gets
            ' validated.
            If DropDownStyle <> ComboBoxStyle.DropDownList Then
                Dim checkText As String = Text
                Select Case _errorCheckType
                    Case ErrorCheckTypeList.Number
                        If Not SharedCheck.IsNumber(checkText) Then
                            SetErrorItem(MyForm.MyErrMessage.ErrMsgNumberOnly)
                            Return False
                        End If
                    Case ErrorCheckTypeList.Numeric
                        If Not SharedCheck.IsNumeric(checkText, _isNumericMinus, _maxNumericSeisu, _maxNumericSyosu) Then
                            Dim errMsg As String = MyForm.MyErrMessage.ErrMsgNumericOnly
                            ' The placeholders are filled from the settings. For example, Seisu 5,
                            ' Syosu 2 and minus not allowed give $param1$=5, $param2$=2 and
                            ' $param3$="入力不可".
                            errMsg = errMsg.Replace("$param1$", _maxNumericSeisu.ToString)
                            errMsg = errMsg.Replace("$param2$", _maxNumericSyosu.ToString)
                            If _isNumericMinus Then
                                errMsg = errMsg.Replace("$param3$", "入力可能")
                            Else
                                errMsg = errMsg.Replace("$param3$", "入力不可")
                            End If
                            SetErrorItem(errMsg)
                            Return False
                        End If
                    Case ErrorCheckTypeList.NarrowChar
                        If Not SharedCheck.IsNarrowChar(checkText) Then
                            SetErrorItem(MyForm.MyErrMessage.ErrMsgNarrowCharOnly)
                            Return False
                        End If
                    Case ErrorCheckTypeList.WideChar
                        If Not SharedCheck.IsWideChar(checkText) Then
                            SetErrorItem(MyForm.MyErrMessage.ErrMsgWideCharOnly)
                            Return False
                        End If
                    Case ErrorCheckTypeList.LowerNarrowChar
                        If Not SharedCheck.IsNarrowChar(checkText) Or Not SharedCheck.IsLowerChar(checkText) Then
                            SetErrorItem(MyForm.MyErrMessage.ErrMsgLowerNarrowCharOnly)
                            Return False
                        End If
                    Case ErrorCheckTypeList.UpperNarrowChar
                        If Not SharedCheck.IsNarrowChar(checkText) Or Not SharedCheck.IsUpperChar(checkText) Then
                            SetErrorItem(MyForm.MyErrMessage.ErrMsgUpperNarrowCharOnly)
                            Return False
                        End If
                End Select
            End If
            Return True
        End Function

        ''' <summary>
        ''' The control must sit on a FormExBase. Any other form fails the CType conversion, and a
        ''' control not yet on a form gets Nothing, so every error display and every save or restore
        ''' through it fails.
        ''' </summary>
        Private Function MyForm() As FormExBase
            Return CType(Me.FindForm, FormExBase)
        End Function

        ''' <summary>
        ''' Each call appends to the messages already collected, and the provider is shown all of
        ''' them joined with CRLF.
        ''' </summary>
        Private Sub SetErrorItem(errMsg As String)
            _errorInfo.AddError(errMsg)
            MyForm.MyErrProvider.SetError(Me, _errorInfo(vbCrLf), _errorProviderSetting)
        End Sub
#End Region

#Region "内部処理 - マルチカラム"
        ''' <summary>
        ''' The background is drawn even for index -1, which is the closed box with no item, and
        ''' then drawing stops.
        ''' </summary>
        Private Sub DrawMultiColumn(e As DrawItemEventArgs)
            If Not IsMultiColumn Then Exit Sub
            Dim colList As List(Of ComboMultiColumnSetting) = GetMultiColumnSettingList()
            e.DrawBackground()
            If e.Index = -1 Then Exit Sub

            Dim linePen As New Pen(Color.Gray)
            linePen.DashStyle = Drawing2D.DashStyle.Dot
            Dim drawX As Integer
            Dim rect As Rectangle = e.Bounds

            Dim textBrush As New SolidBrush(e.ForeColor)
            drawX = rect.X
            ' Each column's text starts at drawX, and drawX then advances by DisplayWidth. For
            ' example, widths 50 and 80 put text at X and X+50, with one dotted separator at X+47.
            For i As Integer = 0 To colList.Count - 1
                Dim col As ComboMultiColumnSetting = colList(i)
                If col.DisplayMember.Length = 0 Then Exit For
                ' A DisplayMember naming a property the item lacks makes GetProperty return
                ' Nothing, and the GetValue call then throws.
                Dim prop As PropertyInfo = Items(e.Index).GetType.GetProperty(col.DisplayMember)
                Dim drawText As String = CStr(prop.GetValue(Items(e.Index), Nothing))
                e.Graphics.DrawString(drawText, e.Font, textBrush, drawX, rect.Y)
                drawX += col.DisplayWidth
                ' A separator is only drawn when the next slot has a DisplayMember, so nothing is
                ' drawn after the last column.
                If i < colList.Count - 1 AndAlso colList(i + 1).DisplayMember.Length > 0 Then
                    e.Graphics.DrawLine(linePen, drawX - 3, rect.Y, drawX - 3, rect.Y + rect.Height)
                End If
            Next
            e.DrawFocusRectangle()
            textBrush.Dispose()
            linePen.Dispose()
        End Sub

        ''' <summary>
        ''' Builds a new list on every call, always in slot order 1 to 4, which gives the
        ''' left-to-right column order.
        ''' </summary>
        Private Function GetMultiColumnSettingList() As List(Of ComboMultiColumnSetting)
            Dim settingList As New List(Of ComboMultiColumnSetting)
            settingList.Add(MultiColumnSetting1)
            settingList.Add(MultiColumnSetting2)
            settingList.Add(MultiColumnSetting3)
            settingList.Add(MultiColumnSetting4)
            Return settingList
        End Function

        Private Function SelectedItemText(proName As String) As String
            ' Returns "" when nothing is selected, and for index 0 under TopIndexError so that a
            ' placeholder item reads as empty.
            If MyBase.SelectedIndex = -1 OrElse (MustInputType = MustInputTypeList.TopIndexError AndAlso MyBase.SelectedIndex <= 0) Then
                Return ""
            End If
            Return CStr(SharedReflection.GetProperty(SelectedItem, proName))
        End Function
#End Region

#Region "内部処理 - Enterキー待ち合わせ"
        ''' <summary>
        ''' The cursor is set on the top-level control rather than on this combo box, so the wait
        ''' cursor shows over the whole window.
        ''' </summary>
        Private Sub EnterKeyWaitActionStart()
            Select Case _enterKeyWaitAction
                Case EnterKeyWaitActions.WaitCursor
                    Me.TopLevelControl.Cursor = Cursors.WaitCursor
            End Select
        End Sub

        ''' <summary>
        ''' Called from the Finally in OnKeyPress, so the cursor reset happens on every path.
        ''' </summary>
        Private Sub EnterKeyWaitActionEnd()
            Select Case _enterKeyWaitAction
                Case EnterKeyWaitActions.WaitCursor
                    Me.TopLevelControl.Cursor = Cursors.Default
            End Select
        End Sub
#End Region

#Region "内部処理 - 自動変換"
        ''' <summary>
        ''' Handles text that did not arrive through typed keys, such as pasted or assigned text.
        ''' Because of the exit below, width conversion here only happens when AutoCast is also set.
        ''' </summary>
        Private Sub AutoCastTextChanged()
            If DropDownStyle = ComboBoxStyle.DropDownList Then Exit Sub
            If _autoCast = AutoCastList.None Then Exit Sub
            Dim castText As String = MyBase.Text
            Select Case _autoCast
                Case AutoCastList.Lower
                    castText = castText.ToLower
                Case AutoCastList.Upper
                    castText = castText.ToUpper
            End Select
            ' Width conversion follows ErrorCheckType. The two lower- and upper-case narrow types
            ' first narrow the text and then change its case.
            Select Case _errorCheckType
                Case ErrorCheckTypeList.NarrowChar
                    castText = StrConv(castText, VbStrConv.Narrow)
                Case ErrorCheckTypeList.WideChar
                    castText = StrConv(castText, VbStrConv.Wide)
                Case ErrorCheckTypeList.LowerNarrowChar
                    castText = StrConv(StrConv(castText, VbStrConv.Narrow), VbStrConv.Lowercase)
                Case ErrorCheckTypeList.UpperNarrowChar
                    castText = StrConv(StrConv(castText, VbStrConv.Narrow), VbStrConv.Uppercase)
            End Select
            ' Returning when the text is already converted is what ends the nested OnTextChanged
            ' call caused by the assignment below.
            If MyBase.Text = castText Then Exit Sub
            Dim selStart As Integer = SelectionStart
            MyBase.Text = castText
            ' The caret position is kept when it is within MaxLength; otherwise it moves to
            ' MaxLength.
            If 0 <= selStart And selStart <= MaxLength Then
                SelectionStart = selStart
            Else
                SelectionStart = MaxLength
            End If
        End Sub

        ''' <summary>
        ''' Converts only the single typed character. Conversions that work on the whole text are
        ''' left to AutoCastTextChanged.
        ''' </summary>
        Private Sub AutoCastKeyPress(e As KeyPressEventArgs)
            If DropDownStyle = ComboBoxStyle.DropDownList Then Exit Sub
            If _autoCast = AutoCastList.None Then Exit Sub
            If SharedControl.IsKeyPressSystemKey(e) Then Exit Sub
            Dim keyStr As String = e.KeyChar.ToString
            Select Case _autoCast
                Case AutoCastList.Lower
                    e.KeyChar = Char.Parse(keyStr.ToLower)
                Case AutoCastList.Upper
                    e.KeyChar = Char.Parse(keyStr.ToUpper)
            End Select
        End Sub
#End Region

#Region "内部処理 - ValueMember・連動"
        ''' <summary>
        ''' The property is looked up on the first item's type and used for all items, so every item
        ''' must be of that type. For example, items with values 10 and 20 give {10:0, 20:1}.
        ''' </summary>
        Private Sub CreateValueMember()
            _findIndexValueMember = Nothing
            If Items.Count = 0 Then Exit Sub
            If Me.ValueMember.Length = 0 Then Exit Sub
            _findIndexValueMember = New Dictionary(Of Object, Integer)
            Dim prop As PropertyInfo = Items(0).GetType.GetProperty(Me.ValueMember)
            For i As Integer = 0 To Items.Count - 1
                ' A repeated ValueMember value makes Dictionary.Add throw, and so does a Nothing
                ' value, because keys cannot be Nothing.
                _findIndexValueMember.Add(prop.GetValue(Items(i), Nothing), i)
            Next
        End Sub

        ''' <summary>
        ''' Each setting is applied in list order. With no settings the method returns at once,
        ''' which is cheap because it runs on every index change.
        ''' </summary>
        Private Sub ChangeItemLinkAction()
            If _changeItemLinkSetting.Count = 0 Then Exit Sub
            For Each setting As ComboChangeItemLinkSetting In _changeItemLinkSetting
                ChangeItemLinkAction(setting)
            Next
        End Sub

        ''' <summary>
        ''' Each action chooses which value is written. ValueMemberToText passes SelectedValue as an
        ''' object, and DataSourceItemToText reads the property named by LinkPropertyName.
        ''' </summary>
        Private Sub ChangeItemLinkAction(setting As ComboChangeItemLinkSetting)
            Select Case setting.LinkAction
                Case ComboChangeItemLinkSetting.LinkActionList.DisplayMemberToText
                    CilActionWriteText(setting, GetItemText(SelectedItem))
                Case ComboChangeItemLinkSetting.LinkActionList.ValueMemberToText
                    CilActionWriteText(setting, Me.SelectedValue)
                Case ComboChangeItemLinkSetting.LinkActionList.MColumn1DisplayMemberToText
                    CilActionWriteText(setting, SelectedMultiColumnText1())
                Case ComboChangeItemLinkSetting.LinkActionList.MColumn2DisplayMemberToText
                    CilActionWriteText(setting, SelectedMultiColumnText2())
                Case ComboChangeItemLinkSetting.LinkActionList.MColumn3DisplayMemberToText
                    CilActionWriteText(setting, SelectedMultiColumnText3())
                Case ComboChangeItemLinkSetting.LinkActionList.MColumn4DisplayMemberToText
                    CilActionWriteText(setting, SelectedMultiColumnText4())
                Case ComboChangeItemLinkSetting.LinkActionList.DataSourceItemToText
                    CilActionWriteText(setting, SelectedItemText(setting.LinkPropertyName))
            End Select
        End Sub

        Private Sub CilActionWriteText(setting As ComboChangeItemLinkSetting, writeText As Object)
            ' No selection, or index 0 under TopIndexError, writes the setting's NullValue instead
            ' of the chosen value.
            If MyBase.SelectedIndex = -1 OrElse (MustInputType = MustInputTypeList.TopIndexError AndAlso MyBase.SelectedIndex <= 0) Then
                setting.LinkControl.Text = setting.NullValue
                Exit Sub
            End If
            ' Skipping the write when the text is already equal avoids a TextChanged on the
            ' target. CStr turns Nothing into "".
            If setting.LinkControl.Text IsNot Nothing AndAlso setting.LinkControl.Text = CStr(writeText) Then Exit Sub
            setting.LinkControl.Text = CStr(writeText)
        End Sub
#End Region

#Region "内部処理 - 自動書式"
        ''' <summary>
        ''' PadZero modes pad only numeric text, using MyBase.MaxLength. For example, MaxLength 5
        ''' with "42" reads as "00042", while MaxLength 0 leaves the text as it is.
        ''' </summary>
        Private Function AutoFormatGetText() As String
            If IsAutoFormat = AutoFormatList.None Then Return MyBase.Text
            If DropDownStyle = ComboBoxStyle.DropDownList Then Return MyBase.Text
            Select Case IsAutoFormat
                Case AutoFormatList.PadZero, AutoFormatList.PadZeroOnly
                    If Not SharedCheck.IsNumber(MyBase.Text) Then Return MyBase.Text
                    Return MyBase.Text.PadLeft(MyBase.MaxLength, "0"c)
                ' Every read of Text raises UserFormatGetText, including internal reads in
                ' MyErrorCheck, OnKeyPress, OnLeave and UserModified.
                Case AutoFormatList.UserFormat
                    Dim getEvent As New UserFormatGetTextEventArgs(MyBase.Text)
                    RaiseEvent UserFormatGetText(Me, getEvent)
                    Return getEvent.TextValue
                Case Else
                    Return MyBase.Text
            End Select
        End Function

        Private Function AutoFormatSetText(value As String) As String
            If IsAutoFormat = AutoFormatList.None Then Return value
            If DropDownStyle = ComboBoxStyle.DropDownList Then Return value
            Select Case IsAutoFormat
                Case AutoFormatList.PadZero, AutoFormatList.PadZeroOnly
                    If Not SharedCheck.IsNumber(value) Then Return value
                    Return value.PadLeft(MyBase.MaxLength, "0"c)
                Case AutoFormatList.UserFormat
                    Dim formatText As String = ""
                    Dim isEnter As Boolean = False
                    ' The active control is matched by Name. A matching Name means editing, so the
                    ' Enter conversion is used; otherwise the Leave (display) conversion is used.
                    If Me.FindForm IsNot Nothing AndAlso Me.FindForm.ActiveControl IsNot Nothing AndAlso Me.FindForm.ActiveControl.Name = Me.Name Then
                        Dim enterEvent As New UserFormatEnterEventArgs(value)
                        RaiseEvent UserFormatEnter(Me, enterEvent)
                        formatText = enterEvent.TextValue
                        isEnter = True
                    Else
                        Dim leaveEvent As New UserFormatLeaveEventArgs(value)
                        RaiseEvent UserFormatLeave(Me, leaveEvent)
                        formatText = leaveEvent.TextValue
                        isEnter = False
                    End If
                    ' The result of the Enter or Leave handler passes through UserFormatSetText,
                    ' and that handler's value is the one stored.
                    Dim setEvent As New UserFormatSetTextEventArgs(formatText, isEnter)
                    RaiseEvent UserFormatSetText(Me, setEvent)
                    Return setEvent.TextValue
                Case Else
                    Return value
            End Select
        End Function

        ''' <summary>
        ''' Runs on focus entry to turn display text into edit text, then restores the edit length
        ''' limit.
        ''' </summary>
        Private Sub AutoFormatEnter()
            If IsAutoFormat = AutoFormatList.None Then Exit Sub
            If DropDownStyle = ComboBoxStyle.DropDownList Then Exit Sub
            Dim editText As String = MyBase.Text
            Select Case IsAutoFormat
                Case AutoFormatList.PadZero
                    If Not SharedCheck.IsNumber(MyBase.Text) Then Exit Sub
                    If MyBase.Text.Length <= 1 Then Exit Sub
                    ' Leading zeros are stripped from every character except the last, so "00042"
                    ' becomes "42" and "0000" becomes "0". Only PadZero does this; PadZeroOnly
                    ' stays padded while editing.
                    editText = MyBase.Text.Substring(0, MyBase.Text.Length - 1).TrimStart("0"c) & MyBase.Text.Substring(MyBase.Text.Length - 1)
                Case AutoFormatList.UserFormat
                    Dim enterEvent As New UserFormatEnterEventArgs(MyBase.Text)
                    RaiseEvent UserFormatEnter(Me, enterEvent)
                    editText = enterEvent.TextValue
            End Select
            If MyBase.Text <> editText Then
                MyBase.Text = editText
            End If
            ' Undoes the 32767 limit set by AutoFormatLeave in UserFormat mode. In the other modes
            ' the limit is already unchanged.
            Dim editMaxLength As Integer = GetEditMaxLength()
            If editMaxLength <> MaxLength Then
                MyBase.MaxLength = editMaxLength
            End If
        End Sub

        ''' <summary>
        ''' Runs on focus exit to turn edit text into display text. Numeric text is padded back to
        ''' MaxLength in both PadZero modes.
        ''' </summary>
        Private Sub AutoFormatLeave()
            If IsAutoFormat = AutoFormatList.None Then Exit Sub
            If DropDownStyle = ComboBoxStyle.DropDownList Then Exit Sub
            Select Case IsAutoFormat
                Case AutoFormatList.PadZero, AutoFormatList.PadZeroOnly
                    If Not SharedCheck.IsNumber(MyBase.Text) Then Exit Sub
                    MyBase.Text = MyBase.Text.PadLeft(MyBase.MaxLength, "0"c)
                Case AutoFormatList.UserFormat
                    ' The limit is raised before the display text is assigned, so display text
                    ' longer than the edit limit is not cut off. AutoFormatEnter lowers it again.
                    MyBase.MaxLength = 32767
                    Dim leaveEvent As New UserFormatLeaveEventArgs(MyBase.Text)
                    RaiseEvent UserFormatLeave(Me, leaveEvent)
                    MyBase.Text = leaveEvent.TextValue
            End Select
        End Sub

        ''' <summary>
        ''' For example, with MaxLength set to 6 and raised to 32767 on leave, this returns 6. If
        ''' the limit was never set through the MaxLength property, the current limit is kept.
        ''' </summary>
        Private Function GetEditMaxLength() As Integer
            Select Case IsAutoFormat
                Case AutoFormatList.UserFormat
                    Dim editLength As Integer = _baseMaxLength
                    If editLength = 0 Then
                        editLength = MaxLength
                    End If
                    Return editLength
            End Select
            Return MyBase.MaxLength
        End Function
#End Region

#Region "列挙体定義"
        ''' <summary>
        ''' Used by AutoCastKeyPress and AutoCastTextChanged. None turns off both the per-key case
        ''' change and the whole-text case and width conversion.
        ''' </summary>
        Public Enum AutoCastList As Integer
            None = 0
            Upper = 1
            Lower = 2
        End Enum

        ''' <summary>
        ''' PadZero and PadZeroOnly differ only on focus entry: PadZero removes the padding for
        ''' editing, and PadZeroOnly keeps it.
        ''' </summary>
        Public Enum AutoFormatList As Integer
            None = 0
            PadZero = 1
            PadZeroOnly = 2
            UserFormat = 3
        End Enum

        ''' <summary>
        ''' Values run from 0 in declaration order. TopItem is 0, which matches the default held in
        ''' _clearTypeList.
        ''' </summary>
        Public Enum ClearTypeList As Integer
            ''' <summary>
            ''' 最初のアイテムを選択する
            ''' </summary>
            ''' <remarks></remarks>
            TopItem
            ''' <summary>
            ''' 未選択状態にする
            ''' </summary>
            ''' <remarks></remarks>
            UnSelect
            ''' <summary>
            ''' クリア時に設定する値はコントロールプロパティ－[ ClearValue ]を設定してください
            ''' </summary>
            ''' <remarks></remarks>
            UserSelect
        End Enum

        ''' <summary>
        ''' Only WaitCursor changes anything; None leaves the cursor as it is during Enter handling.
        ''' </summary>
        Public Enum EnterKeyWaitActions As Integer
            None = 0
            WaitCursor = 1
        End Enum

        ''' <summary>
        ''' Checked at three points: per key, on the whole text in MyErrorCheck, and for width
        ''' conversion in AutoCastTextChanged. None turns off all three.
        ''' </summary>
        Public Enum ErrorCheckTypeList As Integer
            None = 0
            Number = 1
            Numeric = 2
            NarrowChar = 3
            WideChar = 4
            LowerNarrowChar = 5
            UpperNarrowChar = 6
        End Enum

        ''' <summary>
        ''' Aliases share their values, so Normal behaves exactly like None and NotNull exactly like
        ''' MustInputText in every comparison.
        ''' </summary>
        Public Enum MustInputTypeList As Integer
            None = 0
            Normal = None
            MustSelectIndex = 1
            MustInputText = 2
            TopIndexError = 3
            ''' <summary>入力必須(MustInputTextと同じ値で、同じ必須入力チェックを行う)</summary>
            NotNull = MustInputText
        End Enum
#End Region

        ''' <summary>
        ''' Raised from MyBase.OnKeyDown, after the clear-key check in OnKeyDown. It marks F4 as
        ''' handled for the KeyDown processing that follows.
        ''' </summary>
        Private Sub ComboBoxExBase_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            If e.KeyData = Keys.F4 Then
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the map when the BindingSource's underlying data changes, which does not raise
        ''' OnDataSourceChanged on the combo box itself.
        ''' </summary>
        Private Sub _myBindindSource_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _myBindindSource.DataSourceChanged
            CreateValueMember()
        End Sub


    End Class

End Namespace

' Extends the Windows Forms TextBox with key-level input filtering, Shift_JIS byte-length limits,
' automatic display formatting, validation shown through the host form's error provider, search
' dialogs, clearing with value restore, and events raised when Enabled or Visible are set. Typed
' characters pass through OnKeyPress, where MaxLengthSJisKeyPress and ErrorCheckKeyPress can
' reject or rewrite them. Enter triggers ErrorCheck, which runs MyErrorCheck and RangeErrorCheck
' and reports through SetErrorItem. The shadowing Text property converts values through
' AutoFormatGetText and AutoFormatSetText, while OnEnter and OnLeave switch MyBase.Text and
' MyBase.MaxLength between an edit form without separators and a display form with them. The
' error, clear and value-management paths reach the host through MyForm, so those paths need the
' control to sit on a FormExBase.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports ZenneNo.Utility
Imports ZenneNo.Errors
Imports ZenneNo.EnumType


Namespace Forms

    ''' <summary>TextBoxEx機能を実装した派生クラス作成で使用する基底クラス</summary>
    <ToolboxBitmap(GetType(TextBox))> _
    <Designer(GetType(Designer.TextBoxExBaseDesigner))> _
    Public Class TextBoxExBase
        Inherits TextBox
        Implements Intfs.IInputControl
        Implements Intfs.IInputError
        Implements Intfs.IControlClear
        Implements Intfs.IControlSearch
        Implements Intfs.IUserModified
        Implements Intfs.ILinkControl
        Implements Intfs.IControlValueManagement

        ''' <summary>コントロールの自動書式の種別</summary>
        Public Enum AutoFormatList
            ''' <summary>自動書式なし</summary>
            None = 0
            ''' <summary>自動書式なし(Noneと同じ値)</summary>
            OFF = None
            ''' <summary>半角数字</summary>
            Numeric = 1
            ''' <summary>半角数字／0サプレス</summary>
            PadZero = 2
            ''' <summary>郵便番号</summary>
            ZipCode = 3
            ''' <summary>日付YYYY/MM/DD</summary>
            DateYYYYMMDD = 4
            ''' <summary>日付YYYY/MM</summary>
            DateYYYYMM = 5
            ''' <summary>日付YY/MM/DD</summary>
            DateYYMMDD = 6
            ''' <summary>日付MM/DD</summary>
            DateMMDD = 7
            ''' <summary>ユーザー独自書式</summary>
            UserFormat = 8
        End Enum

        ''' <summary>
        ''' エラーチェックの対象など動作を指定します。
        ''' </summary>
        Public Enum ErrorCheckTypeList
            ''' <summary>チェックなし</summary>
            None = 0
            ''' <summary>数字のみ</summary>
            Number = 1
            ''' <summary>
            ''' Numeric differs from Number in three ways. At key level it also accepts "-" when
            ''' IsNumericMinus is set, and "." when MaxNumericSyosu is above zero. Validation goes
            ''' through SharedCheck.IsNumeric with the integer and decimal digit limits.
            ''' RangeErrorCheck and the cross-control check compare values as Decimal only for this
            ''' type, and as strings for every other type.
            ''' </summary>
            Numeric = 2
            ''' <summary>半角</summary>
            NarrowChar = 3
            ''' <summary>全角</summary>
            WideChar = 4
            ''' <summary>半角／英小文字</summary>
            LowerNarrowChar = 5
            ''' <summary>半角／英大文字</summary>
            UpperNarrowChar = 6
            ''' <summary>日付：YYYY/MM/DD</summary>
            DateYYYYMMDD = 7
            ''' <summary>日付：YYYY/MM</summary>
            DateYYYYMM = 8
            ''' <summary>日付：YY/MM/DD</summary>
            DateYYMMDD = 9
            ''' <summary>日付：MM/DD</summary>
            DateMMDD = 10
            ''' <summary>ファイルパス</summary>
            FilePath = 11
            ''' <summary>保存ファイルパス</summary>
            SaveFilePath = 12
            ''' <summary>ディレクトリパス</summary>
            DirectoryPath = 13
        End Enum

        ''' <summary>範囲チェック動作時の待機動作を設定します</summary>
        ''' <remarks>
        ''' None：待機動作なし<br/>
        ''' WaitCursor：マウスカーソルが待機用（砂時計など）になります
        ''' </remarks>
        Public Enum EnterKeyWaitActions
            None
            ''' <summary>
            ''' WaitCursor is applied to TopLevelControl when Enter is handled in OnKeyPress. It is
            ''' reset to Cursors.Default in a Finally block, which does not restore any cursor that
            ''' was set before.
            ''' </summary>
            WaitCursor
        End Enum

        ''' <summary>
        ''' 範囲チェックの種別を設定します
        ''' </summary>
        Public Enum RangeCheckTypeList
            ''' <summary>以上～以下</summary>
            OverToUnder
            ''' <summary>以上～未満</summary>
            OverToDown
            ''' <summary>より上～以下</summary>
            UpToUnder
            ''' <summary>より上～未満</summary>
            UpToDown
        End Enum

        ''' <summary>
        ''' Raised by OnEnabledAnyChanged, which the shadowing Enabled setter calls after every
        ''' assignment, even when the value does not change. Because the property shadows the base
        ''' property rather than overriding it, setting Enabled through a Control or TextBox
        ''' reference goes straight to the base property and raises nothing here.
        ''' </summary>
        Public Event EnabledAnyChanged As Intfs.ILinkControl.EnabledAnyChangedEventHandler Implements Intfs.ILinkControl.EnabledAnyChanged
        Public Event VisibleAnyChanged As Intfs.ILinkControl.VisibleAnyChangedEventHandler Implements Intfs.ILinkControl.VisibleAnyChanged

        Public Overloads Property Enabled As Boolean Implements Intfs.ILinkControl.Enabled
            Get
                Return MyBase.Enabled
            End Get
            Set(ByVal value As Boolean)
                MyBase.Enabled = value
                Call OnEnabledAnyChanged(New EventArgs())
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as Enabled: each assignment made through this class raises
        ''' VisibleAnyChanged, but an assignment made through a base-type reference does not.
        ''' </summary>
        Public Overloads Property Visible As Boolean Implements Intfs.ILinkControl.Visible
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
                Call OnVisibleAnyChanged(New EventArgs())
            End Set
        End Property

        ''' <summary>
        ''' Nothing is raised while DesignMode is true, so subscribers are called only at run time
        ''' and never while the designer sets properties.
        ''' </summary>
        Protected Friend Sub OnEnabledAnyChanged(ByVal e As EventArgs) Implements Intfs.ILinkControl.OnEnabledAnyChanged
            If DesignMode Then Exit Sub

            RaiseEvent EnabledAnyChanged(Me, e)
        End Sub

        Protected Friend Sub OnVisibleAnyChanged(ByVal e As EventArgs) Implements Intfs.ILinkControl.OnVisibleAnyChanged
            If DesignMode Then Exit Sub

            RaiseEvent VisibleAnyChanged(Me, e)
        End Sub

        Public Event ErrorChecking As Intfs.IInputError.ErrorCheckingEventHandler Implements Intfs.IInputError.ErrorChecking

        Public Event ErrorChecked As Intfs.IInputError.ErrorCheckedEventHandler Implements Intfs.IInputError.ErrorChecked

        Public Event KeyPressEnter As Intfs.IInputControl.KeyPressEnterEventHandler Implements Intfs.IInputControl.KeyPressEnter

        ''' <summary>クリア処理中に発生するイベントです</summary>
        Public Event ControlClearing As Intfs.IControlClear.ControlClearingEventHandler Implements Intfs.IControlClear.ControlClearing

        ''' <summary>クリア処理後に発生するイベントです</summary>
        Public Event ControlCleared As Intfs.IControlClear.ControlClearedEventHandler Implements Intfs.IControlClear.ControlCleared

        Public Event ControlSearching As Intfs.IControlSearch.ControlSearchingEventHandler Implements Intfs.IControlSearch.ControlSearching

        Public Event ControlSearched As Intfs.IControlSearch.ControlSearchedEventHandler Implements Intfs.IControlSearch.ControlSearched

        Public Event UserControlSearch As Intfs.IControlSearch.UserControlSearchEventHandler Implements Intfs.IControlSearch.UserControlSearch

        ''' <summary>
        ''' The four UserFormat events are raised only when IsAutoFormat is UserFormat. Reading Text
        ''' raises UserFormatGetText. Assigning Text raises UserFormatEnter if this is the form's
        ''' active control and UserFormatLeave if it is not, and then raises UserFormatSetText.
        ''' Gaining focus raises UserFormatEnter and losing it raises UserFormatLeave. In each case
        ''' the handler's TextValue becomes the result.
        ''' </summary>
        Public Event UserFormatGetText(sender As Object, e As UserFormatGetTextEventArgs)

        Public Event UserFormatSetText(sender As Object, e As UserFormatSetTextEventArgs)

        Public Event UserFormatEnter(sender As Object, e As UserFormatEnterEventArgs)

        Public Event UserFormatLeave(sender As Object, e As UserFormatLeaveEventArgs)

#Region "■フィールド"
        Private _isSelectAll As Boolean = True
        Private _isMaxLengthSJis As Boolean = True
        Private _isAutoCast As Boolean = False
        Private _isAutoFormat As AutoFormatList = AutoFormatList.None
        Private _myControlSetting As New InputControlSetting
        Private _minLength As Integer = 0
        ''' <summary>
        ''' Exposed as a read-only list with Content serialization, so the designer saves the items
        ''' in the list rather than replacing the list object.
        ''' </summary>
        Private _linkControl As New List(Of LinkControlSetteing)
        Private _isShortCutInput As Boolean = True


        Private _errorCheckType As ErrorCheckTypeList = ErrorCheckTypeList.None
        Private _isNumericMinus As Boolean = False
        Private _maxNumericSeisu As Integer = 0
        Private _maxNumericSyosu As Integer = 0
        Private _errorInfo As New InputErrorInfo
        Private _isMustInput As Boolean = False
        Private _errorProviderSetting As New InputErrorProviderSetting
        Private _errorSetting As New InputErrorSetting

        ''' <summary>
        ''' An empty string means no bound on that side. For the Numeric check type, both bounds are
        ''' parsed with Decimal.Parse in RangeErrorCheck. For every other type they are compared as
        ''' strings.
        ''' </summary>
        Private _rangeMinValue As String = ""
        Private _rangeMaxValue As String = ""
        Private _rangeCheckType As RangeCheckTypeList = RangeCheckTypeList.OverToUnder
        Private _controlRangeCheckTarget As TextBoxExBase = Nothing

        Private _isControlClear As Boolean = True
        Private _clearText As String = ""
        Private _enterKeyWaitAction As EnterKeyWaitActions = EnterKeyWaitActions.None
        ''' <summary>
        ''' These four snapshots stay Nothing until the first Leave or Enter. Each one is read
        ''' through the Text getter, so it holds the value after AutoFormatGetText has processed it.
        ''' </summary>
        Private _textForLeaving As String = Nothing
        Private _textForLeaved As String = Nothing
        Private _textForEnterring As String = Nothing
        Private _textForEnterred As String = Nothing
        Private _controlSearchMode As ControlSearchModeList = ControlSearchModeList.None
        Private _easySearchParams As New EasySearchWindowParams

        Private _isControlValueManagement As Boolean = False
        Private _controlValueAccessKey As ControlValueAccessKeyList = ControlValueAccessKeyList.UniqueKey
        Private _controlValueOriginalKey As String = ""

        ''' <summary>
        ''' This is the baseline that UserModified compares against Text, and only UserModifiedReset
        ''' updates it. It starts empty, so any non-empty Text counts as modified until the first
        ''' reset.
        ''' </summary>
        Private _modifiedValue As String = ""

        ''' <summary>
        ''' Records only values assigned through the MaxLength wrapper. AutoFormatEnter and
        ''' AutoFormatLeave write MyBase.MaxLength directly, so their temporary limits do not change
        ''' this field. GetEditMaxLength reads it for UserFormat, and it stays 0 until a value is
        ''' set.
        ''' </summary>
        Private _baseMaxLength As Integer = 0
#End Region


#Region "■構築／破棄"
        Public Sub New()

        End Sub
#End Region

#Region "■プロパティ"
        <Browsable(True)> _
         <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
         <Category("Extend - 動作")> _
         <Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。")> _
         Public ReadOnly Property LinkControl As List(Of LinkControlSetteing) Implements Intfs.ILinkControl.LinkControl
            Get
                Return _linkControl
            End Get
        End Property

        ''' <summary>
        ''' OnEnter reads this after AutoFormatEnter has stripped the display format, so the
        ''' selection covers the edit form of the text.
        ''' </summary>
        <Category("Extend - 動作")> _
                <Browsable(True)> _
                <Description("フォーカスを取得した時にテキストを選択状態にする場合はTrueを設定してください。")> _
                <DefaultValue(True)> _
        Public Property IsSelectAll() As Boolean
            Get
                Return _isSelectAll
            End Get
            Set(ByVal value As Boolean)
                _isSelectAll = value
            End Set
        End Property

        ''' <summary>
        ''' When True, length is counted in bytes by SharedString.GetByteCount rather than in
        ''' characters. This applies at key press through MaxLengthSJisKeyPress, after each text
        ''' change through MaxLengthTextChanged, and in the MinLength check, which then appends "
        ''' Byte" to its message values.
        ''' </summary>
        <Category("Extend - 動作")> _
        <Browsable(True)> _
        <Description("MaxLengthの制御をShift_JISとする場合はTrueを設定してください。")> _
        <DefaultValue(True)> _
        Public Property IsMaxLengthSJis() As Boolean
            Get
                Return _isMaxLengthSJis
            End Get
            Set(ByVal value As Boolean)
                _isMaxLengthSJis = value
            End Set
        End Property

        ''' <summary>
        ''' Conversion happens in two places. ErrorCheckKeyPress rewrites each typed character, and
        ''' AutoCastTextChanged rewrites the whole text after any change, which also covers pasted
        ''' or assigned text. Only NarrowChar, WideChar, LowerNarrowChar and UpperNarrowChar convert
        ''' anything.
        ''' </summary>
        <Category("Extend - 動作")> _
        <Browsable(True)> _
        <Description("エラーチェックの動作種別で[ 半角、大／小文字 ]の制約があれば自動変換を行う場合はTrueを設定してください。")> _
        <DefaultValue(False)> _
        Public Property IsAutoCast() As Boolean
            Get
                Return _isAutoCast
            End Get
            Set(ByVal value As Boolean)
                _isAutoCast = value
            End Set
        End Property

        ''' <summary>
        ''' This setting drives the Text getter and setter, the focus transitions in AutoFormatEnter
        ''' and AutoFormatLeave, the edit length from GetEditMaxLength, and the eight-character
        ''' trimming in ZipCodeTextChanged.
        ''' </summary>
        <Category("Extend - 動作")> _
            <Browsable(True)> _
            <Description("設定した内容で自動的に書式を変換して表示やTextプロパティの内容などを取得／設定します。")> _
            <DefaultValue(GetType(AutoFormatList), "None")> _
            Public Property IsAutoFormat() As AutoFormatList
            Get
                Return _isAutoFormat
            End Get
            Set(ByVal value As AutoFormatList)
                _isAutoFormat = value
            End Set
        End Property


        ''' <summary>
        ''' OnKeyPress reads IsMoveEnterKey on this object to decide whether Enter moves focus.
        ''' MyErrorCheck uses its ViewItemName to name both controls in the cross-control range
        ''' message.
        ''' </summary>
        <Category("Extend - 動作")> _
            <Browsable(True)> _
            <DefaultValue(False)> _
            <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
            <Description("入力関連のコントロール全般での共通設定を行います。")> _
            Public ReadOnly Property ControlSetting() As InputControlSetting Implements Intfs.IInputControl.ControlSetting
            Get
                Return _myControlSetting
            End Get
        End Property

        ''' <summary>
        ''' A value of 0 turns off the length check. A positive value also makes MyErrorCheck reject
        ''' text longer than GetEditMaxLength, so this one property controls both ends of the length
        ''' range.
        ''' </summary>
        <Category("Extend - 動作")> _
        <Browsable(True)> _
        <DefaultValue(0)> _
            <Description("最小入力桁数を設定します。")> _
            Public Property MinLength() As Integer
            Get
                Return _minLength
            End Get
            Set(ByVal value As Integer)
                _minLength = value
            End Set
        End Property

        ''' <summary>
        ''' Affects only the four date formats. For YYYYMMDD and YYMMDD, two or four typed digits
        ''' are completed with the leading part of today's date. For YYYYMM, two digits get the
        ''' current year in front, and for MMDD, two digits get the current month in front.
        ''' </summary>
        <Category("Extend - 動作")> _
        <Browsable(True)> _
        <DefaultValue(True)> _
        <Description("IsAutoFormatプロパティが指定されている場合にショートカット入力をサポートする場合はTrueを設定してください。現在は、日付のショートカット入力のみ対応しており、ローカル日付を使用して01や0201と入力すると20090201などと入力可能になります。")> _
        Public Property IsShortCutInput() As Boolean
            Get
                Return _isShortCutInput
            End Get
            Set(ByVal value As Boolean)
                _isShortCutInput = value
            End Set
        End Property

        <Category("Extend - エラーチェック")> _
                <Browsable(True)> _
                <DefaultValue(GetType(ErrorCheckTypeList), "None")> _
                <Description("エラーチェックの動作を設定します。設定値の詳しい内容は、[ ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList ]を参照してください。")> _
                Public Property ErrorCheckType() As ErrorCheckTypeList
            Get
                Return _errorCheckType
            End Get
            Set(ByVal value As ErrorCheckTypeList)
                _errorCheckType = value
            End Set
        End Property

        <Category("Extend - エラーチェック")> _
            <Browsable(True)> _
            <Description("エラーチェックでNumericが選択されている場合にマイナスを許可す場合はTrueを設定します。")> _
            <DefaultValue(False)> _
            Public Property IsNumericMinus() As Boolean
            Get
                Return _isNumericMinus
            End Get
            Set(ByVal value As Boolean)
                _isNumericMinus = value
            End Set
        End Property

        ''' <summary>
        ''' In AutoFormatSetText, AutoFormatLeave and GetEditMaxLength, a value of 0 means the
        ''' integer digit limit falls back to MaxLength. MyErrorCheck passes the value to
        ''' SharedCheck.IsNumeric unchanged.
        ''' </summary>
        <Category("Extend - エラーチェック")> _
            <Browsable(True)> _
            <Description("エラーチェックでNumericが選択されている場合の許容される整数部の桁数を設定します。")> _
            <DefaultValue(0)> _
            Public Property MaxNumericSeisu() As Integer
            Get
                Return _maxNumericSeisu
            End Get
            Set(ByVal value As Integer)
                _maxNumericSeisu = value
            End Set
        End Property

        ''' <summary>
        ''' This decimal digit count is used in three places. It sets how many zeros follow "." in
        ''' the display format, it allows "." at key level when above zero, and it adds the decimal
        ''' digits plus one for the point to the edit length.
        ''' </summary>
        <Category("Extend - エラーチェック")> _
            <Browsable(True)> _
            <Description("エラーチェックでNumericが選択されている場合の許容される小数部の桁数を設定します。")> _
            <DefaultValue(0)> _
            Public Property MaxNumericSyosu() As Integer
            Get
                Return _maxNumericSyosu
            End Get
            Set(ByVal value As Integer)
                _maxNumericSyosu = value
            End Set
        End Property

        ''' <summary>
        ''' ClearErrorItem replaces the object with a new instance. A reference taken before
        ''' ErrorCheck or ControlClear therefore keeps the earlier errors and does not see later
        ''' ones.
        ''' </summary>
        <Browsable(False)> _
            Public ReadOnly Property ErrorInfo() As InputErrorInfo Implements Intfs.IInputError.ErrorInfo
            Get
                Return _errorInfo
            End Get
        End Property

        ''' <summary>
        ''' When False, ErrorCheck returns True for an empty MyBase.Text before any type, range or
        ''' length check runs. When True, empty text produces the must-input message in
        ''' MyErrorCheck.
        ''' </summary>
        <Category("Extend - エラーチェック")> _
            <Browsable(True)> _
        <DefaultValue(False)> _
            <Description("必須入力チェックを行うかを設定します。必須チェックを行う場合はTrueに設定してください。")> _
            Public Property IsMustInput() As Boolean
            Get
                Return _isMustInput
            End Get
            Set(ByVal value As Boolean)
                _isMustInput = value
            End Set
        End Property

        <Category("Extend - エラーチェック")> _
            <Browsable(True)> _
            <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
            <Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。")> _
            Public ReadOnly Property ErrorProviderSetting() As InputErrorProviderSetting Implements Intfs.IInputError.ErrorProviderSetting
            Get
                Return _errorProviderSetting
            End Get
        End Property

        <Category("Extend - エラーチェック")> _
            <Browsable(True)> _
            <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
            <Description("コントロールで処理するエラー処理(動作など)を指定する場合に設定する内容です。")> _
            Public ReadOnly Property ErrorSetting() As InputErrorSetting Implements Intfs.IInputError.ErrorSetting
            Get
                Return _errorSetting
            End Get
        End Property

        ''' <summary>
        ''' Values are compared with VB's string relational operators unless ErrorCheckType is
        ''' Numeric. In that case they are parsed with Decimal.Parse, which throws if the bound text
        ''' is not a number.
        ''' </summary>
        <Category("Extend - エラーチェック")> _
            <Browsable(True)> _
            <DefaultValue("")> _
            <Description("入力可能な最小値を設定します。未入力の場合は最小値なしとみなします。また、[ ErrorCheckType = Numeric ]とされている場合は数値として比較を行います。")> _
            Public Property RangeMinValue() As String
            Get
                Return _rangeMinValue
            End Get
            Set(ByVal value As String)
                _rangeMinValue = value
            End Set
        End Property

        <Category("Extend - エラーチェック")> _
             <Browsable(True)> _
            <DefaultValue("")> _
            <Description("入力可能な最大値を設定します。未入力の場合は最大値なしとみなします。また、[ ErrorCheckType = Numeric ]とされている場合は数値として比較を行います。")> _
             Public Property RangeMaxValue() As String
            Get
                Return _rangeMaxValue
            End Get
            Set(ByVal value As String)
                _rangeMaxValue = value
            End Set
        End Property

        <Category("Extend - エラーチェック")> _
        <Browsable(True)> _
        <DefaultValue(GetType(RangeCheckTypeList), "OverToUnder")> _
        <Description("範囲チェックの種別を設定します(以上、以下など)。")> _
        Public Property RangeCheckType() As RangeCheckTypeList
            Get
                Return _rangeCheckType
            End Get
            Set(ByVal value As RangeCheckTypeList)
                _rangeCheckType = value
            End Set
        End Property

        ''' <summary>
        ''' The check is skipped when either control's Text is empty. For the Numeric type, a value
        ''' that fails Decimal.TryParse on either side is accepted. In every other case the check
        ''' fails only when the target's text is strictly greater than this control's text, so equal
        ''' values pass.
        ''' </summary>
        <Category("Extend - エラーチェック")> _
            <Browsable(True)> _
            <DefaultValue(GetType(TextBoxExBase), "Nothing")> _
            <Description("範囲チェックを行う対象のコントロールを設定してください。範囲チェックは[ 指定したコントロール ] ＜＝ [ このコントロール ]のTextプロパティを比較します。")> _
            Public Property ControlRangeCheckTarget() As TextBoxExBase
            Get
                Return _controlRangeCheckTarget
            End Get
            Set(ByVal value As TextBoxExBase)
                _controlRangeCheckTarget = value
            End Set
        End Property

        ''' <summary>
        ''' When False, ControlClear keeps the current text, but it still clears errors, raises both
        ''' clear events and restores the stored value if IsControlValueManagement is on.
        ''' </summary>
        <Category("Extend - 初期化")> _
            <Browsable(True)> _
            <DefaultValue(True)> _
            <Description("自動でクリア処理を行う場合はTrueを設定します。")> _
            Public Property IsControlClear() As Boolean Implements Intfs.IControlClear.IsControlClear
            Get
                Return _isControlClear
            End Get
            Set(ByVal value As Boolean)
                _isControlClear = value
            End Set
        End Property

        ''' <summary>
        ''' ControlClear assigns this to MyBase.Text directly, so it is stored exactly as written
        ''' and AutoFormatSetText is not applied to it.
        ''' </summary>
        <Category("Extend - 初期化")> _
            <Browsable(True)> _
            <DefaultValue("")> _
            <Description("自動でクリア処理が行われた場合に設定される文字です")> _
            Public Property ClearText() As String
            Get
                Return _clearText
            End Get
            Set(ByVal value As String)
                _clearText = value
            End Set
        End Property

        <Category("Extend - 表示")> _
            <Browsable(True)> _
            <DefaultValue(GetType(EnterKeyWaitActions), "None")> _
            <Description("Enterキーが押された場合に行う待ち合わせ動作を設定します。" & vbCrLf & _
                         "WaitCursor：マウスポインタを砂時計に変更")> _
            Public Property EnterKeyWaitAction() As EnterKeyWaitActions
            Get
                Return _enterKeyWaitAction
            End Get
            Set(ByVal value As EnterKeyWaitActions)
                _enterKeyWaitAction = value
            End Set
        End Property

        ''' <summary>OnLeaveイベントが発生する直前のTextの値を取得します</summary>
        <Browsable(False)> _
        Public ReadOnly Property TextForLeaving() As String
            Get
                Return _textForLeaving
            End Get
        End Property

        ''' <summary>OnLeaveイベントが発生した直後のTextの値を取得します</summary>
        <Browsable(False)> _
        Public ReadOnly Property TextForLeaved() As String
            Get
                Return _textForLeaved
            End Get
        End Property

        ''' <summary>OnEnterイベントが発生する直前のTextの値を取得します</summary>
        <Browsable(False)> _
        Public ReadOnly Property TextForEnterring() As String
            Get
                Return _textForEnterring
            End Get
        End Property

        ''' <summary>OnEnterイベントが発生した直後のTextの値を取得します</summary>
        <Browsable(False)> _
        Public ReadOnly Property TextForEnterred() As String
            Get
                Return _textForEnterred
            End Get
        End Property

        ''' <summary>
        ''' Selects the branch taken in ControlSearchExcute: a user handler, the easy search window,
        ''' the calendar, or one of the file and folder dialogs.
        ''' </summary>
        <Category("Extend - 検索")> _
             <Browsable(True)> _
             <DefaultValue(GetType(ControlSearchModeList), "None")> _
             <Description("検索動作モードを取得／設定します。")> _
        Public Property ControlSearchMode() As ControlSearchModeList Implements Intfs.IControlSearch.ControlSearchMode
            Get
                Return _controlSearchMode
            End Get
            Set(ByVal value As ControlSearchModeList)
                _controlSearchMode = value
            End Set
        End Property


        ''' <summary>
        ''' Given to EasySearchWindow, which reports IsSearchCancel and ResultSelectValue back
        ''' through it. It is also wrapped in ControlSearchedEventArgs for every built-in search
        ''' mode, including the calendar and file modes.
        ''' </summary>
        <Category("Extend - 検索")> _
             <Browsable(True)> _
             <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
             <Description("検索画面とのやり取りに使用するパラメータを設定してください。")> _
        Public ReadOnly Property EasySearchParams() As EasySearchWindowParams Implements Intfs.IControlSearch.EasySearchParams
            Get
                Return _easySearchParams
            End Get
        End Property


        ''' <summary>
        ''' Each call adds a new subscription, so calling it twice for the same label makes one
        ''' click run the search twice.
        ''' </summary>
        Protected Friend Sub SearchIconClickAddHandler(ctl As LabelExBase) Implements Intfs.IControlSearch.SearchIconClickAddHandler
            AddHandler ctl.SearchIconClick, AddressOf CallSearchIconClick
        End Sub

        ''' <summary>
        ''' Searching does nothing while the control is disabled, hidden or read-only. FindForm and
        ''' its ActiveControl must both be set, because Equals is called on the active control
        ''' without a Nothing check.
        ''' </summary>
        Public Sub CallSearchIconClick(sender As Object, e As SearchIconClickEventArgs)
            '非活性・非表示・ReadOnly時は検索実行無効
            If Not MyBase.Enabled Then Exit Sub
            If Not MyBase.Visible Then Exit Sub
            If Me.ReadOnly Then Exit Sub

            ' When one label serves several search boxes, only the box that already has focus
            ' responds, so a click searches exactly one box. A label tied to a single box first
            ' moves focus to that box.
            If e.isManySearchControl Then
                'フォーカスが移っていないと貼り付いた状態を構成できない
                If Me.FindForm.ActiveControl.Equals(Me) = False Then Exit Sub
            Else
                'フォーカスを持っていなければOK
                If Me.FindForm.ActiveControl.Equals(Me) = False Then Me.Focus()
            End If


            'カスタム検索
            ControlSearchExcute()
        End Sub


        ''' <summary>
        ''' Values are written on every path of ErrorCheck that returns True, including checks that
        ''' are skipped, cancelled or run on empty text, and never on a failure. They are read back
        ''' at the end of ControlClear.
        ''' </summary>
        <Category("Extend - 保存／復元")> _
        <Browsable(True)> _
             <DefaultValue(False)> _
             <Description("コントロール内容(Textプロパティ)を設定ファイルより復元／保存する場合はTrueを設定します。設定ファイルは、[ MyApplication.GetAppDataRoot ] + [ \ZenneNoControlValues.xml ]に保存されます。また、復元のタイミングはControlClear(クリア時)で行われ、保存のタイミングはErrorCheck(エラーチェック成功時)に行われます。")> _
        Public Property IsControlValueManagement() As Boolean Implements Intfs.IControlValueManagement.IsControlValueManagement
            Get
                Return _isControlValueManagement
            End Get
            Set(ByVal value As Boolean)
                _isControlValueManagement = value
            End Set
        End Property

        <Category("Extend - 保存／復元")> _
            <Browsable(True)> _
            <DefaultValue(GetType(ControlValueAccessKeyList), "UniqueKey")> _
            <Description("コントロール内容を設定ファイルに保存、復元する場合に使用するアクセスキーを設定してください。")> _
                Public Property ControlValueAccessKey() As ControlValueAccessKeyList Implements Intfs.IControlValueManagement.ControlValueAccessKey
            Get
                Return _controlValueAccessKey
            End Get
            Set(ByVal value As ControlValueAccessKeyList)
                _controlValueAccessKey = value
            End Set
        End Property

        <Category("Extend - 保存／復元")> _
                    <Browsable(True)> _
                    <DefaultValue("")> _
                    <Description("[ ControlValueAccessKey = OriginalKey ]とした場合は、ここで使用するキー文字列を設定してください。ここで指定されたキー文字列で設定が保存されるので複数のコントロールで保存内容を共有できます。")> _
                Public Property ControlValueOriginalKey() As String Implements Intfs.IControlValueManagement.ControlValueOriginalKey
            Get
                Return _controlValueOriginalKey
            End Get
            Set(ByVal value As String)
                _controlValueOriginalKey = value
            End Set
        End Property

        ''' <summary>
        ''' A disabled, hidden or read-only control always reports False. The comparison uses the
        ''' Text getter, and UserModifiedReset also stores the getter's value, so both sides have
        ''' the same formatting.
        ''' </summary>
        <Browsable(False)> _
            Public ReadOnly Property UserModified() As Boolean Implements Intfs.IUserModified.UserModified
            Get
                '非活性・非表示・ReadOnly時は未更新とみなす(TrueにならないのでActionはスルーされる)
                If MyBase.Enabled = False Then Return False
                If MyBase.Visible = False Then Return False
                If MyBase.ReadOnly = True Then Return False

                '更新されていない
                If Me.Text = _modifiedValue Then Return False

                '更新されている
                Return True
            End Get
        End Property


        ''' <summary>
        ''' Shadows TextBox.Text. Reads go through AutoFormatGetText and writes through
        ''' AutoFormatSetText, while code inside the class uses MyBase.Text for the raw displayed
        ''' string. Access through a Control or TextBox reference skips both conversions.
        ''' </summary>
        <DefaultValue("")> _
        Public Overloads Property Text() As String
            Get
                Return AutoFormatGetText()
            End Get
            Set(ByVal value As String)
                MyBase.Text = AutoFormatSetText(value)
            End Set
        End Property

        ''' <summary>
        ''' Keeps a copy in _baseMaxLength so that GetEditMaxLength can go back to the value the
        ''' caller set after AutoFormatLeave has raised MyBase.MaxLength for UserFormat.
        ''' </summary>
        Public Overloads Property MaxLength() As Integer
            Get
                Return MyBase.MaxLength
            End Get
            Set(value As Integer)
                MyBase.MaxLength = value
                _baseMaxLength = value
            End Set
        End Property

#End Region

#Region "■公開メソッド"
        ''' <summary>エラーチェック処理を行います。</summary>
        Public Function ErrorCheck() As Boolean Implements Intfs.IInputError.ErrorCheck
            ' Order of steps: clear old errors, test whether checking is needed, raise
            ' ErrorChecking, accept an empty value when input is optional, run the built-in
            ' checks, then raise ErrorChecked. A built-in failure returns False at once, so
            ' ErrorChecked is raised only after the built-in checks have passed.
            ClearErrorItem()

            '実行条件でない(エラーチェックを行わない場合)
            If Not SharedControl.IsNeedControlAutoCheck(Me, ErrorSetting, Me.ReadOnly) Then
                '値管理設定されている
                If IsControlValueManagement Then Call ControlValueWrite()

                ' SharedControl.IsNeedControlAutoCheck decides from ErrorSetting and ReadOnly
                ' whether to check at all. When no check is needed the control counts as valid,
                ' and the value is still saved if value management is on.
                Return True
            End If


            'エラーチェック(実行前)のイベント送出
            Dim cancelCheck As New ErrorCheckingEventArgs
            ' A handler that sets Cancel skips all validation, and the result is then treated as
            ' success.
            RaiseEvent ErrorChecking(Me, cancelCheck)

            If cancelCheck.Cancel Then
                '値管理設定されている
                If IsControlValueManagement Then Call ControlValueWrite()

                'エラーチェックをキャンセル
                Return True
            End If

            '必須属性が指定されていない時に入力がない(チェックしない)
            If Me.IsMustInput = False Then
                ' Tests the raw MyBase.Text. An empty box with IsMustInput False passes without
                ' any type, range or length check.
                If MyBase.Text.Length = 0 Then
                    '値管理設定されている
                    If IsControlValueManagement Then Call ControlValueWrite()

                    Return True
                End If
            End If


            'エラーがあれば終了
            If MyErrorCheck() = False Then Return False


            'エラーチェック(実行後)のイベント送出
            Dim saveCheck As New ErrorCheckedEventArgs
            ' Handlers can add messages after the built-in checks have passed. Any message makes
            ' the result False, and all messages are shown together in the form's error provider.
            RaiseEvent ErrorChecked(Me, saveCheck)

            'エラーあり
            If saveCheck.ErrorMessage.Count > 0 Then
                For Each msg As String In saveCheck.ErrorMessage
                    _errorInfo.AddError(msg)
                Next
                MyForm.MyErrProvider.SetError(Me, _errorInfo(vbCrLf), _errorProviderSetting)
                Return False

            Else
                '値管理設定されている
                If IsControlValueManagement Then Call ControlValueWrite()

            End If

            Return True
        End Function

        ''' <summary>
        ''' Called at the start of ErrorCheck and ControlClear, so the error list and the provider
        ''' text never carry over from one run to the next.
        ''' </summary>
        Public Sub ClearErrorItem() Implements Intfs.IInputError.ClearErrorItem
            _errorInfo = New InputErrorInfo
            Call MyForm.MyErrProvider.SetError(Me, "")
        End Sub

        Public Sub ControlClear() Implements Intfs.IControlClear.ControlClear
            ' Order: clear errors, raise ControlClearing, where Cancel stops everything after the
            ' error clear, write ClearText, restore the stored value, then raise ControlCleared.
            ' The restored value goes through the Text setter, so it is formatted, while ClearText
            ' is not.
            ClearErrorItem()

            Dim cancelCheck As New ControlClearingEventArgs
            RaiseEvent ControlClearing(Me, cancelCheck)

            If cancelCheck.Cancel Then Exit Sub

            'クリア処理
            If IsControlClear Then
                MyBase.Text = _clearText
            End If

            '値管理設定されている
            If IsControlValueManagement Then Call ControlValueRead()

            Dim saveClear As New ControlClearedEventArgs
            RaiseEvent ControlCleared(Me, saveClear)
        End Sub

        ''' <summary>
        ''' Call this after loading data, so that later UserModified checks compare against what is
        ''' shown now.
        ''' </summary>
        Sub UserModifiedReset() Implements Intfs.IUserModified.UserModifiedReset
            _modifiedValue = Me.Text
        End Sub

        Public Sub ControlSearchExcute() Implements Intfs.IControlSearch.ControlSearchExcute
            ' The wait cursor stays for the whole search. The Finally block resets it even on the
            ' early Exit Sub and Return paths and if a dialog throws.
            Cursor.Current = Cursors.WaitCursor

            Try

                '■カスタム検索の場合■
                If _controlSearchMode = ControlSearchModeList.UserSearch Then
                    ' UserSearch hands the whole search to the handler. ControlSearching and
                    ' ControlSearched are not raised in this mode, and nothing is written to Text.
                    Dim useEvent As New UserControlSearchEventArgs
                    RaiseEvent UserControlSearch(Me, useEvent)
                    Exit Sub

                End If

                'コントロール検索前イベント(独自にダイアログ処理に変更するならここで動作を書く)
                Dim cancelCheck As New ControlSearchingEventArgs
                ' Raised before every built-in mode. Its args also carry the dialog objects used
                ' by the *ForOrg modes below, so handlers can set those dialogs up here.
                RaiseEvent ControlSearching(Me, cancelCheck)


                '■イージー検索の場合■
                If _controlSearchMode = ControlSearchModeList.EasySearch Then
                    ' The window is disposed when the Using block ends, but _easySearchParams
                    ' lives on in this control and keeps the last result.
                    Using dialog As New EasySearchWindow
                        dialog.EsParams = _easySearchParams
                        dialog.ShowDialog(Me.FindForm)

                        '検索の場合はキャンセルでない場合に結果を上書く。(ただし、IsNoBlankオプションの場合は常に上書く)
                        If _easySearchParams.IsSearchCancel = False Then
                            ' Assigning through Me.Text applies AutoFormatSetText. ErrorCheck then
                            ' validates the new value and shows any error at once, and the result
                            ' does not stop ControlSearched from being raised.
                            Me.Text = _easySearchParams.ResultSelectValue.ToString()
                            Call ErrorCheck()

                            '全選択(フォーカス移動でない操作なので明示的に行う必要がある)
                            Me.SelectAll()
                        End If

                        Dim saveEnd As New ControlSearchedEventArgs(_easySearchParams)
                        RaiseEvent ControlSearched(Me, saveEnd)

                    End Using

                    Exit Sub
                End If


                '■カレンダー検索の場合■
                If _controlSearchMode = ControlSearchModeList.CalendarSearch Then
                    Using dialog As New CalendarWindow
                        Dim SeletedDate As New DateTime
                        ' If the current text parses as a date, the calendar opens on that date.
                        ' Otherwise InitDateToDate is left as the dialog sets it.
                        If DateTime.TryParse(Me.Text, SeletedDate) Then
                            dialog.InitDateToDate = SeletedDate
                        End If

                        dialog.ShowDialog(Me.FindForm)
                        If dialog.IsDateSelect = True Then
                            Me.Text = dialog.SelectDateToString

                            Call ErrorCheck()
                            '全選択(フォーカス移動でない操作なので明示的に行う必要がある)
                            Me.SelectAll()
                        End If

                        ' Even in calendar mode the event args wrap _easySearchParams. The chosen
                        ' date is found only in Text.
                        Dim saveEnd As New ControlSearchedEventArgs(_easySearchParams)
                        RaiseEvent ControlSearched(Me, saveEnd)

                    End Using

                    Exit Sub
                End If


                'ファイル／フォルダ選択ダイアログ
                Select Case _controlSearchMode

                    ' Each dialog helper is given the current Text and returns a string.
                    ' ExcuteSearchDialog treats an empty result as a cancelled search.
                    Case ControlSearchModeList.OpenFileSearchForCsv
                        Call ExcuteSearchDialog(SharedControl.ShowOpenFileDialogCsv(Me.Text))
                        Return
                    Case ControlSearchModeList.OpenFileSearchForTxt
                        Call ExcuteSearchDialog(SharedControl.ShowOpenFileDialogTxt(Me.Text))
                        Return
                    Case ControlSearchModeList.OpenFileSearchForAll
                        Call ExcuteSearchDialog(SharedControl.ShowOpenFileDialogAll(Me.Text))
                        Return
                    Case ControlSearchModeList.OpenFileSearchForOrg
                        ' The *ForOrg modes use the dialog object on the ControlSearchingEventArgs
                        ' raised above, so whatever a handler set there is what gets shown.
                        Call ExcuteSearchDialog(SharedControl.ShowOpenFileDialog(cancelCheck.OpenFileSearchDialog, Me.Text))
                        Return

                    Case ControlSearchModeList.SaveFileSearchForCsv
                        Call ExcuteSearchDialog(SharedControl.ShowSaveFileDialogCsv(Me.Text))
                        Return
                    Case ControlSearchModeList.SaveFileSearchForTxt
                        Call ExcuteSearchDialog(SharedControl.ShowSaveFileDialogTxt(Me.Text))
                        Return
                    Case ControlSearchModeList.SaveFileSearchForAll
                        Call ExcuteSearchDialog(SharedControl.ShowSaveFileDialogAll(Me.Text))
                        Return
                    Case ControlSearchModeList.SaveFileSearchForOrg
                        Call ExcuteSearchDialog(SharedControl.ShowSaveFileDialog(cancelCheck.SaveFileSearchDialog, Me.Text))
                        Return

                    Case ControlSearchModeList.FolderBrowserSearchForRaed
                        Call ExcuteSearchDialog(SharedControl.ShowFolderBrowserDialogRead(Me.Text))
                        Return
                    Case ControlSearchModeList.FolderBrowserSearchForWrite
                        Call ExcuteSearchDialog(SharedControl.ShowFolderBrowserDialogWrite(Me.Text))
                        Return
                    Case ControlSearchModeList.FolderBrowserSearchForOrg
                        Call ExcuteSearchDialog(SharedControl.ShowFolderBrowserDialog(cancelCheck.FolderBrowserSearchDialog, Me.Text))
                        Return
                End Select

            Finally
                Cursor.Current = Cursors.Default
            End Try


        End Sub

        ''' <summary>ダイアログを実行し、検索をコントロールに反映します</summary>
        ''' <param name="result">結果が格納されます。</param>
        Private Sub ExcuteSearchDialog(ByVal result As String)
            '検索が行われた場合にコントロールに選択パスを設定する。
            If result <> "" Then
                ' Only a non-empty result is written. The value passes through AutoFormatSetText
                ' and is then validated, and the select-all keeps the new text highlighted for
                ' retyping.
                Me.Text = result
                Call ErrorCheck()

                '全選択(フォーカス移動でない操作なので明示的に行う必要がある)
                Me.SelectAll()
            End If

            '検索が行われた場合／行われなかった場合に結果を反映する
            Dim saveEnd As New ControlSearchedEventArgs(_easySearchParams)
            ' Raised whether or not a path was chosen, so handlers run after every file or folder
            ' search.
            RaiseEvent ControlSearched(Me, saveEnd)
        End Sub

        ''' <summary>設定ファイルより値を読み込み表示を更新します</summary>
        Sub ControlValueRead() Implements Intfs.IControlValueManagement.ControlValueRead
            ' Nothing from the form means no value is stored, and the current text is kept. Any
            ' other value, including an empty string, replaces the text through the formatting
            ' setter.
            Dim val As String = MyForm.ControlValueRead(Me)
            If val IsNot Nothing Then
                Me.Text = val
            End If
        End Sub

        ''' <summary>設定ファイルに現在表示している内容を書き込みます</summary>
        Sub ControlValueWrite() Implements Intfs.IControlValueManagement.ControlValueWrite
            ' Stores the Text getter's output. ControlValueRead later passes that string back
            ' through the setter, so a saved value makes the round trip through both formatting
            ' functions.
            MyForm.ControlValueWrite(Me, Me.Text)
        End Sub

#End Region

#Region "■オーバーライドメソッド"

        'オートコンプリートを有効に設定している場合にEnterキーが押された時に実行されないバグを回避する
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            ' While AutoCompleteMode is active, Enter is passed on as a synthetic key press
            ' carrying ChrW(Keys.Enter), a carriage return. This lets the Enter handling in
            ' OnKeyPress run for this case as well.
            MyBase.OnKeyDown(e)

            If Me.AutoCompleteMode <> Windows.Forms.AutoCompleteMode.None AndAlso _
                e.KeyCode = Keys.Enter Then
                Me.OnKeyPress(New System.Windows.Forms.KeyPressEventArgs(ChrW(e.KeyCode)))
            End If
        End Sub

        ''' <summary>キー押し時の挙動</summary>
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            'MaxLengthと選択文字を考慮したキーチェックを行う
            If ZenneNo.Utility.SharedControl.MaxLengthSJisKeyPress(MyBase.Text, Me.MaxLength, Me.SelectedText, e, IsMaxLengthSJis) Then Exit Sub

            '【データ内容】数字や記号のみ許可する場合は、キーチェックを行う ※エラーチェック動作が設定されていない場合は、キーチェック動作は行わない(何も反応しない)
            If ErrorCheckKeyPress(e) Then
                ' ErrorCheckKeyPress may also rewrite e.KeyChar for auto-cast and still return
                ' False. In that case the converted character goes on to the rest of this method.
                e.Handled = True
                Exit Sub
            End If

            ' Only a plain Enter reaches this block. The wait action starts here, and the Finally
            ' block ends it on every exit, including the Exit Sub paths.
            If SharedControl.IsKeyPressEnterOnly(e) Then
                '場合に応じたEnter時の待機動作開始
                Call EnterKeyWaitActionStart()

                Try
                    '入力値制限が行われている場合の考慮を行ってシステム音が抑制されるようにしておく
                    If Me.Multiline = False Then e.Handled = True

                    '指定があればエラーチェックを行う
                    If (ErrorSetting.RunErrorCheck <> ControlErrorCheckMode.NoCheck AndAlso _
                         ErrorSetting.RunErrorCheck <> ControlErrorCheckMode.UserCallOnly) Then
                        ' Validation runs on Enter unless RunErrorCheck is NoCheck or
                        ' UserCallOnly. On failure focus stays here and the whole text is
                        ' selected, and KeyPressEnter and focus movement do not happen.
                        If ErrorCheck() = False Then
                            '全選択(フォーカス移動でない操作なので明示的に行う必要がある)
                            Me.SelectAll()
                            Exit Sub
                        End If
                    End If

                    '独自動作
                    Dim moveCheck As New KeyPressEnterEventArgs
                    ' Raised only after validation has passed or been skipped. Setting MoveCancel
                    ' stops only the move to the next control, not the default-button step below.
                    RaiseEvent KeyPressEnter(Me, moveCheck)

                    '移動設定されている
                    If _myControlSetting.IsMoveEnterKey = True Then
                        'ユーザーによりキャンセルされていない
                        If moveCheck.MoveCancel = False Then Me.FindForm.SelectNextControl(Me, True, True, True, True)

                        'デフォルトボタンがある場合は移動遷移する
                        Call SharedControl.EnterKeyMoveClick(Me.FindForm)

                        ' With IsMoveEnterKey set, the method returns before MyBase.OnKeyPress, so
                        ' the base KeyPress event never sees this Enter. SelectNextControl moves
                        ' forward among tab stops, including nested controls, and wraps around at
                        ' the end.
                        Exit Sub
                    End If

                Finally
                    '待機動作終了
                    Call EnterKeyWaitActionEnd()
                End Try

            End If

            ' Reached by ordinary keys and by Enter when focus movement is off. On a single-line
            ' box, Enter arrives here already marked Handled.
            MyBase.OnKeyPress(e)
        End Sub

        ''' <summary>更新時の整形を行う</summary>
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            ' Each helper writes MyBase.Text only when its result differs, and each such write
            ' raises OnTextChanged again. The chain then reruns on the new text until no helper
            ' changes anything. Byte truncation comes first, so a wide-form conversion that adds
            ' bytes is truncated again on the next pass.
            Call MaxLengthTextChanged()
            Call AutoCastTextChanged()

            Call ZipCodeTextChanged()

            MyBase.OnTextChanged(e)
        End Sub

        ''' <summary>フォーカス受け取り時の挙動</summary>
        Protected Overrides Sub OnEnter(e As EventArgs)
            ' AutoFormatEnter runs before the base Enter event, so Enter handlers already see the
            ' edit form and the widened edit MaxLength.
            Call AutoFormatEnter()

            If _isSelectAll Then Me.SelectAll()

            ' Read through the Text getter, so for the date and zip formats this holds
            ' AutoFormatGetText applied to the stripped edit form, not the raw digits.
            _textForEnterring = Me.Text
            Try

                MyBase.OnEnter(e)

            Finally
                ' Taken in a Finally block, so the snapshot is recorded even if an Enter handler
                ' throws.
                _textForEnterred = Me.Text
            End Try

        End Sub

        ''' <summary>フォーカス喪失時の挙動</summary>
        Protected Overrides Sub OnLeave(e As EventArgs)
            ' AutoFormatLeave reformats the text before the snapshot and the base Leave event.
            ' Both TextForLeaving and TextForLeaved therefore reflect the display form rather than
            ' the text as typed.
            Call AutoFormatLeave()
            _textForLeaving = Me.Text
            Try

                MyBase.OnLeave(e)

            Finally
                _textForLeaved = Me.Text
            End Try
        End Sub

#End Region

#Region "□プライベート関数"
#Region "各種守り"

        ''' <summary>MaxLenghtとByte文字列数が一致しなかった場合の対応を採る</summary>
        ''' <returns>MaxLenghtとByte文字列数が一致せず補正が行われた場合</returns>
        Private Function MaxLengthTextChanged() As Boolean
            '制約を行っていない場合
            If Not _isMaxLengthSJis Then Return False

            '上限を超えた場合
            If SharedString.GetByteCount(MyBase.Text) > MaxLength Then
                '基準となるコントロールのByteLengthに合わせて文字列を丸める
                Dim saveStart As Integer = Me.SelectionStart
                ' Example: with MaxLength 4, a text of 6 bytes is over the limit, and
                ' SharedString.ByteSubString cuts it to fit 4 bytes. The limit here is read
                ' through the MaxLength wrapper, which returns MyBase.MaxLength, so it follows any
                ' edit length set by AutoFormatEnter.
                MyBase.Text = SharedString.ByteSubString(MyBase.Text, MaxLength)

                '丸め込まれる前にカーソル位置が最大値よりも前だった場合はカーソル位置を可能な限り元に戻す
                '形に戻せず丸め込まれた場合は可能な限り丸め込まれた場所に戻す
                If 0 <= saveStart And saveStart <= MaxLength Then
                    Me.SelectionStart = saveStart
                Else
                    Me.SelectionStart = MaxLength
                End If

                Return True
            End If

            Return False

        End Function

        ''' <summary>"半角、大／小文字" エラーチェック制約時に半角／全角／小文字／大文字への自動変換を行う</summary>
        Private Sub AutoCastTextChanged()
            ' Runs on every text change, so the conversion also covers pasted text and text
            ' assigned in code, which never pass through the key filter.
            If _isAutoCast = False Then Exit Sub

            Dim castStr As String = MyBase.Text

            Select Case _errorCheckType
                ' Number and Numeric are listed with no conversion, and the date and path types
                ' fall outside the Select, so all of these leave the text unchanged.
                Case ErrorCheckTypeList.Number
                Case ErrorCheckTypeList.Numeric
                Case ErrorCheckTypeList.NarrowChar
                    castStr = StrConv(castStr, VbStrConv.Narrow)

                Case ErrorCheckTypeList.WideChar
                    castStr = StrConv(castStr, VbStrConv.Wide)

                Case ErrorCheckTypeList.LowerNarrowChar
                    ' Converts to narrow form first, then changes case. For example, a full-width
                    ' "Ａ" becomes "A" and then "a".
                    castStr = StrConv(StrConv(castStr, VbStrConv.Narrow), VbStrConv.Lowercase)

                Case ErrorCheckTypeList.UpperNarrowChar
                    castStr = StrConv(StrConv(castStr, VbStrConv.Narrow), VbStrConv.Uppercase)

            End Select
            '動作に差無し
            If MyBase.Text = castStr Then Exit Sub


            Dim saveStart As Integer = Me.SelectionStart

            MyBase.Text = castStr

            '丸め込まれる前にカーソル位置が最大値よりも前だった場合はカーソル位置を可能な限り元に戻す
            '形に戻せず丸め込まれた場合は可能な限り丸め込まれた場所に戻す
            If 0 <= saveStart And saveStart <= MaxLength Then
                Me.SelectionStart = saveStart
            Else
                Me.SelectionStart = MaxLength
            End If
        End Sub

        ''' <summary>郵便番号モードでの入力正規化処理</summary>
        Private Sub ZipCodeTextChanged()
            If _isAutoFormat <> AutoFormatList.ZipCode Then Exit Sub

            Dim changeStr As String = MyBase.Text

            ' An eight-character text with no hyphen in position 4 loses its last character:
            ' "12345678" becomes "1234567", while "123-4567" is kept. This pairs with the zip edit
            ' length of 8 from GetEditMaxLength, which leaves room for the hyphenated form.
            If Len(changeStr) = 8 And Mid(changeStr, 4, 1) <> "-" Then
                changeStr = Mid(changeStr, 1, 7)
            End If

            '動作に差無し
            If MyBase.Text = changeStr Then Exit Sub


            Dim saveStart As Integer = Me.SelectionStart

            MyBase.Text = changeStr

            '丸め込まれる前にカーソル位置が最大値よりも前だった場合はカーソル位置を可能な限り元に戻す
            '形に戻せず丸め込まれた場合は可能な限り丸め込まれた場所に戻す
            If 0 <= saveStart And saveStart <= MaxLength Then
                Me.SelectionStart = saveStart
            Else
                Me.SelectionStart = MaxLength
            End If
        End Sub

#End Region


#Region "エラー関連"

        ''' <summary>キー入力エラーチェック時に使用する関数</summary>
        ''' <returns>処理後にメソッド内処理を停止する場合True</returns>
        Private Function ErrorCheckKeyPress(ByVal e As KeyPressEventArgs) As Boolean

            ' With no check type set, every key is allowed. True from this function means
            ' OnKeyPress marks the key Handled and drops it.
            If _errorCheckType = ErrorCheckTypeList.None Then Return False

            'バックスペースなどは無視
            If SharedControl.IsKeyPressSystemKey(e) Then Return False


            ' Only the single typed character is examined. Pasted or assigned text is not filtered
            ' here and is caught later by MyErrorCheck.
            Dim beforeKey As String = e.KeyChar.ToString


            Select Case _errorCheckType

                Case ErrorCheckTypeList.Number
                    If IsNumber(beforeKey) = False Then Return True

                Case ErrorCheckTypeList.Numeric
                    ' Accepts a digit, a "-" when minus is allowed, or a "." when decimals are
                    ' allowed. The position and number of "-" or "." are not checked at this
                    ' stage.
                    If Regex.IsMatch(beforeKey, "^[0-9]$") Then
                        'NOP
                    ElseIf _isNumericMinus AndAlso beforeKey = "-" Then
                        'NOP
                    ElseIf _maxNumericSyosu > 0 AndAlso beforeKey = "." Then
                        'NOP
                    Else
                        Return True
                    End If

                Case ErrorCheckTypeList.NarrowChar
                    Dim castAfterKey As String = beforeKey
                    If _isAutoCast = True Then
                        ' With auto-cast on, the character is converted before the test, so a
                        ' full-width key passes and e.KeyChar is replaced with its half-width
                        ' form. Without auto-cast the same key is rejected.
                        castAfterKey = StrConv(beforeKey, VbStrConv.Narrow)
                    End If

                    If IsNarrowChar(castAfterKey) = False Then Return True

                    If beforeKey <> castAfterKey Then
                        e.KeyChar = Char.Parse(castAfterKey)
                    End If

                Case ErrorCheckTypeList.WideChar
                    Dim castAfterKey As String = beforeKey
                    If _isAutoCast = True Then
                        ' The mirror of NarrowChar: with auto-cast on, half-width keys are
                        ' accepted and replaced with their full-width forms.
                        castAfterKey = StrConv(beforeKey, VbStrConv.Wide)
                    End If

                    If IsWideChar(castAfterKey) = False Then Return True

                    If beforeKey <> castAfterKey Then
                        e.KeyChar = Char.Parse(castAfterKey)
                    End If

                Case ErrorCheckTypeList.LowerNarrowChar
                    Dim castAfterKey As String = beforeKey
                    If _isAutoCast = True Then
                        castAfterKey = StrConv(StrConv(beforeKey, VbStrConv.Narrow), VbStrConv.Lowercase)
                    End If

                    ' Uses Or, so both tests always run. The key is rejected when it is either not
                    ' narrow or not lowercase.
                    If IsNarrowChar(castAfterKey) = False Or IsLowerChar(castAfterKey) = False Then Return True

                    If beforeKey <> castAfterKey Then
                        e.KeyChar = Char.Parse(castAfterKey)
                    End If

                Case ErrorCheckTypeList.UpperNarrowChar
                    Dim castAfterKey As String = beforeKey
                    If _isAutoCast = True Then
                        castAfterKey = StrConv(StrConv(beforeKey, VbStrConv.Narrow), VbStrConv.Uppercase)
                    End If

                    If IsNarrowChar(castAfterKey) = False Or IsUpperChar(castAfterKey) = False Then Return True

                    If beforeKey <> castAfterKey Then
                        e.KeyChar = Char.Parse(castAfterKey)
                    End If

                Case ErrorCheckTypeList.DateYYYYMMDD _
            , ErrorCheckTypeList.DateYYYYMM _
            , ErrorCheckTypeList.DateYYMMDD _
            , ErrorCheckTypeList.DateMMDD

                    Dim dateGigCharReplace As String = beforeKey.Replace("/", "")

                    ' The date types accept only digit keys. A "/" is rejected like any other
                    ' non-digit, so slashes can come only from formatting or from assigned text.
                    If IsNumber(beforeKey) = False Then Return True

            End Select


            ' False means the key, possibly rewritten, goes on to the Enter handling and the base
            ' handler.
            Return False
        End Function

        ''' <summary>各エラーチェック関数の実体(チェック種別毎に実行します)</summary>
        ''' <returns>整合性がない場合False(エラーチェックで例外発生)</returns>
        Private Function MyErrorCheck() As Boolean

            Dim errMsg As String

            ' Validates the Text getter's value, so the formatted modes are checked on
            ' AutoFormatGetText's output. For the Numeric format, for example, commas are already
            ' removed.
            Dim checkTarget As String = Me.Text

            '■■基本チェック■■
            If _isMustInput = True AndAlso checkTarget.Length = 0 Then
                ' The must-input check runs first. An empty value that is not required returns
                ' True without any type, range or length check.
                Call SetErrorItem(MyForm.MyErrMessage.ErrMsgMustInput)
                Return False

            ElseIf checkTarget.Length = 0 Then
                Return True

            End If

            '■■タイプ別チェック■■
            Select Case _errorCheckType

                    '■■数字■■
                Case ErrorCheckTypeList.Number
                    If _isAutoFormat = AutoFormatList.ZipCode Then checkTarget = SharedFormat.ZipUnF(checkTarget) 'かな書式なら実際にはハイフンがあるので判定前に外す

                    If IsNumber(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgNumberOnly)
                        Return False
                    End If

                    '■■数字(Numeric)■■
                Case ErrorCheckTypeList.Numeric
                    ' The template's $param1$, $param2$ and $param3$ are filled with the integer
                    ' digit limit, the decimal digit limit, and the word for whether minus is
                    ' allowed or not.
                    If SharedCheck.IsNumeric(checkTarget, _isNumericMinus, _maxNumericSeisu, _maxNumericSyosu) = False Then
                        errMsg = MyForm.MyErrMessage.ErrMsgNumericOnly
                        errMsg = errMsg.Replace("$param1$", _maxNumericSeisu.ToString)
                        errMsg = errMsg.Replace("$param2$", _maxNumericSyosu.ToString)

                        If _isNumericMinus Then
                            errMsg = errMsg.Replace("$param3$", "入力可能")
                        Else
                            errMsg = errMsg.Replace("$param3$", "入力不可")
                        End If

                        Call SetErrorItem(errMsg)
                        Return False
                    End If

                    '■■半角■■
                Case ErrorCheckTypeList.NarrowChar
                    If IsNarrowChar(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgNarrowCharOnly)
                        Return False
                    End If

                    '■■全角■■
                Case ErrorCheckTypeList.WideChar
                    If IsWideChar(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgWideCharOnly)
                        Return False
                    End If

                    '■■半角小文字■■
                Case ErrorCheckTypeList.LowerNarrowChar
                    If IsNarrowChar(checkTarget) = False Or IsLowerChar(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgLowerNarrowCharOnly)
                        Return False
                    End If

                    '■■半角大文字■■
                Case ErrorCheckTypeList.UpperNarrowChar
                    If IsNarrowChar(checkTarget) = False Or IsUpperChar(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgUpperNarrowCharOnly)
                        Return False
                    End If

                    '■■日付■■
                Case ErrorCheckTypeList.DateYYYYMMDD
                    If IsLongDateF(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgNoDateYYYYMMDD)
                        Return False
                    End If

                Case ErrorCheckTypeList.DateYYYYMM
                    If IsShortDateF(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgNoDateYYYYMM)
                        Return False
                    End If

                Case ErrorCheckTypeList.DateYYMMDD
                    ' Checks shape only. The month must be 01 to 12 and the day 01 to 31, with no
                    ' per-month limit, so "24/02/31" passes. The year can be any two digits.
                    If Regex.IsMatch(checkTarget, "^[0-9][0-9]/(0[1-9]|10|11|12)/(31|[123]0|[012][1-9])$") = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgNoDateYYMMDD)
                        Return False
                    End If

                Case ErrorCheckTypeList.DateMMDD
                    ' Same day and month pattern without a year, so "02/30" passes. Both this
                    ' pattern and the YY/MM/DD one require the slashes to be present.
                    If Regex.IsMatch(checkTarget, "^(0[1-9]|10|11|12)/(31|[123]0|[012][1-9])$") = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgNoDateMMDD)
                        Return False
                    End If

                Case ErrorCheckTypeList.FilePath
                    If IsFilePath(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgFileExists)
                        Return False
                    End If

                Case ErrorCheckTypeList.SaveFilePath
                    ' SaveFilePath and DirectoryPath both report the ErrMsgDirExists message.
                    If IsDirectoryPathWithFile(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgDirExists)
                        Return False
                    End If

                Case ErrorCheckTypeList.DirectoryPath
                    If IsDirectoryPath(checkTarget) = False Then
                        Call SetErrorItem(MyForm.MyErrMessage.ErrMsgDirExists)
                        Return False
                    End If
            End Select

            '■■範囲チェック■■
            If RangeErrorCheck(checkTarget) = False Then
                ' Picks the wording for the message according to RangeCheckType: "以上" for at or
                ' above, "より上" for above, "以下" for at or below, and "未満" for below.
                Dim Min As String = ""
                Dim Max As String = ""
                Select Case _rangeCheckType
                    Case RangeCheckTypeList.OverToUnder
                        Min = "以上"
                        Max = "以下"
                    Case RangeCheckTypeList.OverToDown
                        Min = "以上"
                        Max = "未満"
                    Case RangeCheckTypeList.UpToUnder
                        Min = "より上"
                        Max = "以下"
                    Case RangeCheckTypeList.UpToDown
                        Min = "より上"
                        Max = "未満"
                End Select

                errMsg = ""

                ' With both bounds set, the two-sided template takes four values. With one bound,
                ' the one-sided template takes that bound and its word. Example: min "10" with
                ' OverToDown fills $param1$ with "10" and $param2$ with "以上".
                If _rangeMinValue.Length <> 0 AndAlso _rangeMaxValue.Length <> 0 Then
                    errMsg = MyForm.MyErrMessage.ErrMsgRangeW
                    errMsg = errMsg.Replace("$param1$", _rangeMinValue)
                    errMsg = errMsg.Replace("$param2$", Min)
                    errMsg = errMsg.Replace("$param3$", _rangeMaxValue)
                    errMsg = errMsg.Replace("$param4$", Max)


                ElseIf _rangeMinValue.Length <> 0 AndAlso _rangeMaxValue.Length = 0 Then
                    errMsg = MyForm.MyErrMessage.ErrMsgRangeS
                    errMsg = errMsg.Replace("$param1$", _rangeMinValue)
                    errMsg = errMsg.Replace("$param2$", Min)

                ElseIf _rangeMinValue.Length = 0 AndAlso _rangeMaxValue.Length <> 0 Then
                    errMsg = MyForm.MyErrMessage.ErrMsgRangeS
                    errMsg = errMsg.Replace("$param1$", _rangeMaxValue)
                    errMsg = errMsg.Replace("$param2$", Max)

                End If

                Call SetErrorItem(errMsg)
                Return False
            End If

            '■■最小入力チェック■■
            If Me.MinLength > 0 Then

                Dim errMsg2 As String = ""
                Dim errMsg3 As String = ""
                Dim inputLength As Integer = checkTarget.Length
                Dim editMaxLength As Integer = GetEditMaxLength()


                ' In byte mode the measured length is the byte count, and " Byte" is appended to
                ' every length shown in the message.
                If Me.IsMaxLengthSJis = True Then
                    Dim byteCount As Integer = SharedString.GetByteCount(checkTarget)

                    inputLength = byteCount
                    errMsg3 = " Byte"
                End If

                ' Fails when the text is shorter than MinLength or longer than the edit length.
                ' Example: Numeric format with MinLength 3, Seisu 5, Syosu 0 and no minus gives an
                ' edit length of 5. Then "12" fails, and the two-value template shows 3 and 5. The
                ' single-value template is used only when the two limits are equal.
                If Me.MinLength > inputLength OrElse inputLength > editMaxLength Then

                    If Me.MinLength = editMaxLength Then
                        errMsg2 = MyForm.MyErrMessage.ErrMsgLengthRangeS
                        errMsg2 = errMsg2.Replace("$param1$", Me.MinLength.ToString() & errMsg3)
                    Else
                        errMsg2 = MyForm.MyErrMessage.ErrMsgLengthRangeW
                        errMsg2 = errMsg2.Replace("$param1$", Me.MinLength.ToString() & errMsg3)
                        errMsg2 = errMsg2.Replace("$param2$", editMaxLength.ToString() & errMsg3)
                    End If


                    Call SetErrorItem(errMsg2)
                    Return False
                End If
            End If


            '■■クロス範囲チェック■■
            If Me.ControlRangeCheckTarget IsNot Nothing AndAlso _
                Me.ControlRangeCheckTarget.Text.Length > 0 AndAlso checkTarget.Length > 0 Then

                ' The target acts as a lower bound for this control: the check fails when the
                ' target's value is strictly greater, and equal values pass.
                Dim errCheck As Boolean = False

                '比較対象とされているIsNumericの場合は判定の前に数値化する(Parse出来なければエラーとはしない)
                If Me.ErrorCheckType = ErrorCheckTypeList.Numeric Then
                    Dim basValue As Decimal = 0
                    Dim chkValue As Decimal = 0

                    ' Uses both controls' Text getters. If either value fails to parse as Decimal,
                    ' no error is raised.
                    If Decimal.TryParse(Me.ControlRangeCheckTarget.Text, basValue) AndAlso _
                        Decimal.TryParse(checkTarget, chkValue) Then

                        If basValue > chkValue Then errCheck = True
                    End If

                Else
                    '文字列比較
                    If Me.ControlRangeCheckTarget.Text > checkTarget Then errCheck = True

                End If


                If errCheck Then
                    errMsg = ""

                    errMsg = MyForm.MyErrMessage.ErrMsgControlRange
                    ' The message names the target first and this control second, using each
                    ' control's ViewItemName.
                    errMsg = errMsg.Replace("$param1$", Me.ControlRangeCheckTarget.ControlSetting.ViewItemName)
                    errMsg = errMsg.Replace("$param2$", Me.ControlSetting.ViewItemName)

                    Call SetErrorItem(errMsg)

                    Return False

                End If
            End If


            Return True

        End Function

        ''' <summary>入力された内容が範囲内にない場合falseを返します</summary>
        Private Function RangeErrorCheck(ByVal src As String) As Boolean

            ' With no bounds set, every value is in range, whatever the check type.
            If _rangeMinValue.Length = 0 AndAlso _rangeMaxValue.Length = 0 Then Return True


            '数値比較の場合
            If _errorCheckType = ErrorCheckTypeList.Numeric Then

                Dim minSrc As Decimal = 0
                Dim maxSrc As Decimal = 0
                ' Decimal.Parse throws on text it cannot parse, and that includes a bound that is
                ' not numeric. For the input itself, MyErrorCheck calls this method only after the
                ' Numeric type check has accepted the value.
                If _rangeMinValue.Length <> 0 Then minSrc = Decimal.Parse(_rangeMinValue)
                If _rangeMaxValue.Length <> 0 Then maxSrc = Decimal.Parse(_rangeMaxValue)
                Dim chkSrc As Decimal = Decimal.Parse(src)

                ' Example with min 10 and max 20: OverToUnder accepts both 10 and 20, OverToDown
                ' accepts 10 but rejects 20, UpToUnder rejects 10 but accepts 20, and UpToDown
                ' accepts only values strictly between the two.
                If _rangeMinValue.Length <> 0 AndAlso _rangeMaxValue.Length <> 0 Then
                    Select Case _rangeCheckType
                        Case RangeCheckTypeList.OverToUnder
                            If minSrc <= chkSrc And chkSrc <= maxSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.OverToDown
                            If minSrc <= chkSrc And chkSrc < maxSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.UpToUnder
                            If minSrc < chkSrc And chkSrc <= maxSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.UpToDown
                            If minSrc < chkSrc And chkSrc < maxSrc Then
                            Else
                                Return False
                            End If
                    End Select

                ElseIf _rangeMinValue.Length <> 0 AndAlso _rangeMaxValue.Length = 0 Then
                    ' With only a minimum set, only the lower half of the type matters. OverTo*
                    ' types use "greater than or equal", and UpTo* types use "greater than".
                    Select Case _rangeCheckType
                        Case RangeCheckTypeList.OverToUnder, RangeCheckTypeList.OverToDown
                            If minSrc <= chkSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.UpToUnder, RangeCheckTypeList.UpToDown
                            If minSrc < chkSrc Then
                            Else
                                Return False
                            End If
                    End Select

                ElseIf _rangeMinValue.Length = 0 AndAlso _rangeMaxValue.Length <> 0 Then
                    Select Case _rangeCheckType
                        Case RangeCheckTypeList.OverToUnder, RangeCheckTypeList.UpToUnder
                            If chkSrc <= maxSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.OverToDown, RangeCheckTypeList.UpToDown
                            If chkSrc < maxSrc Then
                            Else
                                Return False
                            End If
                    End Select

                End If

                '数値比較でない場合
            Else
                ' Non-Numeric types compare text character by character with VB's relational
                ' operators, so "9" counts as greater than "10". Use equal-width values, such as
                ' zero-padded numbers or dates, when order matters.
                Dim minSrc As String = _rangeMinValue
                Dim maxSrc As String = _rangeMaxValue
                Dim chkSrc As String = src

                If _rangeMinValue.Length <> 0 AndAlso _rangeMaxValue.Length <> 0 Then
                    Select Case _rangeCheckType
                        Case RangeCheckTypeList.OverToUnder
                            If minSrc <= chkSrc And chkSrc <= maxSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.OverToDown
                            If minSrc <= chkSrc And chkSrc < maxSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.UpToUnder
                            If minSrc < chkSrc And chkSrc <= maxSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.UpToDown
                            If minSrc < chkSrc And chkSrc < maxSrc Then
                            Else
                                Return False
                            End If
                    End Select

                ElseIf _rangeMinValue.Length <> 0 AndAlso _rangeMaxValue.Length = 0 Then
                    Select Case _rangeCheckType
                        Case RangeCheckTypeList.OverToUnder, RangeCheckTypeList.OverToDown
                            If minSrc <= chkSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.UpToUnder, RangeCheckTypeList.UpToDown
                            If minSrc < chkSrc Then
                            Else
                                Return False
                            End If
                    End Select

                ElseIf _rangeMinValue.Length = 0 AndAlso _rangeMaxValue.Length <> 0 Then
                    Select Case _rangeCheckType
                        Case RangeCheckTypeList.OverToUnder, RangeCheckTypeList.UpToUnder
                            If chkSrc <= maxSrc Then
                            Else
                                Return False
                            End If
                        Case RangeCheckTypeList.OverToDown, RangeCheckTypeList.UpToDown
                            If chkSrc < maxSrc Then
                            Else
                                Return False
                            End If
                    End Select
                End If
            End If


            Return True
        End Function
#End Region

#Region "自動フォーマット関連"
        ''' <summary>設定されたフォーマット情報を反映する</summary>
        Private Function AutoFormatGetText() As String
            'フォーマット設定がない
            If IsAutoFormat = AutoFormatList.None Then Return MyBase.Text

            Select Case IsAutoFormat

                Case AutoFormatList.PadZero
                    If IsNumber(MyBase.Text) = False Then Return MyBase.Text

                    ' Pads digits to MyBase.MaxLength with zeros, so MaxLength 5 and "42" gives
                    ' "00042". Text that is not all digits is returned unchanged.
                    Return MyBase.Text.PadLeft(MyBase.MaxLength, "0"c)

                Case AutoFormatList.Numeric
                    ' Strips the group separators, so "1,234.50" reads back as "1234.50".
                    Return MyBase.Text.Replace(",", "")

                Case AutoFormatList.ZipCode
                    Return SharedFormat.ZipF(MyBase.Text)

                Case AutoFormatList.DateYYYYMMDD
                    Dim setDate As String = MyBase.Text

                    '読み込んだ内容がスラッシュを外した日付の書式に適合している and 設定がショートカット入力対応
                    If setDate.Length = 2 OrElse setDate.Length = 4 Then
                        ' If today is yyyyMMdd, two typed digits keep the first six characters of
                        ' today (the year and month) and add the day. Four typed digits keep the
                        ' four-digit year and add the month and day. The same completion is
                        ' applied in AutoFormatLeave.
                        If IsShortCutInput Then
                            '現在の日付(スラッシュは無い)と先頭から差分をとった常態を作成
                            setDate = Now.ToString("yyyyMMdd").Substring(0, 8 - setDate.Length) & setDate
                        End If
                    End If

                    Return SharedFormat.DateYmdF(setDate)

                Case AutoFormatList.DateYYYYMM
                    Dim setDate As String = MyBase.Text

                    ' Two typed digits are taken as the month of the current year.
                    If setDate.Length = 2 AndAlso IsShortCutInput Then
                        '現在の年
                        setDate = Now.ToString("yyyy") & setDate
                    End If

                    Return SharedFormat.DateYmF(setDate)


                Case AutoFormatList.DateYYMMDD
                    Dim setDate As String = MyBase.Text

                    '読み込んだ内容がスラッシュを外した日付の書式に適合している and 設定がショートカット入力対応
                    If setDate.Length = 2 OrElse setDate.Length = 4 Then
                        ' Same idea on the six-character yyMMdd form: two digits keep the first
                        ' four characters of today, and four digits keep the first two.
                        If IsShortCutInput Then
                            '現在の日付(スラッシュは無い)と先頭から差分をとった常態を作成
                            setDate = Now.ToString("yyMMdd").Substring(0, 6 - setDate.Length) & setDate
                        End If
                    End If


                    Return SharedFormat.OriginalF(setDate, "@@/@@/@@")

                Case AutoFormatList.DateMMDD
                    Dim setDate As String = MyBase.Text


                    ' Two typed digits are taken as a day in the current month.
                    If setDate.Length = 2 AndAlso IsShortCutInput Then
                        '現在の月(スラッシュは無い)とを作成
                        setDate = Now.ToString("MM") & setDate
                    End If

                    Return SharedFormat.OriginalF(setDate, "@@/@@")

                Case AutoFormatList.UserFormat
                    ' The result is whatever TextValue holds after the handlers have run.
                    Dim arg As New UserFormatGetTextEventArgs(MyBase.Text)
                    RaiseEvent UserFormatGetText(Me, arg)

                    Return arg.TextValue


            End Select

            '先に定義されていないものが設定されている
            Return MyBase.Text

        End Function

        ''' <summary>設定されたフォーマット情報を反映する</summary>
        Private Function AutoFormatSetText(ByVal value As String) As String
            ' Nothing becomes an empty string, so the formatting helpers below never receive
            ' Nothing.
            If value Is Nothing Then value = ""

            'フォーマット設定がない
            If IsAutoFormat = AutoFormatList.None Then Return value

            Select Case IsAutoFormat

                Case AutoFormatList.PadZero
                    If IsNumber(value) = False Then Return value

                    ' Padding is applied on assignment as well as on read, so assigned digits are
                    ' stored in their padded form.
                    Return value.PadLeft(MyBase.MaxLength, "0"c)

                Case AutoFormatList.Numeric
                    Dim outFormat As String

                    '入力可能桁数を取得
                    Dim checkMaxLength As Integer = MaxLength
                    ' The integer digit limit is MaxNumericSeisu, or MaxLength when that is 0.
                    ' Minus is always allowed here, whatever IsNumericMinus says. Input that fails
                    ' this check is stored unformatted.
                    If MaxNumericSeisu <> 0 Then checkMaxLength = MaxNumericSeisu

                    '数字の書式があっていない場合はそのままを戻す
                    If SharedCheck.IsNumeric(value, True, checkMaxLength, MaxNumericSyosu) = False Then Return value

                    '書式の作成
                    outFormat = "#,##0"
                    If MaxNumericSyosu > 0 Then
                        outFormat &= "." & "".PadLeft(MaxNumericSyosu, "0"c)
                    End If
                    ' Adds group separators and exactly MaxNumericSyosu decimals. With Syosu 2,
                    ' "1234.5" becomes "1,234.50". Parsing and formatting follow the current
                    ' culture.
                    Return Convert.ToDecimal(value).ToString(outFormat)

                Case AutoFormatList.ZipCode
                    ' If this control is the form's active control, matched by Name, the
                    ' unformatted edit form is stored. Otherwise, and also when there is no form,
                    ' the display form is stored.
                    If Me.FindForm() IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl.Name = Me.Name Then
                        Return SharedFormat.ZipUnF(value)
                    Else
                        Return SharedFormat.ZipF(value)
                    End If


                Case AutoFormatList.DateYYYYMMDD
                    If Me.FindForm() IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl.Name = Me.Name Then
                        Return SharedFormat.DateYmdUnF(value)
                    Else
                        Return SharedFormat.DateYmdF(value)
                    End If


                Case AutoFormatList.DateYYYYMM
                    If Me.FindForm() IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl.Name = Me.Name Then
                        Return SharedFormat.DateYmUnF(value)
                    Else
                        Return SharedFormat.DateYmF(value)
                    End If

                Case AutoFormatList.DateYYMMDD
                    If Me.FindForm() IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl.Name = Me.Name Then
                        ' While focused, the date is stored without slashes, matching what
                        ' AutoFormatEnter leaves for editing.
                        Return value.Replace("/", "")
                    Else
                        Return SharedFormat.OriginalF(value, "@@/@@/@@")
                    End If

                Case AutoFormatList.DateMMDD
                    If Me.FindForm() IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl.Name = Me.Name Then
                        Return value.Replace("/", "")
                    Else
                        Return SharedFormat.OriginalF(value, "@@/@@")
                    End If

                Case AutoFormatList.UserFormat

                    ' Conversion has two stages. First UserFormatEnter or UserFormatLeave converts
                    ' the value according to focus, then UserFormatSetText receives that result
                    ' with the focus flag and decides the final value.
                    Dim formattedValue As String = ""
                    Dim isFocused As Boolean = False
                    If Me.FindForm() IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl IsNot Nothing AndAlso _
                        Me.FindForm.ActiveControl.Name = Me.Name Then
                        'フォーカスがある

                        Dim arg As New UserFormatEnterEventArgs(value)
                        RaiseEvent UserFormatEnter(Me, arg)

                        formattedValue = arg.TextValue
                        isFocused = True

                    Else
                        'フォーカスがない
                        Dim arg As New UserFormatLeaveEventArgs(value)
                        RaiseEvent UserFormatLeave(Me, arg)

                        formattedValue = arg.TextValue
                        isFocused = False

                    End If

                    ' A UserFormatSetText handler that does not change TextValue leaves the value
                    ' from the first stage in place.
                    Dim arg2 As New UserFormatSetTextEventArgs(formattedValue, isFocused)
                    RaiseEvent UserFormatSetText(Me, arg2)

                    Return arg2.TextValue

            End Select

            '先に定義されていないものが設定されている
            Return value

        End Function

        ''' <summary>メイン画面でフォーカスを取得した場合などに発生する動作</summary>
        Private Sub AutoFormatEnter()

            '日付や数字の書式を除いた内容が設定されている
            Dim enterValue As String = GetAutoFormatEnterValue()

            ' Assigns only when the stripped value differs, so an unchanged text raises no extra
            ' TextChanged.
            If MyBase.Text <> enterValue Then MyBase.Text = enterValue


            '入力時に日付の書式が消えているため、編集入力可能最大バイトも最大限に近く設定するように変更する
            Dim newMaxLength As Integer = GetEditMaxLength()

            ' Changes MyBase.MaxLength to the edit length for the current format. For example,
            ' DateYYYYMMDD drops from a 10-character yyyy/MM/dd display to 8 digits while editing.
            If newMaxLength <> Me.MaxLength Then MyBase.MaxLength = newMaxLength
        End Sub

        ''' <summary>メイン画面でフォーカスを失った場合などに発生する動作</summary>
        Private Sub AutoFormatLeave()
            If IsAutoFormat = AutoFormatList.None Then Exit Sub

            Select Case IsAutoFormat

                ' Pads to the current MyBase.MaxLength. GetEditMaxLength leaves that value
                ' unchanged for PadZero, so the width is the configured length.
                Case AutoFormatList.PadZero
                    If IsNumber(MyBase.Text) = False Then Exit Sub

                    MyBase.Text = MyBase.Text.PadLeft(MyBase.MaxLength, "0"c)

                Case AutoFormatList.Numeric
                    '数値の可能性があるものは最大値まで入力出来ないと書式の確認が正しく行えないので広めに取って書式の確認や値の正常化を行う
                    MyBase.MaxLength = 1000

                    '入力可能桁数を取得
                    Dim checkMaxLength As Integer = MaxLength
                    ' MaxLength has just been set to 1000, so a MaxNumericSeisu of 0 lets up to
                    ' 1000 integer digits through the format check.
                    If MaxNumericSeisu <> 0 Then checkMaxLength = MaxNumericSeisu


                    '数字の書式があっていない場合はそのままを戻す
                    If SharedCheck.IsNumeric(MyBase.Text, True, checkMaxLength, MaxNumericSyosu) = False Then Exit Sub

                    '書式の作成
                    Dim outFormat As String = "#,##0"
                    If MaxNumericSyosu > 0 Then
                        outFormat &= "." & "".PadLeft(MaxNumericSyosu, "0"c)
                    End If

                    ' Example: with Syosu 1, "-1234.5" becomes "-1,234.5". Text that failed the
                    ' check above is left exactly as typed.
                    MyBase.Text = Convert.ToDecimal(MyBase.Text).ToString(outFormat)


                    '入力時に日付の書式が消えているため、表示書式を考慮した入力可能最大バイトに変更する
                Case AutoFormatList.ZipCode
                    ' 8 is the length of the hyphenated display form "123-4567".
                    MyBase.MaxLength = 8
                    MyBase.Text = SharedFormat.ZipF(MyBase.Text)

                    '入力時に日付の書式が消えているため、表示書式を考慮した入力可能最大バイトに変更する
                Case AutoFormatList.DateYYYYMMDD
                    ' 10 is the length of yyyy/MM/dd. The shortcut completion below mirrors
                    ' AutoFormatGetText.
                    MyBase.MaxLength = 10

                    Dim setDate As String = MyBase.Text

                    '読み込んだ内容がスラッシュを外した日付の書式に適合している and 設定がショートカット入力対応
                    If setDate.Length = 2 OrElse setDate.Length = 4 Then
                        If IsShortCutInput Then
                            '現在の日付(スラッシュは無い)と先頭から差分をとった常態を作成
                            setDate = Now.ToString("yyyyMMdd").Substring(0, 8 - setDate.Length) & setDate
                        End If

                    End If

                    MyBase.Text = SharedFormat.DateYmdF(setDate)

                Case AutoFormatList.DateYYYYMM
                    ' 7 is the length of yyyy/MM.
                    MyBase.MaxLength = 7

                    Dim setDate As String = MyBase.Text

                    If setDate.Length = 2 AndAlso IsShortCutInput Then
                        '現在の年
                        setDate = Now.ToString("yyyy") & setDate
                    End If

                    MyBase.Text = SharedFormat.DateYmF(setDate)

                Case AutoFormatList.DateYYMMDD
                    ' 8 is the length of yy/MM/dd.
                    MyBase.MaxLength = 8

                    Dim setDate As String = MyBase.Text

                    '読み込んだ内容がスラッシュを外した日付の書式に適合している and 設定がショートカット入力対応
                    If setDate.Length = 2 OrElse setDate.Length = 4 Then
                        If IsShortCutInput Then
                            '現在の日付(スラッシュは無い)と先頭から差分をとった常態を作成
                            setDate = Now.ToString("yyMMdd").Substring(0, 6 - setDate.Length) & setDate
                        End If

                    End If

                    MyBase.Text = SharedFormat.OriginalF(setDate, "@@/@@/@@")

                Case AutoFormatList.DateMMDD
                    ' 5 is the length of MM/dd.
                    MyBase.MaxLength = 5

                    Dim setDate As String = MyBase.Text

                    If setDate.Length = 2 AndAlso IsShortCutInput Then
                        '現在の月(スラッシュは無い)とを作成
                        setDate = Now.ToString("MM") & setDate
                    End If

                    MyBase.Text = SharedFormat.OriginalF(setDate, "@@/@@")

                Case AutoFormatList.UserFormat
                    '書式の設定以前で文字長の制約を行わないように大きめの値を設定する
                    MyBase.MaxLength = 32767

                    ' Only UserFormatLeave runs here. UserFormatSetText is raised when Text is
                    ' assigned, not when focus leaves.
                    Dim arg As New UserFormatLeaveEventArgs(MyBase.Text)
                    RaiseEvent UserFormatLeave(Me, arg)

                    MyBase.Text = arg.TextValue

            End Select
        End Sub

        Private Function GetAutoFormatEnterValue() As String
            'フォーマット設定がない
            If IsAutoFormat = AutoFormatList.None Then Return MyBase.Text

            Select Case IsAutoFormat

                Case AutoFormatList.PadZero
                    If IsNumber(MyBase.Text) = False Then Return MyBase.Text
                    ' A text of one character or less, or text that is not all digits, is returned
                    ' as it is.
                    If MyBase.Text.Length <= 1 Then Return MyBase.Text


                    ' Strips leading zeros but always keeps the last character, so "00042" becomes
                    ' "42" and "00000" becomes "0".
                    Return MyBase.Text.Substring(0, MyBase.Text.Length - 1).TrimStart(New Char() {"0"c}) & MyBase.Text.Substring(MyBase.Text.Length - 1)


                Case AutoFormatList.Numeric
                    Return MyBase.Text.Replace(",", "")

                Case AutoFormatList.ZipCode
                    Return SharedFormat.ZipUnF(MyBase.Text)

                Case AutoFormatList.DateYYYYMMDD
                    Return SharedFormat.DateYmdUnF(MyBase.Text)

                Case AutoFormatList.DateYYYYMM
                    Return SharedFormat.DateYmUnF(MyBase.Text)

                Case AutoFormatList.DateYYMMDD
                    Return MyBase.Text.Replace("/", "")

                Case AutoFormatList.DateMMDD
                    Return MyBase.Text.Replace("/", "")

                Case AutoFormatList.UserFormat
                    ' The handler's TextValue becomes the edit text written back by
                    ' AutoFormatEnter.
                    Dim arg As New UserFormatEnterEventArgs(MyBase.Text)
                    RaiseEvent UserFormatEnter(Me, arg)

                    Return arg.TextValue


            End Select

            '先に定義されていないものが設定されている
            Return MyBase.Text

        End Function

        ''' <summary>編集の時にセットするバイト数を返す。</summary>
        Private Function GetEditMaxLength() As Integer
            Select Case IsAutoFormat

                ' PadZero edits at its configured length, so entering and leaving do not change
                ' MaxLength.
                Case AutoFormatList.PadZero
                    Return MyBase.MaxLength

                Case AutoFormatList.Numeric
                    Dim maxByte As Integer

                    ' Edit length for Numeric is integer digits plus decimal digits, plus one for
                    ' "." when decimals are allowed, plus one for "-" when minus is allowed. For
                    ' example, Seisu 5, Syosu 2 and minus gives 5+2+1+1 = 9. Commas are not
                    ' counted because they are removed while editing. When MaxNumericSeisu is 0,
                    ' the integer digits fall back to the current MaxLength, as in the format check.
                    maxByte = MaxLength
                    If MaxNumericSeisu <> 0 Then maxByte = MaxNumericSeisu
                    maxByte += MaxNumericSyosu
                    '.が入ることがある場合！
                    If MaxNumericSyosu >= 1 Then maxByte += 1
                    '-が入ることがある場合！
                    If IsNumericMinus Then maxByte += 1

                    Return maxByte

                Case AutoFormatList.ZipCode
                    ' 8 rather than 7 lets the hyphenated form be typed or pasted.
                    ' ZipCodeTextChanged trims an eight-character text without the hyphen back to
                    ' seven.
                    Return 8

                Case AutoFormatList.DateYYYYMMDD
                    ' The date edit lengths match the digit counts after the slashes are removed:
                    ' 8 for yyyyMMdd, 6 for yyyyMM and yyMMdd, and 4 for MMdd.
                    Return 8

                Case AutoFormatList.DateYYYYMM
                    Return 6

                Case AutoFormatList.DateYYMMDD
                    Return 6

                Case AutoFormatList.DateMMDD
                    Return 4

                Case AutoFormatList.UserFormat
                    ' Returns to the value last set through the MaxLength wrapper, which the 32767
                    ' set in AutoFormatLeave does not touch. If the wrapper was never used, the
                    ' current MaxLength is returned.
                    Dim length As Integer = _baseMaxLength

                    If length = 0 Then length = MaxLength

                    Return length

            End Select

            '先に定義されていないものが設定されている
            Return MyBase.MaxLength

        End Function
#End Region
#End Region

#Region "□プライベートメソッド"

        ''' <summary>このコントロールを配置しているフォームを取得します</summary>
        Private Function MyForm() As FormExBase
            ' DirectCast returns Nothing when the control is not on a form, and throws
            ' InvalidCastException when the form is not a FormExBase. Both cases affect every
            ' caller that uses the error provider or the stored control values.
            Return DirectCast(Me.FindForm(), FormExBase)
        End Function

        ''' <summary>フォーカスがある時にEnterが押された場合の待機動作開始</summary>
        Private Sub EnterKeyWaitActionStart()
            Select Case _enterKeyWaitAction
                Case EnterKeyWaitActions.WaitCursor
                    ' The cursor is set on the top-level control, so it shows over the whole
                    ' window until EnterKeyWaitActionEnd runs in OnKeyPress's Finally block.
                    TopLevelControl.Cursor = Cursors.WaitCursor
            End Select
        End Sub

        ''' <summary>フォーカスがある時にEnterが押された場合の待機動作終了</summary>
        Private Sub EnterKeyWaitActionEnd()
            Select Case _enterKeyWaitAction
                Case EnterKeyWaitActions.WaitCursor
                    ' Resets to Cursors.Default rather than to whatever cursor the top-level
                    ' control had before.
                    TopLevelControl.Cursor = Cursors.Default
            End Select
        End Sub

        ''' <summary>エラーをセットする</summary>
        Private Sub SetErrorItem(ByVal errMsg As String)
            ' Adds to the current list and shows every collected message joined by CRLF.
            ' MyErrorCheck returns after its first failure, so each run adds one built-in message
            ' here.
            _errorInfo.AddError(errMsg)
            MyForm.MyErrProvider.SetError(Me, _errorInfo(vbCrLf), _errorProviderSetting)
        End Sub

#End Region

    End Class

End Namespace

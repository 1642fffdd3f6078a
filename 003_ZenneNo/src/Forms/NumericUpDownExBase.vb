' A NumericUpDown input control that joins the form-wide input framework: Enter-key validation and
' focus movement, error display through the host form's error provider, resetting to a clear
' value, change tracking, and linked Enabled/Visible notifications. ErrorCheck runs the
' ErrorChecking event, then MyErrorCheck, then the ErrorChecked event, and collects messages in
' _errorInfo. Both SetErrorItem and ErrorCheck push the collected messages to the error provider.
' The length and digit limits used during typing and validation come from Minimum, Maximum and
' DecimalPlaces. The control must sit on a FormExBase, because MyForm casts the host form to that
' type for error messages and the provider.
Imports System.ComponentModel
Imports ZenneNo.Errors
Imports ZenneNo.Utility
Imports ZenneNo.EnumType
Imports ZenneNo.Intfs
Imports ZenneNo.Forms

Namespace Forms

    ''' <summary>
    ''' Shows the TextBox bitmap in the toolbox; the interfaces let form-level code validate, clear
    ''' and track every input control in the same way.
    ''' </summary>
    <ToolboxBitmap(GetType(TextBox))> _
    Public Class NumericUpDownExBase
        Inherits NumericUpDown
        Implements IInputControl, IInputError, IControlClear, IUserModified, ILinkControl


#Region "起動時プロパティ"

        '全選択系
        Private _isSelectAll As Boolean = True

        '初期化系
        Private _isControlClear As Boolean = True
        ''' <summary>
        ''' Value assigned by ControlClear; it must lie within Minimum..Maximum when ControlClear
        ''' runs, or the NumericUpDown Value setter throws.
        ''' </summary>
        Private _clearValue As Decimal = 0D

#End Region


#Region "共通入力コントロールプロパティ"

        ''' <summary>コントロールの設定等を行います。</summary>
        ''' <remarks></remarks>
        Private _myControlSetting As New InputControlSetting

#End Region


#Region "所有コントロール連動プロパティ"

        ''' <summary>
        ''' Link settings exposed through LinkControl; the list is filled by the designer (Content
        ''' serialization) and read by code outside this class.
        ''' </summary>
        Private _linkControl As New List(Of LinkControlSetteing) 'コントロールリンクプロパティ

#End Region


#Region "入力エラー系プロパティ"

        ''' <summary>このコントロールでのエラーを管理します</summary>
        ''' <remarks></remarks>
        Private _errorInfo As New InputErrorInfo

        ''' <summary>
        ''' Per-control display options passed to the form's error provider with every SetError call
        ''' that reports errors.
        ''' </summary>
        Private _errorProviderSetting As New InputErrorProviderSetting
        ''' <summary>
        ''' Its RunErrorCheck mode decides whether Enter triggers ErrorCheck, and it is also passed
        ''' to SharedControl.IsNeedControlAutoCheck.
        ''' </summary>
        Private _errorSetting As New InputErrorSetting

#End Region


#Region "ユーザーMODEプロパティ"

        ''' <summary>
        ''' Baseline for UserModified; it stays 0 until UserModifiedReset is called, so a value of 5
        ''' reports modified even if the user never touched it.
        ''' </summary>
        Private _modifiedValue As Decimal = 0D

#End Region


#Region "ILinkControl"

        'コントロールリンクプロパティ
        ''' <summary>コントロール連動設定を行ってください。</summary>
        ''' <remarks></remarks>
        <Browsable(True), _
        Category("Extend - 動作"), _
        Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。"), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property LinkControl() As List(Of LinkControlSetteing) Implements ILinkControl.LinkControl
            Get
                ' The list instance is never replaced, so the designer and callers edit the same
                ' list in place.
                Return _linkControl
            End Get
        End Property

        Public Event EnabledAnyChanged As ILinkControl.EnabledAnyChangedEventHandler Implements ILinkControl.EnabledAnyChanged

        Public Event VisibleAnyChanged As ILinkControl.VisibleAnyChangedEventHandler Implements ILinkControl.VisibleAnyChanged

        ''' <summary>
        ''' Shadows rather than overrides, so the change event fires only when the property is set
        ''' through this class or ILinkControl; setting it through a Control-typed reference skips
        ''' the notification.
        ''' </summary>
        Public Shadows Property Enabled() As Boolean Implements ILinkControl.Enabled
            Get
                Return MyBase.Enabled
            End Get
            Set(ByVal Value As Boolean)
                MyBase.Enabled = Value
                ' Raised after the base value is set, so handlers read the new state.
                OnEnabledAnyChanged(New System.EventArgs)
            End Set
        End Property

        Public Shadows Property Visible As Boolean Implements ILinkControl.Visible
            Get
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
                ' Raised after the base value is set, so handlers read the new state.
                OnVisibleAnyChanged(New System.EventArgs)
            End Set
        End Property

        Protected Friend Shadows Sub OnEnabledAnyChanged(ByVal e As EventArgs) Implements ILinkControl.OnEnabledAnyChanged
            ' The designer toggles these properties while editing, so linked controls are not
            ' driven at design time.
            If Me.DesignMode = True Then Exit Sub
            RaiseEvent EnabledAnyChanged(Me, e)
        End Sub

        Protected Friend Shadows Sub OnVisibleAnyChanged(ByVal e As EventArgs) Implements ILinkControl.OnVisibleAnyChanged
            If Me.DesignMode = True Then Exit Sub
            RaiseEvent VisibleAnyChanged(Me, e)
        End Sub

#End Region


#Region "IUserModified"

        ''' <summary>ユーザー操作によって、値が変化があるか判断する為に使用されます
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public ReadOnly Property UserModified() As Boolean Implements IUserModified.UserModified
            Get
                'Enabled And VisibleをFalseならば問答無用で変更なしとする
                If Me.Enabled = False OrElse Me.Visible = False Then
                    ' A disabled or hidden control never counts as modified, whatever its value.
                    Return False
                End If

                '変更の検知こそユーザーに委ねているが、とりあえず値の変更は顕著なので、検知対象としておく
                If Me.Value = _modifiedValue Then
                    ' Example: with a baseline of 10 and Value 10 the result is False; with Value
                    ' 12 it is True.
                    Return False
                End If

                Return True
            End Get
        End Property

        ''' <summary>現在の値を変更検知の基準値とします</summary>
        ''' <remarks></remarks>
        Public Sub UserModifiedReset() Implements IUserModified.UserModifiedReset
            ' Call after loading data so that later comparisons measure only changes made after
            ' the load.
            _modifiedValue = Me.Value
        End Sub

#End Region


#Region "IInputError"

        Public Event ErrorChecking(ByVal sender As Object, ByVal e As ErrorCheckingEventArgs) Implements IInputError.ErrorChecking
        Public Event ErrorChecked(ByVal sender As Object, ByVal e As ErrorCheckedEventArgs) Implements IInputError.ErrorChecked

        ''' <summary>
        ''' Returns True when the value passes, or when no check is needed or ErrorChecking is
        ''' cancelled. Returns False when MyErrorCheck or an ErrorChecked handler reports a message.
        ''' </summary>
        Public Function ErrorCheck() As Boolean Implements IInputError.ErrorCheck

            '初期化
            Me.ClearErrorItem()

            '入力チェックモードを確認する
            If SharedControl.IsNeedControlAutoCheck(Me, Me.ErrorSetting, Me.ReadOnly) = False Then Return True

            'エラーチェックイベント発生
            Dim ecIngEventArgs As New ErrorCheckingEventArgs
            ' Handlers may set Cancel to skip the built-in and custom checks, and the result then
            ' counts as valid.
            RaiseEvent ErrorChecking(Me, ecIngEventArgs)

            'エラーチェックイベントがキャンセルされるならば、チェック処理は行わない
            If ecIngEventArgs.Cancel = True Then Return True

            'タイプ固有のチェック処理
            If Me.MyErrorCheck = False Then Return False

            'エラーチェックイベント発生
            Dim ecEdEventArgs As New ErrorCheckedEventArgs
            ' Raised only after the built-in checks pass, so handlers add business-rule messages
            ' on top of a value already known to be numeric and in range.
            RaiseEvent ErrorChecked(Me, ecEdEventArgs)

            ' Each handler message is appended to _errorInfo, and the provider shows the combined
            ' text built with CrLf.
            If ecEdEventArgs.ErrorMessage.Count > 0 Then
                For Each errMesg As String In ecEdEventArgs.ErrorMessage
                    _errorInfo.AddError(errMesg)
                Next
                MyForm.MyErrProvider.SetError(Me, _errorInfo(ControlChars.CrLf), _errorProviderSetting)
                Return False
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' A new InputErrorInfo replaces the old one, so a reference taken earlier from ErrorInfo
        ''' does not see later errors.
        ''' </summary>
        Public Sub ClearErrorItem() Implements IInputError.ClearErrorItem
            _errorInfo = New InputErrorInfo
            ' Passing an empty string removes the error icon for this control.
            MyForm.MyErrProvider.SetError(Me, "")
        End Sub

        ''' <summary>このコントロールでのエラーを管理します</summary>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public ReadOnly Property ErrorInfo() As InputErrorInfo Implements IInputError.ErrorInfo
            Get
                Return _errorInfo
            End Get
        End Property

        <Browsable(True), _
         Category("Extend - エラーチェック"), _
         Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。"), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ErrorProviderSetting() As InputErrorProviderSetting Implements IInputError.ErrorProviderSetting
            Get
                Return _errorProviderSetting
            End Get
        End Property

        <Browsable(True), _
         Category("Extend - エラーチェック"), _
         Description("コントロールで処理するエラー処理(動作など)を指定する場合に設定する内容です。"), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ErrorSetting() As InputErrorSetting Implements IInputError.ErrorSetting
            Get
                Return _errorSetting
            End Get
        End Property

#End Region


#Region "IControlClear"

        Public Event ControlClearing(ByVal sender As Object, ByVal e As ControlClearingEventArgs) Implements IControlClear.ControlClearing
        Public Event ControlCleared(ByVal sender As Object, ByVal e As ControlClearedEventArgs) Implements IControlClear.ControlCleared

        ''' <summary>
        ''' Errors are cleared before ControlClearing is raised, so the error display is removed
        ''' even when a handler cancels the clear.
        ''' </summary>
        Public Sub ControlClear() Implements IControlClear.ControlClear

            ClearErrorItem()

            Dim iclEventArgs As New ControlClearingEventArgs
            RaiseEvent ControlClearing(Me, iclEventArgs)
            If iclEventArgs.Cancel = True Then Exit Sub

            ' With IsControlClear False the value is kept, but ControlCleared is still raised.
            If Me.IsControlClear = True Then
                ' Setting Value raises ValueChanged and throws if _clearValue is outside
                ' Minimum..Maximum.
                Me.Value = Me._clearValue
            End If

            Dim iclClearedEventArgs As New ControlClearedEventArgs
            RaiseEvent ControlCleared(Me, iclClearedEventArgs)

        End Sub

        <Browsable(True), _
         Category("Extend - 初期化"), _
         Description("自動でクリア処理を行う場合はTrueを設定します。"), _
         DefaultValue(True)> _
        Public Property IsControlClear() As Boolean Implements IControlClear.IsControlClear
            Get
                Return _isControlClear
            End Get
            Set(ByVal value As Boolean)
                _isControlClear = value
            End Set
        End Property

        <Browsable(True), _
         Category("Extend - 初期化"), _
         Description("自動でクリア処理が行われた場合に設定される数値です"), _
         DefaultValue(0.0F)> _
        Public Property ClearValue() As Decimal
            Get
                Return _clearValue
            End Get
            Set(ByVal value As Decimal)
                _clearValue = value
            End Set
        End Property

#End Region


#Region "IInputControl"

        ''' <summary>KeyPressイベントにて、Enterキーが押下された</summary>
        ''' <remarks></remarks>
        Public Event KeyPressEnter(ByVal sender As Object, ByVal e As KeyPressEnterEventArgs) Implements IInputControl.KeyPressEnter

        ''' <summary>
        ''' Read in OnEnter; when True, the inner text box's text is selected each time the control
        ''' gains focus.
        ''' </summary>
        <Category("Extend - 動作"), _
         Description("フォーカスを取得した時にテキストを選択状態にする場合はTrueを設定してください。"), _
         DefaultValue(True), _
         Browsable(True)> _
        Public Property IsSelectAll() As Boolean
            Get
                Return _isSelectAll
            End Get
            Set(ByVal value As Boolean)
                _isSelectAll = value
            End Set
        End Property

        ''' <summary>
        ''' IsMoveEnterKey on this setting decides whether Enter moves focus to the next control.
        ''' </summary>
        <Browsable(True), _
         Category("Extend - 動作"), _
         Description("入力関連のコントロール全般での共通設定を行います。"), _
         DefaultValue(False), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ControlSetting() As InputControlSetting Implements IInputControl.ControlSetting
            Get
                Return _myControlSetting
            End Get
        End Property

#End Region


#Region "文字列入力制御"

        'KeyPressイベント
        ' [ TextBox ] KeyPressイベントの発生順
        '       ① KeyPress
        '       ② TextChanged
        '       ③ LostFocus
        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)

            'MaxLengthのカットを行う
            If SharedControl.MaxLengthSJisKeyPress(Me.Text, Me.MyMaxLength, Me.MyTextBox.SelectedText, e, True) = True Then
                ' When the length helper returns True, the method returns before
                ' MyBase.OnKeyPress, so KeyPress subscribers are not notified for that key.
                Exit Sub
            End If

            'エラーチェックの動作を行い、その結果がcancel対象ならば、処理を中断
            If Me.ErrorCheckKeyPress(e) = True Then
                ' Marking the key handled stops NumericUpDown from inserting the character.
                e.Handled = True
                Exit Sub
            End If

            'エンターキーのイベント処理
            If SharedControl.IsKeyPressEnterOnly(e) = True Then
                Try
                    ' Handled is set first so the Enter key never reaches the default handling,
                    ' whether the check passes or fails.
                    e.Handled = True

                    ' The NoCheck and UserCallOnly modes leave validation to explicit ErrorCheck
                    ' calls, so Enter skips it.
                    If Me.ErrorSetting.RunErrorCheck <> ControlErrorCheckMode.NoCheck AndAlso _
                       Me.ErrorSetting.RunErrorCheck <> ControlErrorCheckMode.UserCallOnly Then
                        'エンターチェック(列指定しているならばエンターチェック対象)
                        '　※　エンターキーの場合には必ずチェックを行う
                        If Me.ErrorCheck = False Then
                            ' On failure the focus stays, and the whole text is selected so the
                            ' user can retype at once.
                            Me.MyTextBox.SelectAll()
                            Exit Sub
                        End If
                    End If

                    Dim kpeArgs As New KeyPressEnterEventArgs
                    ' Handlers may set MoveCancel to keep focus here while still letting
                    ' EnterKeyMoveClick run.
                    RaiseEvent KeyPressEnter(Me, kpeArgs)

                    'エンターキーを動作キーとして設定している場合・・コントロールのキーイベントが無ければ
                    '動作を行う
                    If _myControlSetting.IsMoveEnterKey = True Then
                        'エンターキーでコントロール動作を行う
                        If kpeArgs.MoveCancel = False Then
                            ' Moves forward in tab order among tab-stop controls, descending into
                            ' containers and wrapping at the end.
                            Me.FindForm.SelectNextControl(Me, True, True, True, True)
                        End If
                        SharedControl.EnterKeyMoveClick(Me.FindForm)
                        ' Returns without calling the base handler once the Enter key has been
                        ' used for focus movement.
                        Exit Sub

                    End If

                Finally

                End Try
            End If

            '標準動作を行う
            MyBase.OnKeyPress(e)

        End Sub

        ''' <summary>Enterイベントが発生した時に発生します</summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)

            '全選択指定があれば、全選択を行う
            If Me._isSelectAll = True Then
                ' Selection happens before the base OnEnter raises the Enter event, so handlers
                ' see the text already selected.
                Me.MyTextBox.SelectAll()
            End If
            MyBase.OnEnter(e)

        End Sub

#End Region


#Region "入力エラー系メソッド"

        ''' <summary>
        ''' Returns True to block the key; system keys are excluded at once.
        ''' </summary>
        Private Function ErrorCheckKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs) As Boolean

            'システムキーの時には対象外とする
            If SharedControl.IsKeyPressSystemKey(e) = True Then Return False

            Dim cKeyChar As String
            cKeyChar = e.KeyChar.ToString


            Return False

        End Function

        'TextBox用のエラーチェック
        Private Function MyErrorCheck() As Boolean

            ' Stays 0 unless parsing succeeds, and then feeds the range check below.
            Dim iVal As Decimal = 0D

            '空チェック
            Dim retStr As String = Me.Text
            ' Validates Text, not Value, because Value may still hold the last committed number
            ' while the text box shows something else.
            If retStr.Length = 0 Then
                SetErrorItem(MyForm.MyErrMessage.ErrMsgMustInput)
                Return False
            End If

            '文字チェック
            Dim errMsg As String
            ' Checks the sign, the integer digits and the decimal places. Example: with Minimum
            ' -100, Maximum 999.99 and DecimalPlaces 2, the placeholders become 3, 2 and 入力可能.
            If SharedCheck.IsNumeric(retStr, Me.IsNumericMinus, Me.MaxNumericSeisu, Me.DecimalPlaces) = False Then
                errMsg = MyForm.MyErrMessage.ErrMsgNumericOnly
                errMsg = errMsg.Replace("$param1$", Me.MaxNumericSeisu.ToString)
                errMsg = errMsg.Replace("$param2$", Me.DecimalPlaces.ToString)
                If Me.IsNumericMinus = True Then
                    errMsg = errMsg.Replace("$param3$", "入力可能")
                Else
                    errMsg = errMsg.Replace("$param3$", "入力不可")
                End If
                SetErrorItem(errMsg)
                Return False
            Else
                ' Parsing is reached only after SharedCheck.IsNumeric accepts the text.
                iVal = Decimal.Parse(retStr)
            End If

            'レンジチェック
            If Me.Minimum > iVal OrElse Me.Maximum < iVal Then
                errMsg = MyForm.MyErrMessage.ErrMsgRangeW
                errMsg = errMsg.Replace("$param1$", Me.Minimum.ToString)
                errMsg = errMsg.Replace("$param2$", "以上")
                errMsg = errMsg.Replace("$param3$", Me.Maximum.ToString)
                errMsg = errMsg.Replace("$param4$", "以下")
                SetErrorItem(errMsg)
                Return False
            End If

            Return True

        End Function

        Private Function MyForm() As FormExBase
            ' DirectCast requires the host form to be a FormExBase; any other form type throws
            ' InvalidCastException at the first error-handling call.
            Return DirectCast(Me.FindForm, FormExBase)
        End Function

        ''' <summary>
        ''' Adds to the existing messages rather than replacing them, and refreshes the provider
        ''' with the full combined text.
        ''' </summary>
        Private Sub SetErrorItem(ByVal errMsg As String)
            _errorInfo.AddError(errMsg)
            MyForm.MyErrProvider.SetError(Me, _errorInfo(ControlChars.CrLf), _errorProviderSetting)
        End Sub

#End Region


#Region "EnterWaitAction"

        Private Sub EnterKeyWaitActionStart()

        End Sub

        Private Sub EnterKeyWaitActionEnd()

        End Sub

#End Region


#Region "NumericUpDownのコントロールプロパティ取得処理"

        ''' <summary>自分コントロールに含まれるTextBoxを取得します</summary>
        ''' <remarks></remarks>
        Protected ReadOnly Property MyTextBox() As TextBox
            Get
                ' Relies on NumericUpDown hosting its edit box as a TextBox child; First throws if
                ' there is none.
                Return (From cont In Me.Controls.OfType(Of TextBox)() Select cont).First
            End Get
        End Property

        ''' <summary>自分コントロールの最大入力文字数を取得する</summary>
        ''' <remarks></remarks>
        Protected ReadOnly Property MyMaxLength() As Integer
            Get
                ' The maximum typed length is the sign, plus the decimal point and decimals, plus
                ' the longest integer part of Minimum or Maximum. Example: -100 to 999.99 with 2
                ' decimals gives 1 + 3 + 3 = 7, which matches "-999.99".
                Dim result As Integer = 0

                '符号があれば1桁追加
                If Me.Minimum < 0D Then result += 1

                '小数点があれば1桁追加
                If Me.DecimalPlaces > 0 Then result += (Me.DecimalPlaces + 1)

                '符号を取り除く
                Dim iVal As Integer = 0
                Dim valList As New List(Of String)
                ' The minus sign is removed so that only the digits are measured; the sign is
                ' counted separately above.
                valList.Add(Me.Minimum.ToString.Replace("-", ""))
                valList.Add(Me.Maximum.ToString.Replace("-", ""))
                For Each iStr As String In valList
                    Dim str As String = iStr
                    If str.IndexOf("."c) <> -1 Then
                        ' Only the integer part counts here, because the decimals were added from
                        ' DecimalPlaces.
                        str = str.Substring(0, str.IndexOf("."c))
                    End If
                    If str.Length > iVal Then
                        iVal = str.Length
                    End If

                Next

                result += iVal

                Return result
            End Get
        End Property

        ''' <summary>
        ''' Negative input is allowed only when Minimum is below zero; a Minimum of exactly 0
        ''' disallows it.
        ''' </summary>
        Protected ReadOnly Property IsNumericMinus() As Boolean
            Get
                If Me.Minimum < 0D Then Return True
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The number of integer digits allowed: the longer integer part of Minimum or Maximum
        ''' without its sign. Example: -100 to 999.99 gives 3.
        ''' </summary>
        Protected ReadOnly Property MaxNumericSeisu() As Integer
            Get
                Dim iVal As Integer = 0

                '符号を取り除く
                Dim valList As New List(Of String)
                valList.Add(Me.Minimum.ToString.Replace("-", ""))
                valList.Add(Me.Maximum.ToString.Replace("-", ""))
                For Each iStr As String In valList
                    Dim str As String = iStr
                    If str.IndexOf("."c) <> -1 Then
                        str = str.Substring(0, str.IndexOf("."c))
                    End If
                    If str.Length > iVal Then
                        iVal = str.Length
                    End If

                Next

                Return iVal

            End Get
        End Property

#End Region


    End Class

End Namespace

' A CheckBox that takes part in a form-level input framework: it validates with events and an
' error provider, clears to a configured value, tracks changes against a baseline, stores Checked
' through the hosting form, and reports Enabled/Visible changes to linked controls. ErrorCheck and
' ControlClear both first discard the current error info, then raise a cancellable "-ing" event
' before their own work and a "-ed" event after it. The stored value is written by a successful
' ErrorCheck and read back during ControlClear. Pressing Enter runs ErrorCheck, raises
' KeyPressEnter and moves focus. Error display and value storage both go through the containing
' form, so the control must sit on a FormExBase.
Imports System.Drawing.Design

Imports ZenneNo.Errors
Imports ZenneNo.Properties
Imports ZenneNo.EnumType
Imports ZenneNo.Utility

Namespace Forms
    ''' <summary>
    ''' 入力関連コントロールのベースクラス
    ''' </summary>
    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.GroupBox))> _
    Public Class CheckBoxExBase
        Inherits System.Windows.Forms.CheckBox
        Implements Intfs.IInputControl _
                  , Intfs.IInputError _
                  , Intfs.IControlClear _
                  , Intfs.IUserModified _
                  , Intfs.ILinkControl _
                  , Intfs.IControlValueManagement

        ''' <summary>
        ''' 連動先で実行するActionsを記述します。
        ''' </summary>
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。"), _
        System.ComponentModel.Category("Extend - 動作")> _
        Public ReadOnly Property LinkControl() As System.Collections.Generic.List(Of LinkControlSetteing) _
            Implements Intfs.ILinkControl.LinkControl
            Get
                ' The list is created once with the field and never replaced, so designer Content
                ' serialization adds its entries into this same instance.
                Return _linkControl
            End Get
        End Property

        Public Event EnabledAnyChanged(ByVal sender As Object, ByVal e As EventArgs) Implements Intfs.ILinkControl.EnabledAnyChanged
        Public Event VisibleAnyChanged(ByVal sender As Object, ByVal e As EventArgs) Implements Intfs.ILinkControl.VisibleAnyChanged
        ''' <summary>
        ''' Enabledプロパティが変更されたことを通知します。
        ''' </summary>
        ''' <remarks>DesinMode行うと各種設定開始位置が変更されるため</remarks>
        Public Shadows Property Enabled() As Boolean Implements Intfs.ILinkControl.Enabled
            Get
                Return MyBase.Enabled
            End Get
            Set(ByVal value As Boolean)
                ' Because the property is Shadows, assignments made through a reference typed as
                ' CheckBox or Control reach the base property directly and raise no
                ' EnabledAnyChanged. Only assignments through this type or ILinkControl raise it.
                MyBase.Enabled = value
                ' The event is raised on every set, even when the value does not change.
                OnEnabledAnyChanged(New EventArgs)
            End Set
        End Property
        ''' <summary>
        ''' Visibleプロパティが変更されたことを通知します。
        ''' </summary>
        Public Shadows Property Visible() As Boolean Implements Intfs.ILinkControl.Visible
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
                OnVisibleAnyChanged(New EventArgs)
            End Set
        End Property
        ''' <summary>
        ''' Enabledプロパティの変更イベントを発生させます。
        ''' </summary>
        Protected Friend Sub OnEnabledAnyChanged(ByVal e As System.EventArgs) Implements Intfs.ILinkControl.OnEnabledAnyChanged
            ' In the designer the event is suppressed, so linked controls are not toggled while a
            ' form is being edited.
            If Me.DesignMode = True Then
                Return
            End If
            RaiseEvent EnabledAnyChanged(Me, e)
        End Sub
        ''' <summary>
        ''' Visibleプロパティの変更イベントを発生させます。
        ''' </summary>
        Protected Friend Sub OnVisibleAnyChanged(ByVal e As System.EventArgs) Implements Intfs.ILinkControl.OnVisibleAnyChanged
            If Me.DesignMode = True Then
                Return
            End If
            RaiseEvent VisibleAnyChanged(Me, e)
        End Sub
        Public Event ErrorChecking(ByVal sender As Object, ByVal e As ErrorCheckingEventArgs) Implements Intfs.IInputError.ErrorChecking
        Public Event ErrorChecked(ByVal sender As Object, ByVal e As ErrorCheckedEventArgs) Implements Intfs.IInputError.ErrorChecked
        Public Event KeyPressEnter(ByVal sender As Object, ByVal e As KeyPressEnterEventArgs) Implements Intfs.IInputControl.KeyPressEnter
        Public Event ControlClearing(ByVal sender As Object, ByVal e As ControlClearingEventArgs) Implements Intfs.IControlClear.ControlClearing
        Public Event ControlCleared(ByVal sender As Object, ByVal e As ControlClearedEventArgs) Implements Intfs.IControlClear.ControlCleared

        ''' <summary>
        ''' This is a single settings instance filled by designer Content serialization; OnKeyPress
        ''' reads IsMoveEnterKey from it.
        ''' </summary>
        Private _myControlSetting As New InputControlSetting
        <System.ComponentModel.DefaultValue(False), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - 動作"), _
         System.ComponentModel.Description("入力関連のコントロール全般での共通設定を行います。"), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ControlSetting() As InputControlSetting _
            Implements Intfs.IInputControl.ControlSetting
            Get
                Return _myControlSetting
            End Get
        End Property
        Private _linkControl As New System.Collections.Generic.List(Of LinkControlSetteing)

        ''' <summary>
        ''' ClearErrorItem replaces this object rather than emptying it, so a reference taken from
        ''' ErrorInfo before a check keeps the old errors.
        ''' </summary>
        Private _errorInfo As New InputErrorInfo
        ''' <summary>入力内容エラー情報</summary>
        ''' <remarks>フォーカスアウト時に自動付与されます。</remarks>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property ErrorInfo() As InputErrorInfo Implements Intfs.IInputError.ErrorInfo
            Get
                Return _errorInfo
            End Get
        End Property
        Private _errorProviderSetting As New InputErrorProviderSetting
        <System.ComponentModel.Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。"), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - エラーチェック")> _
        Public ReadOnly Property ErrorProviderSetting() As InputErrorProviderSetting Implements Intfs.IInputError.ErrorProviderSetting
            Get
                Return _errorProviderSetting
            End Get
        End Property
        Private _errorSetting As New InputErrorSetting
        <System.ComponentModel.Description("コントロールで処理するエラー処理(動作など)を指定する場合に設定する内容です。"), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - エラーチェック")> _
        Public Shadows ReadOnly Property ErrorSetting() As InputErrorSetting Implements Intfs.IInputError.ErrorSetting
            Get
                Return _errorSetting
            End Get
        End Property

        ''' <summary>
        ''' When False, ControlClear leaves Checked as it is, but it still raises its events and
        ''' still reads the stored value if IsControlValueManagement is set.
        ''' </summary>
        Private _isControlClear As Boolean = True
        <System.ComponentModel.DefaultValue(True), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - 初期化"), _
         System.ComponentModel.Description("自動でクリア処理を行う場合はTrueを設定します。")> _
        Public Property IsControlClear() As Boolean Implements Intfs.IControlClear.IsControlClear
            Get
                Return _isControlClear
            End Get
            Set(ByVal value As Boolean)
                _isControlClear = value
            End Set
        End Property

        ''' <summary>
        ''' This value is applied to Checked by ControlClear before any stored value is read, so a
        ''' stored value overrides it.
        ''' </summary>
        Private _clearValue As Boolean = False
        ''' <summary>
        ''' コントロールクリア時にセットされる値
        ''' </summary>
        <System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - 初期化"), _
         System.ComponentModel.Description("[ IsControlClearプロパティ = True ]が選択されている場合にCheckedに設定される値です"), _
         System.ComponentModel.DefaultValue(False)> _
        Public Property ClearValue() As Boolean
            Get
                Return _clearValue
            End Get
            Set(ByVal value As Boolean)
                _clearValue = value
            End Set
        End Property

        ''' <summary>
        ''' エンターキーを押した際に行う待ち合わせ動作を定義します。
        ''' </summary>
        Public Enum EnterKeyWaitActions
            ''' <summary>
            ''' なし
            ''' </summary>
            None

            ''' <summary>
            ''' マウスポインタを砂時計に変更
            ''' </summary>
            WaitCursor
        End Enum
        Private _enterKeyWaitAction As EnterKeyWaitActions = EnterKeyWaitActions.None
        ''' <summary>Enterキーが押された場合に行う待ち合わせ動作を取得／設定します。</summary>
        <System.ComponentModel.DefaultValue(GetType(EnterKeyWaitActions), "None"),
         System.ComponentModel.Description("Enterキーが押された場合に行う待ち合わせ動作を設定します。" & vbCrLf &
                                           "WaitCursor：マウスポインタを砂時計に変更"),
         System.ComponentModel.Browsable(True),
         System.ComponentModel.Category("Extend - 表示")>
        Public Property EnterKeyWaitAction() As EnterKeyWaitActions
            Get
                Return _enterKeyWaitAction
            End Get
            Set(ByVal value As EnterKeyWaitActions)
                _enterKeyWaitAction = value
            End Set
        End Property

        ''' <summary>
        ''' When True, a successful ErrorCheck writes Checked and ControlClear reads it back.
        ''' </summary>
        Private _isControlValueManagement As Boolean = False
        ''' <summary>
        ''' 項目のテキストを保存／復元する場合はTrueを設定
        ''' </summary>
        <System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - 保存／復元"), _
         System.ComponentModel.Description("コントロール内容(Checkedプロパティ)を設定ファイルより復元／保存する場合はTrueを設定します。" & _
                                           "設定ファイルは、[ MyApplication.GetAppDataRoot ] + [ \ZenneNoControlValues.xml ]に保存されます。" & _
                                           "また、復元のタイミングはControlClear(クリア時)で行われ、保存のタイミングはErrorCheck(エラーチェック成功時)に行われます。"), _
         System.ComponentModel.DefaultValue(False)> _
        Public Property IsControlValueManagement() As Boolean Implements Intfs.IControlValueManagement.IsControlValueManagement
            Get
                Return _isControlValueManagement
            End Get
            Set(ByVal value As Boolean)
                _isControlValueManagement = value
            End Set
        End Property

        ''' <summary>
        ''' The access key and the original key are not read here; the hosting form's
        ''' ControlValueRead and ControlValueWrite receive this control and can use them to locate
        ''' the stored entry.
        ''' </summary>
        Private _controlValueAccessKey As ControlValueAccessKeyList = ControlValueAccessKeyList.UniqueKey
        ''' <summary>
        ''' アクセスキーとなるキー項目を設定します。
        ''' </summary>
        <System.ComponentModel.Description("コントロール内容を設定ファイルに保存、復元する場合に使用するアクセスキーを設定してください。"), _
         System.ComponentModel.Category("Extend - 保存／復元"), _
         System.ComponentModel.DefaultValue(GetType(ControlValueAccessKeyList), "UniqueKey"), _
         System.ComponentModel.Browsable(True)> _
        Public Property ControlValueAccessKey() As ControlValueAccessKeyList Implements Intfs.IControlValueManagement.ControlValueAccessKey
            Get
                Return _controlValueAccessKey
            End Get
            Set(ByVal value As ControlValueAccessKeyList)
                _controlValueAccessKey = value
            End Set
        End Property

        Private _controlValueOriginalKey As String = ""
        ''' <summary>
        ''' ユーザー独自に定義したキー項目を設定します。
        ''' </summary>
        <System.ComponentModel.DefaultValue(""), _
         System.ComponentModel.Category("Extend - 保存／復元"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Description("[ ControlValueAccessKey = OriginalKey ]とした場合は、ここで使用するキー文字列を設定してください。ここで指定されたキー文字列で設定が保存されるので複数のコントロールで保存内容を共有できます。")> _
        Public Property ControlValueOriginalKey() As String Implements Intfs.IControlValueManagement.ControlValueOriginalKey
            Get
                Return _controlValueOriginalKey
            End Get
            Set(ByVal value As String)
                _controlValueOriginalKey = value
            End Set
        End Property

        ''' <summary>
        ''' This is the baseline for UserModified. It starts False, so before the first
        ''' UserModifiedReset a checked box counts as modified.
        ''' </summary>
        Private _modifiedValue As Boolean = False
        ''' <summary>
        ''' コントロール内容に変更があったかを取得します。
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property UserModified() As Boolean Implements Intfs.IUserModified.UserModified
            Get
                ' A disabled or hidden control never reports a modification, whatever its Checked
                ' state.
                If Me.Enabled = False Then
                    Return False
                End If
                If Me.Visible = False Then
                    Return False
                End If

                ' Example: the baseline is set to False by UserModifiedReset and the user then
                ' checks the box, so Checked True differs from False and the property returns
                ' True. Unchecking it again makes it return False.
                If Me.Checked = _modifiedValue Then
                    Return False
                End If

                Return True
            End Get
        End Property

        ''' <summary>
        ''' コントロールの入力内容エラーチェックを行います。
        ''' </summary>
        ''' <returns>True:エラーなし/False:エラーあり</returns>
        ''' <remarks>エラー内容はErrorInfoプロパティにセットされます。</remarks>
        Public Function ErrorCheck() As Boolean Implements Intfs.IInputError.ErrorCheck
            ' Clearing first stops messages from an earlier check from piling up in ErrorInfo or
            ' staying on the error provider.
            Me.ClearErrorItem()

            '個別チェックがあれば行う
            Dim e As ErrorCheckingEventArgs
            e = New ErrorCheckingEventArgs
            RaiseEvent ErrorChecking(Me, e)

            ' A handler that sets Cancel skips the common check and ErrorChecked. The result
            ' counts as success, so the value is still saved when management is on.
            If e.Cancel = True Then
                If Me.IsControlValueManagement = True Then
                    Me.ControlValueWrite()
                End If
                Return True
            End If

            '共通チェックでエラーがあれば終了
            If Me.MyErrorCheck = False Then
                Return False
            End If

            Dim err As New ErrorCheckedEventArgs
            RaiseEvent ErrorChecked(Me, err)

            ' Each message added by ErrorChecked handlers is kept in ErrorInfo, and all of them
            ' are shown on the provider joined with CRLF. Any message at all makes the check fail.
            If err.ErrorMessage.Count > 0 Then
                For Each itm As String In err.ErrorMessage
                    _errorInfo.AddError(itm)
                Next
                MyForm.MyErrProvider.SetError(Me, _
                                              _errorInfo.ToString(vbCrLf), _
                                              _errorProviderSetting)
                Return False
            End If

            ' The value is saved only after every stage has passed, so a failing check leaves the
            ' stored value unchanged.
            If Me.IsControlValueManagement = True Then
                Me.ControlValueWrite()
            End If
            Return True
        End Function

        ''' <summary>
        ''' エラー情報をクリアします
        ''' </summary>
        Public Sub ClearErrorItem() Implements Intfs.IInputError.ClearErrorItem
            ' The error info is replaced with a fresh instance, and setting an empty string
            ' removes the provider's icon for this control.
            _errorInfo = New InputErrorInfo
            MyForm.MyErrProvider.SetError(Me, "")        'エラーがなければクリア
        End Sub

        Public Sub ControlClear() Implements Intfs.IControlClear.ControlClear
            Me.ClearErrorItem()

            Dim e As ControlClearingEventArgs
            e = New ControlClearingEventArgs
            RaiseEvent ControlClearing(Me, e)

            ' Cancelling skips the reset, the value read and ControlCleared, but the error info
            ' has already been cleared at this point.
            If e.Cancel = True Then
                Return
            End If

            If Me.IsControlClear = True Then
                Me.Checked = _clearValue
            End If
            ' The read runs after the reset so a stored value wins. Example: ClearValue is False
            ' and the stored text is "True", so Checked ends True; with no stored entry, Checked
            ' stays False.
            If Me.IsControlValueManagement = True Then
                Me.ControlValueRead()
            End If

            Dim err As New ControlClearedEventArgs
            RaiseEvent ControlCleared(Me, err)
        End Sub

        ''' <summary>
        ''' 変更チェック用の初期値を設定します。
        ''' </summary>
        Public Sub UserModifiedReset() Implements Intfs.IUserModified.UserModifiedReset
            ' Call this after loading data, so that UserModified measures later user changes
            ' against the loaded state.
            _modifiedValue = Me.Checked
        End Sub

        ''' <summary>
        ''' コントロール内容を読込
        ''' </summary>
        Public Sub ControlValueRead() Implements Intfs.IControlValueManagement.ControlValueRead
            ' A Nothing result is taken to mean no stored entry, and Checked is then left
            ' unchanged.
            Dim msg As String = Me.MyForm.ControlValueRead(Me)

            If msg IsNot Nothing Then
                Dim val As Boolean = False
                ' TryParse accepts only "True" or "False", ignoring case and surrounding spaces,
                ' so any other stored text is ignored. Convert.ToBoolean on the same text gives
                ' the value already held in val.
                If Boolean.TryParse(msg.ToString, val) = True Then
                    Me.Checked = Convert.ToBoolean(msg)
                End If
            End If
        End Sub

        ''' <summary>
        ''' 設定ファイルに現在のコントロール内容を書込
        ''' </summary>
        Public Sub ControlValueWrite() Implements Intfs.IControlValueManagement.ControlValueWrite
            ' Boolean.ToString produces "True" or "False", which is exactly the text
            ' ControlValueRead can parse back.
            Me.MyForm.ControlValueWrite(Me, Me.Checked.ToString)
        End Sub

        ''' <summary>
        ''' キーを押した場合に動作を記載します。
        ''' </summary>
        ''' <param name="e">イベントデータ</param>
        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            ' Only a bare Enter key press takes this path; every other key goes straight to the
            ' base handling.
            If _
                SharedControl.IsKeyPressEnterOnly(e) = True Then

                ' The wait cursor is set before the Try block, and the Finally block restores it
                ' on every exit, including the early Return statements.
                EnterKeyWaitActionStart()
                Try
                    '他のボタンイベントが発生しないよう制御
                    e.Handled = True

                    '標準チェックがあればエラーチェック実施
                    If Me.ErrorSetting.RunErrorCheck <> ControlErrorCheckMode.NoCheck Then
                        ' The check runs unless the mode is NoCheck or UserCallOnly. A failed
                        ' check returns with Handled set, so neither KeyPressEnter nor the base
                        ' handling runs.
                        If Me.ErrorSetting.RunErrorCheck <> ControlErrorCheckMode.UserCallOnly Then
                            If Me.ErrorCheck = False Then
                                Return
                            End If
                        End If
                    End If

                    'Enter(KeyPressEnter)イベント発生
                    Dim ar As New KeyPressEnterEventArgs
                    RaiseEvent KeyPressEnter(Me, ar)

                    'Enter押下後のフォーカス処理
                    If Me.ControlSetting.IsMoveEnterKey = True Then
                        ' A KeyPressEnter handler can set MoveCancel to keep focus here, and
                        ' EnterKeyMoveClick still runs afterwards.
                        If ar.MoveCancel = False Then
                            ' The arguments ask for the next control in forward tab order, only
                            ' tab stops, including nested containers, and wrapping past the last
                            ' control.
                            Me.FindForm.SelectNextControl(Me, True, True, True, True)
                        End If
                        SharedControl.EnterKeyMoveClick(Me.FindForm)
                        ' This Return skips MyBase.OnKeyPress. When IsMoveEnterKey is False,
                        ' execution instead falls through to the base call with Handled already
                        ' True.
                        Return
                    End If
                Finally
                    EnterKeyWaitActionEnd()
                End Try
            End If
            MyBase.OnKeyPress(e)

        End Sub

        Private Function MyErrorCheck() As Boolean
            '共通のエラーチェックを行う
            Return True
        End Function

        Private Sub SetErrorItem(ByVal errMsg As String)
            _errorInfo.AddError(errMsg)
            MyForm.MyErrProvider.SetError(Me, _
                                          _errorInfo.ToString(vbCrLf), _
                                          _errorProviderSetting)
        End Sub
        Private Function MyForm() As FormExBase
            ' FindForm returns Nothing when the control is not on a form, and the cast fails for
            ' any form that is not a FormExBase. Every error display and value storage call
            ' therefore requires hosting in a FormExBase.
            Return CType(Me.FindForm, FormExBase)
        End Function
        Private Sub EnterKeyWaitActionStart()
            Select Case _enterKeyWaitAction
                Case EnterKeyWaitActions.WaitCursor
                    ' The cursor is set on the top-level control so the whole window shows the
                    ' wait cursor while Enter is processed.
                    Me.TopLevelControl.Cursor = System.Windows.Forms.Cursors.WaitCursor
            End Select
        End Sub
        Private Sub EnterKeyWaitActionEnd()
            Select Case _enterKeyWaitAction
                Case EnterKeyWaitActions.WaitCursor
                    ' The cursor is reset to Default rather than to whatever it was before the
                    ' Enter key was handled.
                    Me.TopLevelControl.Cursor = System.Windows.Forms.Cursors.Default
            End Select
        End Sub
    End Class
End Namespace

' Extends the standard date picker with the shared input behaviours used across the program: an
' error check wrapped in ErrorChecking and ErrorChecked events, a clear routine that resets the
' value to today, a "user modified" flag, Enter-key focus movement and F4 forwarding to the
' hosting form. Errors collected during a check are kept in _errorInfo and shown through the
' hosting form's error provider, so ErrorCheck, ClearErrorItem, ControlClear and SetErrorItem
' expect the control to sit on a FormExBase. UserModified compares the current value with a text
' snapshot taken by UserModifiedReset, so callers reset the snapshot after loading data and read
' the flag later. Enabled and Visible are shadowed so that changes made through this class raise
' events that linked controls can follow.
Option Explicit On
Option Strict On

Imports ZenneNo.Intfs
Imports ZenneNo.Errors

Namespace Forms
    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.DateTimePicker))> _
    Public Class DateTimePickerExBase
        Inherits System.Windows.Forms.DateTimePicker
        Implements IInputControl, IInputError, IControlClear, IUserModified, ILinkControl

        ''' <summary>
        ''' 他のコントロールのEnabled、Visibleのキーが変わった時に発生するメソッドの追加。
        ''' </summary>
        Public Event EnabledAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Intfs.ILinkControl.EnabledAnyChanged
        Public Event VisibleAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Intfs.ILinkControl.VisibleAnyChanged

        ''' <summary>
        ''' Because this property uses Shadows rather than Overrides, the event is raised only when
        ''' the property is set through a reference typed as this class or ILinkControl; setting
        ''' Enabled through a plain Control reference changes the state silently.
        ''' </summary>
        Public Shadows Property Enabled() As Boolean Implements Intfs.ILinkControl.Enabled
            Get
                Return MyBase.Enabled
            End Get
            Set(ByVal value As Boolean)
                MyBase.Enabled = value
                ' The base value is assigned first so handlers read the new state, and the event
                ' fires on every assignment, even when the value does not change.
                OnEnabledAnyChanged(New System.EventArgs)
            End Set
        End Property

        Public Shadows Property Visible() As Boolean Implements Intfs.ILinkControl.Visible
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
                OnVisibleAnyChanged(New System.EventArgs)
            End Set
        End Property

        Protected Friend Sub OnEnabledAnyChanged(ByVal e As System.EventArgs) Implements Intfs.ILinkControl.OnEnabledAnyChanged
            ' Skipping the event in the designer keeps linked controls from being toggled while a
            ' form is being edited.
            If Me.DesignMode Then Return
            RaiseEvent EnabledAnyChanged(Me, e)
        End Sub
        Protected Friend Sub OnVisibleAnyChanged(ByVal e As System.EventArgs) Implements Intfs.ILinkControl.OnVisibleAnyChanged
            If Me.DesignMode Then Return
            RaiseEvent VisibleAnyChanged(Me, e)
        End Sub

        ''' <summary>
        ''' エラーチェック前に発生するイベント
        ''' </summary>
        Public Event ErrorChecking(ByVal sender As Object, ByVal e As ErrorCheckingEventArgs) Implements Intfs.IInputError.ErrorChecking

        ''' <summary>
        ''' エラーチェック後に発生するイベント
        ''' </summary>
        Public Event ErrorChecked(ByVal sender As Object, ByVal e As ErrorCheckedEventArgs) Implements Intfs.IInputError.ErrorChecked

        ''' <summary>
        '''  キー押下処理(Enter)が発生したときのイベント
        ''' </summary>
        Public Event KeyPressEnter(ByVal sender As Object, ByVal e As KeyPressEnterEventArgs) Implements Intfs.IInputControl.KeyPressEnter


        ''' <summary>
        ''' コントロールをクリア処理の前に発生するイベント
        ''' </summary>
        Public Event ControlClearing(ByVal sender As Object, ByVal e As ControlClearingEventArgs) Implements Intfs.IControlClear.ControlClearing

        ''' <summary>
        ''' コントロールをクリア処理の後に発生するイベント
        ''' </summary>
        Public Event ControlCleared(ByVal sender As Object, ByVal e As ControlClearedEventArgs) Implements Intfs.IControlClear.ControlCleared

        ''' <summary>
        ''' These settings objects are created once per instance and exposed read-only with Content
        ''' serialization, so the designer writes their inner properties instead of replacing the
        ''' objects.
        ''' </summary>
        Private _myControlSetting As New Forms.InputControlSetting

        ''' <summary>
        ''' [ IInputControlインターフェースの定義内容 ]
        ''' 入力関連のコントロール全般での共通設定を行います。
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作"), _
         System.ComponentModel.DefaultValue(False), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Description("入力関連のコントロール全般での共通設定を行います。"), _
         System.ComponentModel.DesignerSerializationVisibility( _
         System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ControlSetting() As InputControlSetting Implements IInputControl.ControlSetting
            Get
                Return _myControlSetting
            End Get
        End Property

        Private _linkControl As New List(Of LinkControlSetteing)
        ''' <summary>
        ''' 他のコントロールのEnabled、Visibleなどを連動させる場合に設定します。
        ''' </summary>
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), _
         System.ComponentModel.Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - 動作")> _
        Public ReadOnly Property LinkControl() As List(Of LinkControlSetteing) Implements Intfs.ILinkControl.LinkControl
            Get
                Return _linkControl
            End Get
        End Property

        ''' <summary>
        ''' ClearErrorItem replaces this object rather than emptying it, so a reference obtained
        ''' from ErrorInfo before a new check keeps the old errors.
        ''' </summary>
        Private _errorInfo As New InputErrorInfo

        ''' <summary>
        ''' エラーチェックに発生したエラーの内容
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property ErrorInfo() As InputErrorInfo Implements IInputError.ErrorInfo
            Get
                Return _errorInfo
            End Get
        End Property

        Private _errorProviderSetting As New InputErrorProviderSetting

        ''' <summary>
        ''' エラープロバイダの表示方法に関するプロパティ
        ''' </summary>
        <ComponentModel.Browsable(True), _
        ComponentModel.Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。"), _
        ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content), _
        ComponentModel.Category("Extend - エラーチェック")> _
        Public ReadOnly Property ErrorProviderSetting() As InputErrorProviderSetting Implements IInputError.ErrorProviderSetting
            Get
                Return _errorProviderSetting
            End Get
        End Property

        Private _errorSetting As New InputErrorSetting

        ''' <summary>
        ''' エラーチェック実行時の各種動作指定
        ''' </summary>
        <ComponentModel.Description("コントロールで処理するエラー処理(動作など)を指定する場合に設定する内容です。"), _
         ComponentModel.Browsable(True), _
         ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content), _
         ComponentModel.Category("Extend - エラーチェック")> _
         Public ReadOnly Property ErrorSetting() As InputErrorSetting Implements IInputError.ErrorSetting
            Get
                Return _errorSetting
            End Get
        End Property


        Private _isControlClear As Boolean = True

        ''' <summary>
        ''' クリア処理に自動で含めたい場合に指定します。
        ''' </summary>
        <System.ComponentModel.Description("自動でクリア処理を行う場合はTrueを設定します。"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DefaultValue(True), _
         System.ComponentModel.Category("Extend - 初期化")> _
        Public Property IsControlClear() As Boolean Implements IControlClear.IsControlClear
            Get
                Return _isControlClear
            End Get
            Set(ByVal value As Boolean)
                _isControlClear = value
            End Set
        End Property

        ''' <summary>
        ''' Today is the only member, and ControlClear handles only that case.
        ''' </summary>
        Public Enum ClearValueList
            ''' <summary>本日日付が設定されます。</summary>
            Today
        End Enum


        Private _clearValue As ClearValueList = ClearValueList.Today

        ''' <summary>
        ''' クリア時に設定する値を指定します。
        ''' </summary>
        <System.ComponentModel.Description("[ IsControlClearプロパティ = True ]が選択されている場合に初期化される内容です"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - 初期化"), _
         System.ComponentModel.DefaultValue(GetType(ClearValueList), "Today")> _
        Public Property ClearValue() As ClearValueList
            Get
                Return _clearValue
            End Get
            Set(ByVal value As ClearValueList)
                _clearValue = value
            End Set
        End Property

        ''' <summary>
        ''' Starts empty, so until UserModifiedReset is called, any enabled and visible control
        ''' reports itself as modified, because a date's text is never empty.
        ''' </summary>
        Private _modifiedValue As String = ""
        ''' <summary>
        ''' ユーザが操作したかどうか(値の使用チェック用
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property UserModified() As Boolean Implements IUserModified.UserModified
            Get
                ' 措置されていない場合、非表示状態の場合は不要とする
                If Not Enabled OrElse Not Visible Then
                    Return False
                End If

                ' 変更されていない場合も不要
                If Me.Value.ToString = _modifiedValue Then Return False

                Return True
            End Get
        End Property

        ''' <summary>
        ''' 入力チェック処理
        ''' </summary>
        Public Function ErrorCheck() As Boolean Implements IInputError.ErrorCheck
            ' Old messages and the provider entry are cleared first, so a cancelled or passing
            ' check leaves nothing stale on screen.
            ClearErrorItem()

            ' エラーチェック前に実行されるイベント
            Dim RaiseEventArgs1 As New ErrorCheckingEventArgs
            RaiseEvent ErrorChecking(Me, RaiseEventArgs1)
            ' Cancelling in ErrorChecking skips the rest of the check and reports success.
            If RaiseEventArgs1.Cancel Then Return True

            If Not MyErrorCheck() Then Return False

            ' エラーチェック後に実行されるイベント
            Dim RaiseEventArgs As New ErrorCheckedEventArgs
            ' Handlers of ErrorChecked report failures by adding strings to ErrorMessage; an empty
            ' list means the check passed.
            RaiseEvent ErrorChecked(Me, RaiseEventArgs)

            If RaiseEventArgs.ErrorMessage.Count > 0 Then
                For Each ErrItem As String In RaiseEventArgs.ErrorMessage
                    _errorInfo.AddError(ErrItem)
                Next

                ' vbCrLf is passed to _errorInfo.Item to build the text shown by the provider,
                ' together with this control's own display settings.
                MyForm.MyErrProvider.SetError(Me, _
                        _errorInfo.Item(vbCrLf), _
                        _errorProviderSetting)

                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' エラーチェックで利用したエラー内容を初期化します
        ''' </summary>
        Public Sub ClearErrorItem() Implements IInputError.ClearErrorItem
            _errorInfo = New InputErrorInfo
            MyForm.MyErrProvider.SetError(Me, "")
        End Sub

        ''' <summary>
        ''' コントロールクリア動作
        ''' </summary>
        Public Sub ControlClear() Implements IControlClear.ControlClear

            ' Errors are cleared before ControlClearing is raised, so they are gone even if a
            ' handler cancels the clear.
            ClearErrorItem()

            Dim RaiseEventArgs1 As New ControlClearingEventArgs
            RaiseEvent ControlClearing(Me, RaiseEventArgs1)
            ' A cancel skips both the value reset and the ControlCleared event.
            If RaiseEventArgs1.Cancel Then Return

            ' When IsControlClear is False the value is kept, but ControlCleared is still raised.
            If Me.IsControlClear Then
                Select Case _clearValue
                    Case ClearValueList.Today
                        ' Today carries a midnight time. The standard picker rejects a value
                        ' outside MinDate to MaxDate, so today must lie within that range.
                        Me.Value = Today
                End Select
            End If

            Dim RaiseEventArgs As New ControlClearedEventArgs
            RaiseEvent ControlCleared(Me, RaiseEventArgs)

        End Sub

        ''' <summary>
        ''' ユーザ変更内容をリセットする
        ''' </summary>
        Public Sub UserModifiedReset() Implements Intfs.IUserModified.UserModifiedReset
            ' Call this after setting the value in code, so that later UserModified reads count
            ' only changes made after this point.
            _modifiedValue = Me.Value.ToString
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)

            If Utility.SharedControl.IsKeyPressEnterOnly(e) Then
                ' Marking the key handled keeps the base picker from acting on Enter.
                e.Handled = True

                ' NoCheck and UserCallOnly skip the check. In every other mode a failed check
                ' returns here, so KeyPressEnter is not raised, focus stays put and the base
                ' handler is not called.
                Select Case ErrorSetting.RunErrorCheck
                    Case EnumType.ControlErrorCheckMode.NoCheck, EnumType.ControlErrorCheckMode.UserCallOnly
                        ' 何もしない
                    Case Else
                        If Not ErrorCheck() Then Return
                End Select

                Dim RaiseEventArgs As New KeyPressEnterEventArgs
                RaiseEvent KeyPressEnter(Me, RaiseEventArgs)

                ' With IsMoveEnterKey set, focus moves forward (wrapping and including nested
                ' controls) unless a handler set MoveCancel. EnterKeyMoveClick still runs in
                ' either case, and the base handler is skipped. Without IsMoveEnterKey, the
                ' handled key falls through to MyBase.OnKeyPress.
                If _myControlSetting.IsMoveEnterKey Then
                    If Not RaiseEventArgs.MoveCancel Then
                        Me.FindForm.SelectNextControl(Me, True, True, True, True)
                    End If
                    Utility.SharedControl.EnterKeyMoveClick(Me.FindForm)
                    Return
                End If

            End If

            MyBase.OnKeyPress(e)

        End Sub


        Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

            Try
                ' Masking with KeyCode drops modifier bits, so Shift+F4 or Ctrl+F4 is also caught
                ' here.
                Select Case keyData And Keys.KeyCode
                    Case Keys.F4
                        If Me.FindForm IsNot Nothing _
                            AndAlso TypeOf Me.FindForm Is FormExBase Then

                            ' On a FormExBase the key is replayed to the form as an up, press and
                            ' down sequence, and True is returned, so the picker does not handle
                            ' F4 itself.
                            DirectCast(Me.FindForm, FormExBase).PerformKeyUp(Keys.F4)
                            DirectCast(Me.FindForm, FormExBase).PerformKeyPress("s"c)
                            DirectCast(Me.FindForm, FormExBase).PerformKeyDown(Keys.F4)

                            Return True
                        End If

                End Select
            Catch ex As Exception
            End Try

            ' Any exception from the form handlers is swallowed and control falls back to the
            ' picker's normal key handling.
            Return MyBase.ProcessDialogKey(keyData)

        End Function

        ''' <summary>
        ''' コントロール固有のエラーチェック
        ''' </summary>
        Private Function MyErrorCheck() As Boolean
            ' Returning True means no control-specific rule rejects the value, so ErrorCheck
            ' always goes on to raise ErrorChecked.
            Return True
        End Function

        ''' <summary>
        ''' エラープロバイダへエラー情報をセット
        ''' </summary>
        Private Sub SetErrorItem(ByVal errMsg As String)
            ' Unlike ErrorCheck, this adds a single message to the ones already collected and
            ' redisplays the full accumulated text.
            _errorInfo.AddError(errMsg)
            MyForm.MyErrProvider.SetError(Me, _
                    _errorInfo.Item(vbCrLf), _
                    _errorProviderSetting)
        End Sub

        Private Function MyForm() As FormExBase
            ' FindForm gives Nothing when the control is not on a form, and DirectCast throws
            ' InvalidCastException when the form is not a FormExBase, so callers of MyErrProvider
            ' need a FormExBase host.
            Return DirectCast(Me.FindForm, Forms.FormExBase)
        End Function

    End Class
End Namespace

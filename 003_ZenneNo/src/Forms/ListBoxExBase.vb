' Extends ListBox with the shared input-control behaviour used across forms: a required-selection
' check, error display, automatic clearing, change tracking and Enter-key navigation. Error
' messages collect in _errorInfo and are shown through the error provider of the hosting form,
' which MyForm casts to FormExBase. ErrorCheck and ControlClear each raise a cancellable "before"
' event, do the built-in work, then raise an "after" event. UserModified compares the current
' selection with the snapshot taken by UserModifiedReset, so that reset must run once the initial
' selection is loaded.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ZenneNo.EnumType
Imports ZenneNo.Errors
Imports ZenneNo.Intfs
Imports ZenneNo.Utility
Imports System.Drawing

Namespace Forms
<ToolboxBitmap(GetType(System.Windows.Forms.ListBox))> _
Public Class ListBoxExBase
    Inherits ListBox
    Implements IInputControl, IInputError, IControlClear, IUserModified, ILinkControl


    ''' <summary>連動するコントロールのEnabledAnyを変更した際に発生する</summary>
    Public Event EnabledAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ILinkControl.EnabledAnyChanged
    ''' <summary>連動するコントロールのVisibleAnyを変更した際に発生する</summary>
    Public Event VisibleAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ILinkControl.VisibleAnyChanged
    ''' <summary>
    ''' Raised by ErrorCheck after the previous errors are cleared and before the built-in check;
    ''' setting Cancel makes the check pass at once.
    ''' </summary>
    Public Event ErrorChecking(ByVal sender As Object, ByVal e As ErrorCheckingEventArgs) Implements IInputError.ErrorChecking
    ''' <summary>
    ''' Raised only after the built-in check passes; any messages handlers put in ErrorMessage turn
    ''' the result into a failure.
    ''' </summary>
    Public Event ErrorChecked(ByVal sender As Object, ByVal e As ErrorCheckedEventArgs) Implements IInputError.ErrorChecked
    ''' <summary>
    ''' Raised from OnKeyPress on a bare Enter, after any automatic error check has passed; handlers
    ''' can set MoveCancel.
    ''' </summary>
    Public Event KeyPressEnter(ByVal sender As Object, ByVal e As KeyPressEnterEventArgs) Implements IInputControl.KeyPressEnter
    ''' <summary>
    ''' Raised after errors are cleared; setting Cancel skips both the selection change and
    ''' ControlCleared.
    ''' </summary>
    Public Event ControlClearing(ByVal sender As Object, ByVal e As ControlClearingEventArgs) Implements IControlClear.ControlClearing
    Public Event ControlCleared(ByVal sender As Object, ByVal e As ControlClearedEventArgs) Implements IControlClear.ControlCleared

#Region "プロパティ"


    ''' <summary>
    ''' OnKeyPress reads IsMoveEnterKey from these settings to decide whether Enter moves focus.
    ''' </summary>
    Private _myControlSetting As New InputControlSetting
    <Category("Extend - 動作")> _
    <System.ComponentModel.DefaultValue(False)> _
    <Browsable(True)> _
    <Description("入力関連のコントロール全般での共通設定を行います。")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ControlSetting() As InputControlSetting Implements IInputControl.ControlSetting
        Get
            Return _myControlSetting
        End Get
    End Property


    ''' <summary>他のコントロールのEnabledやVisibleなどの連動情報を設定します。</summary>
    Private _linkControl As New List(Of LinkControlSetteing)
    ''' <summary>
    ''' The property hands out the same list instance every time, and Content serialization makes
    ''' the designer fill this list rather than replace it.
    ''' </summary>
    <Browsable(True)> _
    <Category("Extend - 動作")> _
    <Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property LinkControl() As List(Of LinkControlSetteing) Implements ILinkControl.LinkControl
        Get
            Return _linkControl
        End Get
    End Property

    ''' <summary>
    ''' Shadows only takes effect when the property is reached through this type or ILinkControl;
    ''' setting Enabled through a plain Control reference does not raise EnabledAnyChanged. Every
    ''' set raises the event, even when the value does not change.
    ''' </summary>
    Public Shadows Property Enabled() As Boolean Implements ILinkControl.Enabled
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
            OnEnabledAnyChanged(New System.EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' Same as Enabled: each set through this type raises VisibleAnyChanged, whether or not the
    ''' value changed.
    ''' </summary>
    Public Shadows Property Visible() As Boolean Implements ILinkControl.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
            OnVisibleAnyChanged(New System.EventArgs)
        End Set
    End Property

    ''' <summary>コントロールのエラー情報を格紐付けます</summary>
    Private _errorInfo As New InputErrorInfo
    ''' <summary>
    ''' ClearErrorItem replaces the backing object, so a reference obtained before a new check keeps
    ''' the old messages.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property ErrorInfo() As InputErrorInfo Implements IInputError.ErrorInfo
        Get
            Return _errorInfo
        End Get
    End Property

    ''' <summary>
    ''' Passed with every SetError call so the provider can show this control's errors its own way.
    ''' </summary>
    Private _errorProviderSetting As New InputErrorProviderSetting
    <Category("Extend - エラーチェック")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。")> _
    Public ReadOnly Property ErrorProviderSetting() As InputErrorProviderSetting Implements IInputError.ErrorProviderSetting
        Get
            Return _errorProviderSetting
        End Get
    End Property

    ''' <summary>
    ''' RunErrorCheck decides whether a bare Enter triggers ErrorCheck in OnKeyPress.
    ''' </summary>
    Private _errorSetting As New InputErrorSetting
    <Category("Extend - エラーチェック")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("コントロールで処理するエラー処理(動作など)を指定する場合に設定する内容です。")> _
    Public ReadOnly Property ErrorSetting() As InputErrorSetting Implements IInputError.ErrorSetting
        Get
            Return _errorSetting
        End Get
    End Property

    ''' <summary>
    ''' When False, ErrorCheck returns True as soon as it finds nothing selected, so ErrorChecked is
    ''' not raised in that case.
    ''' </summary>
    Private _isMustSelect As Boolean = True
    <Category("Extend - エラーチェック")> _
    <Browsable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    <Description("必須選択チェックを行うかを設定します。必須チェックを行う場合はTrueに設定してください。")> _
    Public Property IsMustSelect() As Boolean
        Get
            Return _isMustSelect
        End Get
        Set(ByVal value As Boolean)
            _isMustSelect = value
        End Set
    End Property


    ''' <summary>クリア処理を自動実行を行うか</summary>
    Private _isControlClear As Boolean = True
    ''' <summary>
    ''' When False, ControlClear still clears errors and raises both events but leaves the selection
    ''' untouched.
    ''' </summary>
    <Description("自動でクリア処理を行う場合はTrueを設定します。")> _
    <Category("Extend - 初期化")> _
    <Browsable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property IsControlClear() As Boolean Implements IControlClear.IsControlClear
        Get
            Return _isControlClear
        End Get
        Set(ByVal value As Boolean)
            _isControlClear = value
        End Set
    End Property

    ''' <summary>
    ''' SelectTop carries the value 0, so it is the enum's default value.
    ''' </summary>
    Public Enum ClearValueMode
        ''' <summary>選択解除</summary>
        UnSelect = 1
        ''' <summary>先頭選択</summary>
        SelectTop = 0
    End Enum

    ''' <summary>クリアの内容</summary>
    Private _clearValue As ClearValueMode = ClearValueMode.SelectTop
    ''' <summary>
    ''' ControlClear reads this only when IsControlClear is True.
    ''' </summary>
    <Category("Extend - 初期化")> _
    <Browsable(True)> _
    <Description("[ IsControlClearプロパティ = True ]が選択されている場合に実行されるクリア内容です")> _
    <System.ComponentModel.DefaultValue(GetType(ClearValueMode), "SelectTop")> _
    Public Property ClearValue() As ClearValueMode
        Get
            Return _clearValue
        End Get
        Set(ByVal value As ClearValueMode)
            _clearValue = value
        End Set
    End Property


    ''' <summary>
    ''' Baseline copy of SelectedIndices in their order. It starts empty, so before the first
    ''' UserModifiedReset any selection counts as modified.
    ''' </summary>
    Private _modifiedValue As New List(Of Integer)
    <Browsable(False)> _
    Public ReadOnly Property UserModified() As Boolean Implements IUserModified.UserModified
        Get
            ' A disabled or hidden list never reports a change, whatever is selected.
            If Enabled = False OrElse Visible = False Then Return False
            ' Example: baseline {2,5} and current {2} differ in count, so the result is True. With
            ' current {2,6}, the loop finds 5≠6 and also returns True.
            If SelectedIndices.Count <> _modifiedValue.Count Then Return True

            For chkIdx As Integer = 0 To SelectedIndices.Count - 1
                If SelectedIndices(chkIdx) <> _modifiedValue(chkIdx) Then
                    Return True
                End If
            Next

            Return False
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Design-mode edits do not raise the event, so linked controls are not driven while the form
    ''' is being designed.
    ''' </summary>
    Protected Friend Sub OnEnabledAnyChanged(ByVal e As System.EventArgs) Implements ILinkControl.OnEnabledAnyChanged
        If Me.DesignMode Then Return
        RaiseEvent EnabledAnyChanged(Me, e)
    End Sub

    Protected Friend Sub OnVisibleAnyChanged(ByVal e As System.EventArgs) Implements ILinkControl.OnVisibleAnyChanged
        If Me.DesignMode Then Return
        RaiseEvent VisibleAnyChanged(Me, e)
    End Sub


    ''' <summary>エラーチェック処理を実行します</summary>
    Public Function ErrorCheck() As Boolean Implements IInputError.ErrorCheck
        ' Clearing first stops messages from an earlier check piling up, and it removes the old
        ' error even if a handler later cancels.
        ClearErrorItem()

        '事前追加処理を呼ぶ
        Dim preEvent As New ErrorCheckingEventArgs
        RaiseEvent ErrorChecking(Me, preEvent)
        ' A cancelled check counts as passed, and no error is shown because the errors were just
        ' cleared.
        If preEvent.Cancel = True Then
            Return True
        End If

        ' An optional list with nothing selected passes without MyErrorCheck or ErrorChecked.
        If _isMustSelect = False AndAlso SelectedIndex = -1 Then
            Return True
        End If

        ' MyErrorCheck has already shown its own message, so handlers never see a list that fails
        ' the built-in check.
        If Not MyErrorCheck() Then Return False

        '最後に追加処理を実行する
        Dim aftEvent As New ErrorCheckedEventArgs
        RaiseEvent ErrorChecked(Me, aftEvent)

        ' Handler messages are added after any existing ones and shown together through the form's
        ' provider.
        If aftEvent.ErrorMessage.Count > 0 Then
            Dim errItem As String

            For Each errItem In aftEvent.ErrorMessage
                _errorInfo.AddError(errItem)
            Next

            MyForm.MyErrProvider.SetError(Me, _errorInfo(vbCrLf), _errorProviderSetting)
            Return False
        End If

        Return True
    End Function

    ''' <summary>コントロールのエラー済情報をクリアする</summary>
    Public Sub ClearErrorItem() Implements IInputError.ClearErrorItem
        ' A fresh object rather than an emptied one, which is why ErrorInfo must be read again
        ' after each check.
        _errorInfo = New InputErrorInfo
        MyForm.MyErrProvider.SetError(Me, "")
    End Sub


    ''' <summary>クリア処理を行います</summary>
    Public Sub ControlClear() Implements IControlClear.ControlClear
        ' Stale error marks are removed even when a handler cancels the clear.
        ClearErrorItem()

        'クリア処理の事前イベント
        Dim preEvent As New ControlClearingEventArgs
        RaiseEvent ControlClearing(Me, preEvent)
        If preEvent.Cancel = True Then Return

        If IsControlClear = True Then
            Select Case ClearValue
                Case ClearValueMode.UnSelect
                    Me.ClearSelected()

                Case ClearValueMode.SelectTop
                    ' On an empty list SelectTop does nothing, since setting SelectedIndex to 0
                    ' would throw ArgumentOutOfRangeException.
                    If Me.Items.Count > 0 Then
                        Me.SelectedIndex = 0
                    End If

            End Select
        End If

        'クリア処理の事後イベント
        Dim aftEvent As New ControlClearedEventArgs
        RaiseEvent ControlCleared(Me, aftEvent)
    End Sub

    ''' <summary>ユーザー変更判定をリセットする</summary>
    Public Sub UserModifiedReset() Implements IUserModified.UserModifiedReset
        ' Copies the indices into a new list, so later selection changes do not alter the
        ' baseline.
        _modifiedValue = New List(Of Integer)

        For chkIdx As Integer = 0 To Me.SelectedIndices.Count - 1
            _modifiedValue.Add(Me.SelectedIndices(chkIdx))
        Next
    End Sub

    Public Function IsValueMember(ByVal key As Object) As Boolean
        Return Not GetValueMemberIndex(key) = -1
    End Function

    Public Function GetValueMemberIndex(ByVal key As Object) As Integer
        ' Only data-bound lists are searched; an unbound or empty list always gives -1.
        If Me.DataSource Is Nothing OrElse Me.Items.Count = 0 Then Return -1

        ' The ValueMember property is looked up on the first item's type and then applied to every
        ' item, so all items must share that type.
        Dim rProp As System.Reflection.PropertyInfo = Me.Items(0).GetType.GetProperty(Me.ValueMember)
        ' Each item's value is compared with Equals, so the key's type must match exactly: an
        ' Integer 20 does not equal a Long 20. IndexOf returns the first position of an equal
        ' item. Count runs the whole query, then First runs it again up to the first match.
        ' Example: values 10, 20, 20 with key 20 give indices 1 and 2, and 1 is returned.
        Dim chkCnt As IEnumerable(Of Integer) = _
            (From x As Object In Me.Items _
             Where rProp.GetValue(x, Nothing).Equals(key) _
             Select Me.Items.IndexOf(x))

        If chkCnt.Count = 0 Then
            Return -1
        Else
            Return chkCnt.First
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when no item's ValueMember matches the key.
    ''' </summary>
    Public Function GetValueMemberItem(ByVal key As Object) As Object
        Dim chkIdx As Integer = GetValueMemberIndex(key)

        If chkIdx = -1 Then
            Return Nothing
        Else
            Return Me.Items(chkIdx)
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string when no item matches. DirectCast requires the DisplayMember property
    ''' to be a String.
    ''' </summary>
    Public Function GetValueMemberDisplayMember(ByVal key As Object) As String
        Dim chkIdx As Integer = GetValueMemberIndex(key)

        If chkIdx = -1 Then
            Return ""
        Else
            Return DirectCast(SharedReflection.GetProperty(Me.Items(chkIdx), Me.DisplayMember), String)
        End If
    End Function


    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        'Enterキーが押されているか
        If SharedControl.IsKeyPressEnterOnly(e) Then
            'AcceptButton = Trueの場合に反応する動作を抑止する
            e.Handled = True

            ' The automatic check runs unless the mode is NoCheck or UserCallOnly. A failure
            ' leaves focus here and skips the base handler, and Handled is already True.
            If ErrorSetting.RunErrorCheck <> EnumType.ControlErrorCheckMode.NoCheck _
            AndAlso ErrorSetting.RunErrorCheck <> EnumType.ControlErrorCheckMode.UserCallOnly _
            AndAlso Not ErrorCheck() Then
                Exit Sub
            End If

            'キー押下処理(EventArgs内に移動キャンセルを格納)
            Dim keyEvent As New KeyPressEnterEventArgs
            RaiseEvent KeyPressEnter(Me, keyEvent)

            'キーによるコントロール移動処理
            If _myControlSetting.IsMoveEnterKey Then
                ' EnterKeyMoveClick still runs when a handler cancels the move.
                If Not keyEvent.MoveCancel Then
                    ' Moves focus forward to the next tab stop, looking into nested containers and
                    ' wrapping at the end.
                    Me.FindForm.SelectNextControl(Me, True, True, True, True)
                End If

                SharedControl.EnterKeyMoveClick(Me.FindForm)
                ' Exiting here keeps the base KeyPress event from firing for Enter. When
                ' IsMoveEnterKey is False, Enter falls through with Handled set to True.
                Exit Sub
            End If
        End If

        MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>エラーチェックの処理です</summary>
    Private Function MyErrorCheck() As Boolean
        ' The only built-in rule: a required list must have a selection. The message text comes
        ' from the hosting form.
        If _isMustSelect AndAlso SelectedIndex = -1 Then
            SetErrorItem(MyForm.MyErrMessage.ErrMsgMustSelect)
            Return False
        End If

        Return True
    End Function

    ''' <summary>エラー表示の設定を実行します</summary>
    Private Sub SetErrorItem(ByVal errMsg As String)
        ' Adds to the messages already collected and shows all of them together.
        _errorInfo.AddError(errMsg)
        MyForm.MyErrProvider.SetError(Me, _errorInfo(vbCrLf), _errorProviderSetting)
    End Sub

    Private Function MyForm() As FormExBase
        ' FindForm returns Nothing when the list is not on a form, and the cast requires a
        ' FormExBase host.
        Return CType(Me.FindForm, FormExBase)
    End Function

End Class
End Namespace

' Extends the standard radio button so it fits the ZenneNo input framework. Setting Enabled or
' Visible raises change events that linked controls can follow. ErrorCheck runs a fixed pipeline:
' clear old errors, raise ErrorChecking, run the control's own check, raise ErrorChecked, and show
' any collected messages through the parent form's error provider. ControlClear resets Checked to
' a configured value. UserModified compares Checked against a snapshot taken by UserModifiedReset.
' The Enter key can run the error check and move focus. The error paths reach the provider through
' MyForm, so the host form must be a FormExBase.
Imports ZenneNo.Errors
Imports ZenneNo.Intfs

Namespace Forms

    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.RadioButton))> _
    Public Class RadioButtonExBase
        Inherits System.Windows.Forms.RadioButton
        Implements IInputControl
        Implements IInputError
        Implements IControlClear
        Implements IUserModified
        Implements ILinkControl

        ''' <summary>
        ''' Shared by the ControlSetting property and OnKeyPress, which reads IsMoveEnterKey from it
        ''' to decide whether Enter moves focus.
        ''' </summary>
        Private _myControlSetting As New InputControlSetting

#Region "入力連携処理 ： ILinkControl"

        <System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - 動作"), _
         System.ComponentModel.Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。"), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property LinkControl() As List(Of LinkControlSetteing) Implements ILinkControl.LinkControl
            Get
                Return _linkControl
            End Get
        End Property
        ''' <summary>
        ''' Created once per control and never replaced, so the designer can serialize its entries
        ''' as content through the read-only property.
        ''' </summary>
        Private _linkControl As New List(Of LinkControlSetteing)

        Public Event EnabledAnyChanged(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Implements ILinkControl.EnabledAnyChanged

        ''' <summary>
        ''' Declared with Overloads and not Overrides, so it hides the base property. Only
        ''' assignments made through a variable typed as this class (or the ILinkControl interface)
        ''' raise EnabledAnyChanged. Assigning through a Control or RadioButton reference changes
        ''' the state without raising the event.
        ''' </summary>
        Public Overloads Property Enabled() As Boolean Implements ILinkControl.Enabled
            Get
                Return MyBase.Enabled
            End Get
            Set(ByVal value As Boolean)
                MyBase.Enabled = value

                ' The event is raised after the base value is set, so handlers that read Enabled
                ' see the new state.
                OnEnabledAnyChanged(New System.EventArgs)
            End Set
        End Property

        Protected Friend Sub OnEnabledAnyChanged(ByVal e As System.EventArgs) Implements ILinkControl.OnEnabledAnyChanged

            ' Skipped in the designer so linked-control handlers don't change other controls while
            ' the form is being edited.
            If Me.DesignMode Then
                Exit Sub
            End If

            RaiseEvent EnabledAnyChanged(Me, e)
        End Sub

        Public Event VisibleAnyChanged(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Implements ILinkControl.VisibleAnyChanged

        ''' <summary>
        ''' Hides the base Visible in the same way as Enabled, so only assignments through this type
        ''' raise VisibleAnyChanged.
        ''' </summary>
        Public Overloads Property Visible() As Boolean Implements ILinkControl.Visible
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value

                OnVisibleAnyChanged(New System.EventArgs)
            End Set
        End Property

        Protected Friend Sub OnVisibleAnyChanged(ByVal e As System.EventArgs) Implements ILinkControl.OnVisibleAnyChanged

            If Me.DesignMode Then
                Exit Sub
            End If

            RaiseEvent VisibleAnyChanged(Me, e)
        End Sub


#End Region

#Region "エラー処理 ： IInputError"
        Public Event ErrorChecking(ByVal sender As Object, _
                                   ByVal e As ErrorCheckingEventArgs) Implements IInputError.ErrorChecking
        Public Event ErrorChecked(ByVal sender As Object, _
                                   ByVal e As ErrorCheckedEventArgs) Implements IInputError.ErrorChecked

        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property ErrorInfo() As ZenneNo.Errors.InputErrorInfo Implements IInputError.ErrorInfo
            Get
                Return _errorInfo
            End Get
        End Property
        ''' <summary>
        ''' ClearErrorItem replaces this instance with a new one. An InputErrorInfo obtained from
        ''' ErrorInfo before a clear no longer reflects later errors, so callers should read
        ''' ErrorInfo again.
        ''' </summary>
        Private _errorInfo As New ZenneNo.Errors.InputErrorInfo

        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - エラーチェック"), _
         System.ComponentModel.Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。")> _
        Public ReadOnly Property ErrorProviderSetting() As ZenneNo.Errors.InputErrorProviderSetting Implements IInputError.ErrorProviderSetting
            Get
                Return _errorProviderSetting
            End Get
        End Property
        Private _errorProviderSetting As New ZenneNo.Errors.InputErrorProviderSetting

        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Category("Extend - エラーチェック"), _
         System.ComponentModel.Description("コントロールで処理するエラー処理(動作など)を指定する場合に設定する内容です。")> _
        Public ReadOnly Property ErrorSetting() As ZenneNo.Errors.InputErrorSetting Implements IInputError.ErrorSetting
            Get
                Return _errorSetting
            End Get
        End Property
        Private _errorSetting As New ZenneNo.Errors.InputErrorSetting

        ''' <summary>
        ''' Returns True when the control passes. The return is True immediately when an
        ''' ErrorChecking handler sets Cancel, and False when MyErrorCheck fails or any ErrorChecked
        ''' handler adds messages. For example, if a handler adds two messages, both go into the
        ''' fresh error info, the provider shows them together, and the result is False.
        ''' </summary>
        Public Function ErrorCheck() As Boolean Implements IInputError.ErrorCheck

            ' 発生中のエラーを全て削除(全クリア)
            ClearErrorItem()

            ' エラーチェック前に処理を行う場合は、次の機構を使用する(コントロール独自の使用方法)
            Dim myErrorCheckingEA As New ErrorCheckingEventArgs
            ' Handlers run after the old errors are cleared, so a cancel leaves the control with
            ' no error shown.
            RaiseEvent ErrorChecking(Me, myErrorCheckingEA)

            ' コントロール毎の処理 ・ エラーチェック(全てのエラー処理もここで発生)
            If myErrorCheckingEA.Cancel Then
                Return True
            End If

            If Not MyErrorCheck() Then
                Return False
            End If

            ' エラーチェックを行った後に処理を行う場合は、次の機構を使用する(コントロール独自の使用方法)
            Dim myErrorCheckedEA As New ErrorCheckedEventArgs
            RaiseEvent ErrorChecked(Me, myErrorCheckedEA)

            ' Only messages added by ErrorChecked handlers reach this block, because MyErrorCheck
            ' adds no errors for this control.
            If 0 < myErrorCheckedEA.ErrorMessage.Count Then

                ' ビヘイビア独自のエラーが存在している場合にエラーを設定
                For Each myError As String In myErrorCheckedEA.ErrorMessage
                    _errorInfo.AddError(myError)
                Next

                ' エラーの設定
                MyForm.MyErrProvider.SetError(Me, _
                                              _errorInfo.Item(vbCrLf), _
                                              _errorProviderSetting)

                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Called at the start of both ErrorCheck and ControlClear. It needs a FormExBase host
        ''' because it goes through MyForm to reach the shared error provider.
        ''' </summary>
        Public Sub ClearErrorItem() Implements IInputError.ClearErrorItem

            _errorInfo = New ZenneNo.Errors.InputErrorInfo

            MyForm.MyErrProvider.SetError(Me, _
                                          "")
        End Sub

#End Region

#Region "コントロールクリア ： IControlClear"

        Public Event ControlClearing(ByVal sender As Object, ByVal e As ControlClearingEventArgs) Implements IControlClear.ControlClearing
        Public Event ControlCleared(ByVal sender As Object, ByVal e As ControlClearedEventArgs) Implements IControlClear.ControlCleared

        <System.ComponentModel.Browsable(True), _
         System.ComponentModel.DefaultValue(False), _
         System.ComponentModel.Category("Extend - 初期化"), _
         System.ComponentModel.Description("自動でクリア処理を行う場合はTrueを設定します。")> _
        Public Property IsControlClear() As Boolean Implements IControlClear.IsControlClear
            Get
                Return _isControlClear
            End Get
            Set(ByVal value As Boolean)
                _isControlClear = value
            End Set
        End Property
        Private _isControlClear As Boolean = False

        <System.ComponentModel.Browsable(True), _
         System.ComponentModel.DefaultValue(False), _
         System.ComponentModel.Category("Extend - 初期化"), _
         System.ComponentModel.Description("[ IsControlClearプロパティ = True ]が選択されている場合にCheckedに設定される値です")> _
        Public Property ClearValue() As Boolean
            Get
                Return _clearValue
            End Get
            Set(ByVal value As Boolean)
                _clearValue = value
            End Set
        End Property
        Private _clearValue As Boolean = False

        ''' <summary>
        ''' Cancelling in ControlClearing leaves Checked untouched and suppresses ControlCleared.
        ''' With IsControlClear False, nothing is changed but ControlCleared is still raised.
        ''' </summary>
        Public Sub ControlClear() Implements IControlClear.ControlClear

            ' クリア中に発生してしまったエラーを全てクリア
            ClearErrorItem()

            ' クリア先に処理を行う必要がある場合の処理
            Dim myControlClearingEA As New ControlClearingEventArgs
            RaiseEvent ControlClearing(Me, myControlClearingEA)

            ' コントロール設定のクリア(クリアをキャンセルされた場合は、ここで処理終了)
            If myControlClearingEA.Cancel Then
                Exit Sub
            End If

            If Me.IsControlClear Then
                ' Setting Checked to True on an auto-check radio button also unchecks the other
                ' radio buttons in the same container, so clearing one control can change its
                ' siblings.
                Me.Checked = _clearValue
            End If

            ' 処理が終了している場合は、終了を通知する
            RaiseEvent ControlCleared(Me, New ControlClearedEventArgs)

        End Sub

#End Region

#Region "ユーザー変更チェック ： IUserModified"
        ''' <summary>
        ''' Returns False while the control is disabled or hidden, whatever its Checked value.
        ''' Otherwise it compares Checked with the last snapshot.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property UserModified() As Boolean Implements IUserModified.UserModified
            Get
                If Not Me.Enabled OrElse Not Me.Visible Then
                    Return False
                End If

                If Me.Checked = _modifiedValue Then
                    Return False
                End If

                Return True
            End Get
        End Property

        Public Sub UserModifiedReset() Implements IUserModified.UserModifiedReset
            _modifiedValue = Me.Checked
        End Sub

        ''' <summary>
        ''' Starts False, so a control that is checked when loaded reports UserModified = True until
        ''' UserModifiedReset is called.
        ''' </summary>
        Private _modifiedValue As Boolean = False

#End Region

#Region "バインドの設定 ： Binding"

        ''' <summary>
        ''' Only stores the mode; the binding itself is not carried out in this class.
        ''' </summary>
        <System.ComponentModel.Category("Extend - バインド"), _
         System.ComponentModel.Description("バインドモードを設定します。" & _
                                           "SingleBind ･･･ プロパティと１対１でバインドします。" & _
                                           "GroupKeyBind ･･･ １つのプロパティと１対Ｎで指定キーが一致するものをチェックＯＮとしてバインドします。" & _
                                                            "また、チェックＯＮの指定キーをバインド先のプロパティに反映します。")> _
        <System.ComponentModel.DefaultValue(GetType(RadioButtonExBase.BindModeList), "SingleBind")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property bindMode() As BindModeList

            Get
                Return _bindMode
            End Get
            Set(ByVal value As BindModeList)
                _bindMode = value
            End Set
        End Property
        Private _bindMode As BindModeList = BindModeList.SingleBind

        Public Enum BindModeList
            SingleBind = 0
            GroupKeyBind = 1
        End Enum

        <System.ComponentModel.Category("Extend - バインド"), _
         System.ComponentModel.DefaultValue(""), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.Description("グループでのバインドを行う場合にチェックＯＮにするキー値を設定します。")> _
        Public Property BindKey() As String
            Get
                Return _bindKey
            End Get
            Set(ByVal value As String)
                _bindKey = value
            End Set
        End Property
        Private _bindKey As String = ""

#End Region

#Region "コントロール個別インスタンスの作成"

#End Region

#Region "コントロール個別イベントの処理 ； base"

        ''' <summary>
        ''' Only a lone Enter key is intercepted; other keys go straight to the base handler. Enter
        ''' is marked handled in every case. A failed error check stops everything, including
        ''' KeyPressEnter and the focus move. When Enter-move is on, the base handler is skipped.
        ''' Otherwise the base handler still runs, but with Handled already set.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)

            If ZenneNo.Utility.SharedControl.IsKeyPressEnterOnly(e) Then

                ' EnterKeyが呼ばれた場合の処理
                e.Handled = True

                ' エンターによるエラーチェックを行うモードでエラーが発生した場合は、ここで処理終了
                If Not Me.ErrorSetting.RunErrorCheck = ZenneNo.EnumType.ControlErrorCheckMode.NoCheck AndAlso _
                   Not Me.ErrorSetting.RunErrorCheck = ZenneNo.EnumType.ControlErrorCheckMode.UserCallOnly Then
                    ' The check runs for every mode except NoCheck and UserCallOnly.
                    If Not ErrorCheck() Then
                        Exit Sub
                    End If
                End If

                ' エンターキーのイベントがある場合は、ここで処理を行う
                Dim myKeyPressEnterEA As New KeyPressEnterEventArgs

                RaiseEvent KeyPressEnter(Me, myKeyPressEnterEA)

                If _myControlSetting.IsMoveEnterKey Then

                    ' エンターキーによる移動の設定がされている場合の処理

                    ' エンターキーの移動がキャンセルされていない場合
                    If Not myKeyPressEnterEA.MoveCancel Then
                        ' The arguments move forward through tab-stop controls, including nested
                        ' containers, and wrap around at the end of the form.
                        Me.FindForm.SelectNextControl(Me, _
                                                      True, _
                                                      True, _
                                                      True, _
                                                      True)
                    End If

                    ' Runs even when the move was cancelled, as long as Enter-move mode is on.
                    ZenneNo.Utility.SharedControl.EnterKeyMoveClick(Me.FindForm)

                    Exit Sub
                End If

            End If

            MyBase.OnKeyPress(e)
        End Sub

        ' エンターキー押下時に処理を実行したい場合
        Public Event KeyPressEnter(ByVal sender As Object, ByVal e As KeyPressEnterEventArgs) Implements IInputControl.KeyPressEnter

        <System.ComponentModel.Browsable(True), _
         System.ComponentModel.Description("入力関連のコントロール全般での共通設定を行います。"), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), _
         System.ComponentModel.DefaultValue(False), _
         System.ComponentModel.Category("Extend - 動作")> _
        Public ReadOnly Property ControlSetting() As InputControlSetting Implements IInputControl.ControlSetting
            Get
                Return _myControlSetting
            End Get
        End Property

#End Region

#Region "コントロール個別処理 ： 実装"

#Region "エラー処理"
        ''' <summary>
        ''' Always passes. ErrorCheck therefore never stops here, and its result depends only on the
        ''' ErrorChecking and ErrorChecked handlers.
        ''' </summary>
        Private Function MyErrorCheck() As Boolean

            Return True

        End Function

        Private Sub SetErrorItem(ByVal errMsg As String)
            ' エラープロバイダにエラー情報を設定
            _errorInfo.AddError(errMsg)

            MyForm.MyErrProvider.SetError(Me, _
                                          _errorInfo.Item(vbCrLf), _
                                          _errorProviderSetting)
        End Sub


#End Region


#End Region

#Region "画面スーパークラス取得"

        ''' <summary>
        ''' Returns Nothing when the control is not on a form. If the form is not a FormExBase, the
        ''' CType conversion fails at run time. Either way, the callers' access to MyErrProvider
        ''' cannot succeed, so this control must sit on a FormExBase.
        ''' </summary>
        Private Function MyForm() As FormExBase
            ' System.Windows.Forms.FormをFormExBase型にキャストし返す 
            Return CType(Me.FindForm, FormExBase)
        End Function
#End Region


    End Class

End Namespace

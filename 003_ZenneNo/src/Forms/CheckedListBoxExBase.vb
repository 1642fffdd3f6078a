' Extends the Windows Forms checked list box so that each row carries a key and an attached data
' object, and adds hooks for error checking, automatic clearing, change tracking and Enter-key
' navigation. Rows come from ItemAdd or are rebuilt from DataSourceEx by reflection. The row text
' in Items and the key and data in the internal DictionaryList are kept at the same index, and
' every key-based lookup depends on that pairing. UserModifiedReset takes a snapshot of the
' checked keys, and UserModified compares the current checked keys with it. ErrorCheck and
' ControlClear first clear the current error and then raise a cancelable event before doing their
' own work. Both reach the error provider through the hosting FormExBase.
Imports ZenneNo.Intfs
Imports ZenneNo.Utility
Imports System.Collections.Generic
Namespace Forms

    ''' <summary>
    ''' Shows the standard CheckedListBox icon for this control in the designer toolbox.
    ''' </summary>
    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.CheckedListBox))> _
Public Class CheckedListBoxExBase
    Inherits System.Windows.Forms.CheckedListBox
    Implements IInputControl
    Implements IControlClear, IUserModified
    Implements IInputError
    Implements ILinkControl

#Region "プロパティ・内部変数"

    ''' <summary>
    ''' Selected through ClearType and read by ControlClear. DataSourceClear goes through the
    ''' DataSourceEx setter, so it also removes every row, while the two check modes keep the rows
    ''' and change only their states.
    ''' </summary>
    Public Enum ClearTypeList
        ''' <summary>
        ''' 全部にチェックを付ける
        ''' </summary>
        ''' <remarks></remarks>
        CheckedAll

        ''' <summary>
        ''' すべてチェックを無しの状態にする
        ''' </summary>
        ''' <remarks></remarks>
        UnCheckedAll

        ''' <summary>
        ''' データソースをクリアする
        ''' </summary>
        ''' <remarks></remarks>
        DataSourceClear
    End Enum

#Region "LinkControl"
    ''' <summary>
    ''' コントロールの有効／無効、表示／非表示を他のコントロールと連動する場合の情報を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。")> _
    <System.ComponentModel.Category("Extend - 動作")> _
    Public ReadOnly Property LinkControl() As List(Of LinkControlSetteing) Implements ILinkControl.LinkControl
        Get
            ' The same list instance is returned on every read and is never replaced. The
            ' designer's Content serialization and callers therefore add entries to it in place.
            Return Me._linkControl
        End Get
    End Property

    ''' <summary>
    ''' Enabledプロパティの値が変わった場合に発生します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Enabledプロパティに値が設定された時(同じ場合は除く)に発生します。</remarks>
    Public Event EnabledAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ILinkControl.EnabledAnyChanged

    ''' <summary>
    ''' Visibleプロパティの値が変わった場合に発生します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Visibleプロパティに値が設定された時(同じ場合は除く)に発生します。</remarks>
    Public Event VisibleAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ILinkControl.VisibleAnyChanged

    ''' <summary>
    ''' Enabled プロパティの値を取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Property Enabled() As Boolean Implements ILinkControl.Enabled
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            ' The base value is set before the event, so handlers read the new state. Overloads
            ' hides the base member by signature, so setting Enabled through a Control reference
            ' raises no event.
            ' MyBase.Enabled also reads the parent's state, so the value is always set and only
            ' the event is left out when the value reads the same.
            Dim isChanged As Boolean = (MyBase.Enabled <> value)
            MyBase.Enabled = value
            If isChanged Then OnEnabledAnyChanged(New EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' Visibleプロパティの値を取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Property Visible() As Boolean Implements ILinkControl.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
            ' Unlike the Enabled setter, this setter makes no comparison, so VisibleAnyChanged is
            ' raised on every assignment, including one that repeats the current value.
            OnVisibleAnyChanged(New EventArgs)
        End Set

    End Property


    Protected Friend Overloads Sub OnEnabledAnyChanged(ByVal e As EventArgs) Implements ILinkControl.OnEnabledAnyChanged

        ' At design time no event is raised, so linked controls are not toggled while the form is
        ' being edited in the designer.
        If Me.DesignMode Then Exit Sub
        RaiseEvent EnabledAnyChanged(Me, e)
    End Sub

    Protected Friend Overloads Sub OnVisibleAnyChanged(ByVal e As EventArgs) Implements ILinkControl.OnVisibleAnyChanged
        ' Uses the same design-time guard as OnEnabledAnyChanged.
        If Me.DesignMode Then Exit Sub
        RaiseEvent VisibleAnyChanged(Me, e)
    End Sub

#End Region

#Region "IInputError"

    ''' <summary>
    ''' エラーチェック処理で独自でエラーチェックを行う場合(ErrorSetting.RunErrorCheckにNoCheck,CallOnlyが指定された場合)に使用します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>ユーザーが処理に任す場合に発生します。<br />
    '''          戻り値にTrueを設定するとエラーチェック自体を行わないことになります。</remarks>
    Public Event ErrorChecking(ByVal sender As Object, ByVal e As ErrorCheckingEventArgs) Implements IInputError.ErrorChecking

    ''' <summary>
    ''' エラーチェック後に発生します(ErrorSetting.RunErrorCheckの設定に関係なく発生)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event ErrorChecked(ByVal sender As Object, ByVal e As ErrorCheckedEventArgs) Implements IInputError.ErrorChecked

#End Region

#Region "IInputControl"

    ''' <summary>
    ''' Enter接続追加などの設定
    ''' </summary>
    ''' <remarks></remarks>
    Dim _myControlSetting As New InputControlSetting()

    ''' <summary>
    ''' KeyDown時にチェック内容を反転させる場合に利用します（Ctrl+A）
    ''' </summary>
    ''' <remarks></remarks>
    Dim _keyDownCheckStateChange As Boolean = True


    ''' <summary>
    ''' KeyPress事象発生時に行う処理を設定します(ユーザーのみに任す場合は、ErrorCheckを含めた処理を行います)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event KeyPressEnter(ByVal sender As Object, ByVal e As KeyPressEnterEventArgs) Implements IInputControl.KeyPressEnter

    ''' <summary>
    ''' 入力関連のコントロール全般での共通設定を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Extend - 動作")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
    <System.ComponentModel.Description("入力関連のコントロール全般での共通設定を行います。")> _
    Public ReadOnly Property ControlSetting() As InputControlSetting Implements IInputControl.ControlSetting
        Get
            ' Returns one settings instance for the control's lifetime. OnKeyPress reads
            ' IsMoveEnterKey from it on each Enter press.
            Return Me._myControlSetting
        End Get
    End Property

    ''' <summary>
    ''' Ctrl+Aですべてチェック／未チェックを行うかを取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Extend - 動作")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("[ Ctrl+A ]ですべてチェック／未チェックを行うにはTrueを設定してください。")> _
    Public Property KeyDownCheckStateChange() As Boolean
        Get
            Return Me._keyDownCheckStateChange
        End Get
        Set(ByVal value As Boolean)
            ' OnKeyDown reads this value on each key press, so a change takes effect at the next
            ' Ctrl+A.
            Me._keyDownCheckStateChange = value
        End Set
    End Property

#End Region

#Region "IInputError"

    ''' <summary>
    ''' Backs LinkControl. It is created with the instance and filled in place, and it is never
    ''' reassigned.
    ''' </summary>
    Dim _linkControl As New List(Of LinkControlSetteing)

    ''' <summary>
    ''' エラー情報に関する情報を設定します。
    ''' </summary>
    ''' <remarks></remarks>
    Dim _errorInfo As New ZenneNo.Errors.InputErrorInfo()

    ''' <summary>
    ''' IsMustChecked時にチェックが無しの場合はエラーとする(チェックの判定はチェック個数が０とする)
    ''' </summary>
    ''' <remarks></remarks>
    Dim _isMustChecked As Boolean = False

    ''' <summary>
    ''' エラープロバイダの設定
    ''' </summary>
    ''' <remarks></remarks>
    Dim _errorProviderSetting As New ZenneNo.Errors.InputErrorProviderSetting()

    ''' <summary>
    ''' 活動そのものに関する設定
    ''' </summary>
    ''' <remarks></remarks>
    Dim _errorSetting As New ZenneNo.Errors.InputErrorSetting()

    ''' <summary>
    ''' 自動クリアの場合に自体のクリアを行うか
    ''' </summary>
    ''' <remarks></remarks>
    Dim _isControlClear As Boolean = True

    ''' <summary>
    ''' 自動クリア時に初期化で行う内容
    ''' </summary>
    ''' <remarks></remarks>
    Dim _clearTypeList As ClearTypeList = ClearTypeList.UnCheckedAll

    ''' <summary>
    ''' 現在のエラー情報を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ErrorInfo() As ZenneNo.Errors.InputErrorInfo Implements IInputError.ErrorInfo
        Get
            ' ClearErrorItem replaces the returned instance, so a reference obtained before the
            ' next ErrorCheck or ControlClear keeps the old errors rather than the current ones.
            Return Me._errorInfo
        End Get
    End Property

    ''' <summary>
    ''' １つ以上のチェック状態が必要かを取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("１つ以上のチェック状態が必要な場合はTrueに設定してください。すべて未チェックをエラーとする意味。")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - エラーチェック")> _
    Public Property IsMustChecked() As Boolean
        Get
            Return Me._isMustChecked
        End Get
        Set(ByVal value As Boolean)
            Me._isMustChecked = value
        End Set
    End Property

    ''' <summary>
    ''' エラープロバイダの表示方法の設定を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
    <System.ComponentModel.Category("Extend - エラーチェック")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。")> _
    Public ReadOnly Property ErrorProviderSetting() As ZenneNo.Errors.InputErrorProviderSetting Implements IInputError.ErrorProviderSetting
        Get
            ' Passed to MyErrProvider.SetError each time an error is shown for this control.
            Return Me._errorProviderSetting
        End Get
    End Property

    ''' <summary>
    ''' エラー処理の設定を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - エラーチェック")> _
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
    <System.ComponentModel.Description("コントロールで処理するエラー処理(動作など)を指定する場合に設定する内容です。")> _
    Public ReadOnly Property ErrorSetting() As ZenneNo.Errors.InputErrorSetting Implements IInputError.ErrorSetting
        Get
            ' OnKeyPress reads RunErrorCheck from this object to decide whether Enter runs
            ' ErrorCheck, and ErrorCheck hands it to SharedControl.IsNeedControlAutoCheck.
            Return Me._errorSetting
        End Get
    End Property

    ''' <summary>
    ''' 自動でクリア処理を行うかを取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Extend - 初期化")> _
    <System.ComponentModel.Description("自動でクリア処理を行う場合はTrueを設定します。")> _
    Public Property IsControlClear() As Boolean Implements IControlClear.IsControlClear
        Get
            Return Me._isControlClear
        End Get
        Set(ByVal value As Boolean)
            ' When False, ControlClear still clears the error and raises both of its events, but
            ' leaves rows and check states alone.
            Me._isControlClear = value
        End Set
    End Property

    ''' <summary>
    ''' 自動でクリア処理が行われた場合の動作を取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Extend - 初期化")> _
    <System.ComponentModel.Description("自動でクリア処理が行われた場合の動作を設定します")> _
    <System.ComponentModel.DefaultValue(GetType(ClearTypeList), "UnCheckedAll")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property ClearType() As ClearTypeList
        Get
            Return Me._clearTypeList
        End Get
        Set(ByVal value As ClearTypeList)
            ' ControlClear reads this value only when IsControlClear is True.
            Me._clearTypeList = value
        End Set
    End Property

#End Region

#Region "IControlClear"

    ''' <summary>
    ''' インスタンスを破棄する直前に行うコントロールの他に依存した値を消去する場合の処理をユーザーに委ねる場合に発生します。
    ''' <para>コントロールの初期値設定などForm.LoadやForm.Shownイベントより処理する必要がある場合はShownイベントを利用する必要があります。</para>
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>戻り値にTrueを設定するとインスタンスの破棄は行わなくなります。</remarks>
    Public Event ControlClearing(ByVal sender As Object, ByVal e As ControlClearingEventArgs) Implements IControlClear.ControlClearing
    ''' <summary>
    ''' コントロールがインスタンスの破棄を行った後に発生します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event ControlCleared(ByVal sender As Object, ByVal e As ControlClearedEventArgs) Implements IControlClear.ControlCleared

#End Region

#Region "extended property"

    ''' <summary>
    ''' IListインターフェースを実装したデータソースを取得または設定します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(IList), Nothing)> _
    <System.ComponentModel.Description("IListインターフェースを実装したデータソースを取得または設定します")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - データ")> _
    Public Property DataSourceEx() As IList
        Get
            Return Me._dataSourceEx
        End Get
        Set(ByVal value As IList)
            ' Assigning rebuilds all rows at once through SetupForDataSource, even when the same
            ' list is assigned again, so every check state is lost. DisplayMemberEx and
            ' ValueMemberEx must already be set, because their own setters do not rebuild.
            Me._dataSourceEx = value
            SetupForDataSource()
        End Set
    End Property
    ''' <summary>
    ''' While this is Nothing, SetupForDataSource leaves the list empty.
    ''' </summary>
    Dim _dataSourceEx As IList = Nothing

    ''' <summary>
    ''' 項目として表示するデータソースプロパティを取得または設定します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Description("項目として表示するデータソースプロパティを取得または設定します")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - データ")> _
    Public Property DisplayMemberEx() As String
        Get
            Return _displayMemberEx
        End Get
        Set(ByVal value As String)
            ' The value is only stored. Existing rows keep their text until DataSourceEx is
            ' assigned again.
            Me._displayMemberEx = value
        End Set
    End Property
    Dim _displayMemberEx As String = ""


    ''' <summary>
    ''' 項目の実際の値として使用するデータソースプロパティを取得または設定します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Description("項目の実際の値として使用するデータソースプロパティを取得または設定します")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - データ")> _
    Public Property ValueMemberEx() As String
        Get
            Return Me._valueMemberEx
        End Get
        Set(ByVal value As String)
            ' As with DisplayMemberEx, the new value takes effect at the next DataSourceEx
            ' assignment.
            Me._valueMemberEx = value
        End Set
    End Property
    Dim _valueMemberEx As String = ""

#End Region

#Region "extend variant"

    ''' <summary>
    ''' 内部的に使用する初期値を保持するための変数
    ''' </summary>
    ''' <remarks></remarks>
    Dim _modifiedValue As New ArrayList()

    ''' <summary>
    ''' 項目のKeyと関連データを保持するための変数
    ''' </summary>
    ''' <remarks></remarks>
    Dim _myDataSourceList As New ZenneNo.Collections.DictionaryList(Of Object, Object)()
#End Region

#End Region

#Region "IUserModified"

    ''' <summary>
    ''' ユーザーが変更を行ったかを返します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property UserModified() As Boolean Implements IUserModified.UserModified
        Get
            ' A disabled or hidden control never reports a change, whatever its check states are.
            If Not Me.Enabled OrElse Not Me.Visible Then Return False

            ' Gets the keys of the checked rows in row order, which is the same form
            ' UserModifiedReset stores, so the two lists can be compared position by position.
            Dim _checkItem As ArrayList = Me.GetAllItemCheckState(CheckState.Checked)
            ' Example: with snapshot [10, 30] and current [10], the counts differ and a change is
            ' reported at once.
            If _checkItem.Count <> _modifiedValue.Count Then Return True

            Dim _i As Integer
            For _i = 0 To _checkItem.Count - 1
                ' Order matters. Snapshot [10, 30] against current [10, 20] stops at index 1 and
                ' returns True.
                If Not _checkItem(_i).Equals(_modifiedValue(_i)) Then Return True
            Next

            ' Reached when both lists have the same count and the same key at each position. This
            ' includes the case where nothing is checked and the snapshot is empty.
            Return False
        End Get
    End Property


#End Region

#Region "IInputError"


    ''' <summary>
    ''' エラーチェックの処理を行います。エラー時はError情報の設定も行います。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ErrorCheck() As Boolean Implements IInputError.ErrorCheck
        'エラー情報の消去
        ClearErrorItem()
        ' The error display stays cleared. When SharedControl decides, for this ErrorSetting, that
        ' no automatic check is needed, the control passes as valid.
        If Not SharedControl.IsNeedControlAutoCheck(Me, Me.ErrorSetting) Then
            Return True
        End If

        Dim _e As New ErrorCheckingEventArgs()
        RaiseEvent ErrorChecking(Me, _e)
        ' If a handler sets Cancel, the control passes without the built-in check and without
        ' ErrorChecked being raised.
        If _e.Cancel Then Return True

        '==================
        ' 自体のチェック
        '==================
        If Not MyErrorCheck() Then Return False

        '===============================================
        '設定が無効の場合は通常のエラーチェックは終了
        '===============================================
        Dim _errEvent As New ErrorCheckedEventArgs
        ' Reached only after the built-in check has passed. When IsMustChecked fails, ErrorCheck
        ' has already returned False and this event is not raised. Handlers report further errors
        ' by adding messages to ErrorMessage.
        RaiseEvent ErrorChecked(Me, _errEvent)

        'エラーメッセージの設定
        If _errEvent.ErrorMessage.Count > 0 Then
            'イベントにエラーメッセージが設定された場合Emptyエラーは無視する
            For Each _s As String In _errEvent.ErrorMessage
                ' Each handler message is added to the error info that was cleared at the start.
                ' The provider is then set once with the whole set.
                _errorInfo.AddError(_s)
            Next
            MyForm.MyErrProvider.SetError(Me, _errorInfo(vbCrLf), Me._errorProviderSetting)
            Return False
        End If

        '正常処理の場合
        Return True
    End Function


#End Region

#Region "Functions"

    ''' <summary>
    ''' 各コントロールのControlSetupに応じた自動処理を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ControlClear() Implements IControlClear.ControlClear
        'エラー情報の消去
        ClearErrorItem()

        Dim _e As New ControlClearingEventArgs()
        RaiseEvent ControlClearing(Me, _e)
        ' Errors were cleared before this point, so a cancelled clear still removes the error
        ' display but skips both the reset and ControlCleared.
        If _e.Cancel Then Exit Sub

        '自体のクリア設定が有効の場合のみクリアを行う
        If Me.IsControlClear Then
            ' When IsControlClear is False, no state changes here, but ControlCleared is still
            ' raised below.
            Select Case _clearTypeList

                ' Goes through the DataSourceEx setter rather than the field, so the rows and the
                ' key list are emptied as well.
                Case ClearTypeList.DataSourceClear
                    '何もしないがデータソースは解除
                    DataSourceEx = Nothing

                Case ClearTypeList.CheckedAll
                    SetAllItemCheckState(CheckState.Checked)

                ' UnCheckedAll is the default mode. It and CheckedAll change only check states and
                ' keep every row and key.
                Case ClearTypeList.UnCheckedAll
                    SetAllItemCheckState(CheckState.Unchecked)

            End Select
        End If

        Dim _ee As New ControlClearedEventArgs()
        RaiseEvent ControlCleared(Me, _ee)

    End Sub

    ''' <summary>
    ''' ユーザーの変更フラグを無効にする(ユーザーの値を初期値として利用)場合にコールします。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UserModifiedReset() Implements IUserModified.UserModifiedReset
        ' Replaces the snapshot with the checked keys in row order. Until the first call the
        ' snapshot is empty, so any checked row makes UserModified True.
        _modifiedValue = GetAllItemCheckState(CheckState.Checked)
    End Sub
#End Region

#Region "Add Functions"

    ''' <summary>
    ''' ItemDataでKeyの情報を保持するCheckStateを設定します
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetItemCheckStateKey(ByVal key As Object, ByVal state As System.Windows.Forms.CheckState)
        ' The key is turned into a row position through the key list. This works only while the
        ' key list and Items keep the same order, as ItemAdd, ItemClear and SetupForDataSource
        ' maintain it.
        SetItemCheckState(_myDataSourceList.GetIndex(key), state)
    End Sub

    ''' <summary>
    ''' ItemData(KeyValue)に対応したCheckStateを取得します
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItemCheckStateKey(ByVal key As Object) As System.Windows.Forms.CheckState
        ' Uses the same key-to-index lookup as SetItemCheckStateKey, then reads the base list's
        ' state at that position.
        Return GetItemCheckState(_myDataSourceList.GetIndex(key))
    End Function


    ''' <summary>
    ''' すべてのCheckStateを設定します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetAllItemCheckState(ByVal value As System.Windows.Forms.CheckState)
        ' With no rows the loop does nothing. The value goes straight to SetItemCheckState, so
        ' Indeterminate can be applied to all rows as well.
        For i As Integer = 0 To Me.Items.Count - 1
            SetItemCheckState(i, value)
        Next
    End Sub

    ''' <summary>
    ''' 設定されているKeyからすべての指定されたValue(CheckState)のItemDataのKey(Index含む)設定します。
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Function GetAllItemCheckState(ByVal value As System.Windows.Forms.CheckState) As ArrayList
        Dim ret As New ArrayList()
        For i As Integer = 0 To Me.Items.Count - 1
            ' Only an exact state match counts, so an Indeterminate row is not collected when
            ' asking for Checked.
            If GetItemCheckState(i) = value Then
                ' Collects the row's key from the paired key list, not its text.
                ret.Add(_myDataSourceList.GetKey(i))
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' 設定されているKeyから指定されたValueのすべてのItemData(key)=TextValueに該当する内容をDictionaryで取得します。
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllItemValueCheckState(ByVal value As System.Windows.Forms.CheckState) As Dictionary(Of Object, Object)
        Dim ret As New Dictionary(Of Object, Object)
        For i As Integer = 0 To Me.Items.Count - 1
            If GetItemCheckState(i) = value Then
                ' The key becomes the dictionary key and the row text from Items becomes the
                ' value; the attached data object is not included. Dictionary.Add throws if two
                ' matching rows share a key or if a key is Nothing.
                ret.Add(_myDataSourceList.GetKey(i), Items(i))
            End If
        Next
        Return ret
    End Function


    ''' <summary>
    ''' すべてのItemCheckStateが同じかを返します。
    ''' </summary>
    ''' <param name="value">IsEqualTrue時の内容</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsAllItemCheckState(ByVal value As CheckState) As Boolean
        ' An empty list returns True for any value. With no rows, Ctrl+A takes the uncheck branch
        ' and IsMustChecked reports an error.
        For i As Integer = 0 To Me.Items.Count - 1
            If GetItemCheckState(i) <> value Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 項目を追加します。
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="val"></param>
    ''' <remarks></remarks>
    Public Sub ItemAdd(ByVal key As Object, ByVal val As String)
        ' Delegates with Nothing as the attached data, so the key is still stored in the key list.
        ItemAdd(key, val, Nothing)
    End Sub

    ''' <summary>
    ''' 項目を関連データと共に追加します。
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="val"></param>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Sub ItemAdd(ByVal key As Object, ByVal val As String, ByVal data As Object)
        ' The text is appended to Items and the key and data to the key list, so both receive the
        ' same new index. Rows added to Items any other way would break the index pairing that the
        ' key methods rely on.
        Me.Items.Add(val)
        _myDataSourceList.Add(key, data)
    End Sub

    ''' <summary>
    ''' すべての項目を消去します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ItemClear()
        Me.Items.Clear()
        ' Both sides are cleared together so that the indexes stay paired.
        _myDataSourceList.Clear()
    End Sub


#End Region

#Region "Override Functions"

    ''' <summary>
    ''' KeyData must equal Ctrl+A exactly, so Ctrl+Shift+A and other combinations do not toggle. A
    ''' fully checked list becomes fully unchecked, and any other state becomes fully checked. For
    ''' example, three rows with one checked become three checked, and pressing again clears all
    ''' three.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        'すべてのデータがチェックＯＮならＯＦＦに
        If Me._keyDownCheckStateChange AndAlso e.KeyData = (Keys.A Or Keys.Control) Then
            If Me.IsAllItemCheckState(CheckState.Checked) Then
                Me.SetAllItemCheckState(CheckState.Unchecked)
            Else
                Me.SetAllItemCheckState(CheckState.Checked)
            End If
        End If
        ' The base handler still runs after the toggle, so KeyDown subscribers also see the key.
        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' Enter時Tab移動を含める場合の処理をおこないます。
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)

        'エンター押下時でTabFocusの場合のみエラーチェックを行う
        If SharedControl.IsKeyPressEnterOnly(e) Then

            '標準のチェックが必要な場合はエラーチェックを行う（チェックに問題ありの場合はイベントを発生させずKeyPressも破棄）
            If Me.ErrorSetting.RunErrorCheck <> Core.EnumType.ControlErrorCheckMode.NoCheck AndAlso _
                Me.ErrorSetting.RunErrorCheck <> Core.EnumType.ControlErrorCheckMode.UserCallOnly AndAlso _
                Not ErrorCheck() Then
                ' ErrorCheck runs only when RunErrorCheck is neither NoCheck nor UserCallOnly,
                ' because AndAlso stops before reaching it otherwise. A failed check consumes the
                ' key, and KeyPressEnter, focus movement and the base OnKeyPress are all skipped.
                e.Handled = True
                Exit Sub
            End If

            'エンターキーが押されたイベント発生
            Dim _e As New KeyPressEnterEventArgs()
            ' A handler can set MoveCancel to keep focus on this control.
            RaiseEvent KeyPressEnter(Me, _e)

            'カーソル移動
            If Me._myControlSetting.IsMoveEnterKey Then
                If Not _e.MoveCancel Then
                    ' Moves forward to the next tab stop, entering nested containers and wrapping
                    ' around after the last control.
                    Me.FindForm.SelectNextControl(Me, True, True, True, True)
                End If

                ' The key is marked handled even when the move was cancelled, and the base
                ' OnKeyPress is skipped.
                e.Handled = True

                SharedControl.EnterKeyMoveClick(Me.FindForm)
                Exit Sub
            End If
        End If

        ' Reached for every other key, and for Enter when IsMoveEnterKey is off.
        MyBase.OnKeyPress(e)
    End Sub

#End Region

#Region "Custom Methods"

    ''' <summary>
    ''' 入力チェック処理を行う場合の処理を行います。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MyErrorCheck() As Boolean
        Dim _errMsg As String = Me.Text

        '全てチェックなし時にエラーとする
        If Me.IsMustChecked Then
            ' Any checked or indeterminate row passes. Only a list whose rows are all unchecked
            ' fails, and an empty list fails too.
            If Me.IsAllItemCheckState(CheckState.Unchecked) Then
                ' Adds the form's must-check message and shows it on the provider before
                ' ErrorCheck returns False.
                SetErrorItem(MyForm.MyErrMessage.ErrMsgMustChecked)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' 自身が配置されているフォームを取得します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MyForm() As FormExBase
        ' Precondition: the control must be hosted on a FormExBase. SetErrorItem and
        ' ClearErrorItem, and through them ErrorCheck and ControlClear, all reach MyErrProvider
        ' through this form.
        Return CType(CObj(Me.FindForm), FormExBase)
    End Function

    ''' <summary>
    ''' エラー設定を行う場合にコールします
    ''' </summary>
    ''' <param name="errMsg"></param>
    ''' <remarks></remarks>
    Private Sub SetErrorItem(ByVal errMsg As String)
        ' Errors accumulate in the current error info until ClearErrorItem replaces it. The
        ' provider is then given the whole accumulated set, not only this message.
        _errorInfo.AddError(errMsg)
        MyForm.MyErrProvider.SetError(Me, _errorInfo(vbCrLf), Me._errorProviderSetting)
    End Sub
    ''' <summary>
    ''' 現在のエラー情報を消去する場合にコールします
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearErrorItem() Implements IInputError.ClearErrorItem
        ' A new instance is created rather than the old one being emptied, so anything still
        ' holding the previous ErrorInfo sees the old errors.
        _errorInfo = New ZenneNo.Errors.InputErrorInfo()
        ' Empty text removes this control's error display from the provider.
        MyForm.MyErrProvider.SetError(Me, "")
    End Sub

    Private Sub SetupForDataSource()
        ' Rows are removed first. A Nothing or empty source, or a member-name exception below,
        ' therefore leaves the list empty with its check states gone.
        Me.ItemClear()
        If Me._dataSourceEx Is Nothing OrElse Me._dataSourceEx.Count = 0 Then Exit Sub

        ' The member properties are looked up once, on the first element's type, and reused for
        ' every element, so the elements are expected to share that type.
        Dim _t As Type = Me._dataSourceEx(0).GetType
        Dim _valueMemberProperty As Reflection.PropertyInfo = _t.GetProperty(Me._valueMemberEx)
        Dim _displayMemberProperty As Reflection.PropertyInfo = _t.GetProperty(Me._displayMemberEx)
        Dim _myDataSourceEx As Object
        ' A name that matches no public property on that type gives Nothing, and the rebuild stops
        ' here with an exception.
        If _valueMemberProperty Is Nothing Then
            Throw New System.Exception(Me.Name & ".ValueMemberExに指定されたプロパティが見つかりません。内容を確認してください。")
        End If

        If _displayMemberProperty Is Nothing Then
            Throw New System.Exception(Me.Name & ".DisplayMemberExに指定されたプロパティが見つかりません。内容を確認してください。")
        End If

        For Each _myDataSourceEx In _dataSourceEx
            ' Each element becomes one row: the key comes from ValueMemberEx, the text from
            ' DisplayMemberEx through ToString, and the element itself is the attached data.
            ' Example: with members Id and Name, an element with Id 5 and Name "Red" adds the row
            ' text Red with key 5.
            ItemAdd(_valueMemberProperty.GetValue(_myDataSourceEx, Nothing), _displayMemberProperty.GetValue(_myDataSourceEx, Nothing).ToString, _myDataSourceEx)
        Next

    End Sub

#End Region

End Class
End Namespace

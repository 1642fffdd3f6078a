' Provides a composite date and time entry control built from five text boxes (year, month, day,
' hour, minute) with separator labels between them. DisplayFormat picks which boxes and labels
' show and relays them out left to right, while Value joins or splits the box texts in the layout
' PropertyFormat selects, using IsFieldShown so the result follows DisplayFormat alone. ErrorCheck
' clears old errors, raises ErrorChecking, runs each visible child box's own check, then checks
' completeness, calendar validity and the Min/Max range, and finally raises ErrorChecked so
' handlers can add messages. Errors are shown through the error provider of the hosting form, so
' the control must sit on a FormExBase. UserModified compares the current Value with the snapshot
' taken by UserModifiedReset.
Imports System.ComponentModel
Imports ZenneNo.Utility

Public Class DateControlExBase
    Inherits System.Windows.Forms.UserControl

    Implements ZenneNo.Intfs.IInputControl
    Implements ZenneNo.Intfs.IInputError
    Implements ZenneNo.Intfs.IControlClear
    Implements ZenneNo.Intfs.IUserModified

    ''' <summary>
    ''' エラーチェック開始時に発生するイベントの定義です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event ErrorChecking(ByVal sender As Object, ByVal e As Forms.ErrorCheckingEventArgs) Implements Intfs.IInputError.ErrorChecking

    ''' <summary>
    ''' エラーチェックの終了時に発生するイベントの定義です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event ErrorChecked(ByVal sender As Object, ByVal e As Forms.ErrorCheckedEventArgs) Implements Intfs.IInputError.ErrorChecked

    ''' <summary>
    ''' ENTERキーの押下時に発生するイベントの定義です。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event KeyPressEnter(ByVal sender As Object, ByVal e As Forms.KeyPressEnterEventArgs) Implements Intfs.IInputControl.KeyPressEnter

    ''' <summary>
    ''' クリア処理開始時に発生するイベントです。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event ControlClearing(ByVal sender As Object, ByVal e As Forms.ControlClearingEventArgs) Implements Intfs.IControlClear.ControlClearing

    ''' <summary>
    ''' クリア処理終了時に発生するイベントです。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event ControlCleared(ByVal sender As Object, ByVal e As Forms.ControlClearedEventArgs) Implements Intfs.IControlClear.ControlCleared

    ''' <summary>
    ''' クリア処理が行われるかを設定します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Extend - 初期化"), _
    DefaultValue(True), _
    Browsable(True), _
    Description("自動でクリア処理を行う場合はTrueを設定します。")> _
    Public Property IsControlClear() As Boolean Implements Intfs.IControlClear.IsControlClear
        Set(ByVal Value As Boolean)
            _isControlClear = Value
        End Set
        Get
            Return _isControlClear
        End Get
    End Property
    ''' <summary>
    ''' Defaults to True, so ControlClear overwrites the boxes with ClearValue unless this is turned
    ''' off.
    ''' </summary>
    Private _isControlClear As Boolean = True

    ''' <summary>
    ''' クリア処理時に設定される値を設定します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Extend - 初期化"), _
    DefaultValue(""), _
    Browsable(True), _
    Description("自動でクリア処理が行われた場合に設定される文字です")> _
    Public Property ClearValue() As String
        Set(ByVal Value As String)
            _clearValue = Value
        End Set
        Get
            Return _clearValue
        End Get
    End Property
    ''' <summary>
    ''' ControlClear passes this through the Value setter, so a non-empty value must use the
    ''' fixed-width set layout of the current PropertyFormat; the empty default blanks all five
    ''' boxes.
    ''' </summary>
    Private _clearValue As String = ""

#Region "Displayに関するプロパティ等"

    ''' <summary>
    ''' コントロールの表示形式を設定する列挙体です。
    ''' </summary>
    ''' <remarks></remarks>
    Enum DisplayFormatList
        ''' <summary>
        ''' YYYY年MM月DD日 HH時MM分
        ''' </summary>
        ''' <remarks></remarks>
        JpnYmdHm = 0

        ''' <summary>
        ''' YYYY年MM月DD日
        ''' </summary>
        ''' <remarks></remarks>
        JpnYmd = 1

        ''' <summary>
        ''' YYYY年MM月
        ''' </summary>
        ''' <remarks></remarks>
        JpnYm = 2

        ''' <summary>
        ''' MM月DD日
        ''' </summary>
        ''' <remarks></remarks>
        JpnMd = 3

        ''' <summary>
        ''' HH時MM分
        ''' </summary>
        ''' <remarks></remarks>
        JpnHm = 4

        ''' <summary>
        ''' YYYY/MM/DD HH:MM
        ''' </summary>
        ''' <remarks></remarks>
        SlsYmdHm = 5

        ''' <summary>
        ''' YYYY/MM/DD
        ''' </summary>
        ''' <remarks></remarks>
        SlsYmd = 6

        ''' <summary>
        ''' YYYY/MM
        ''' </summary>
        ''' <remarks></remarks>
        SlsYm = 7

        ''' <summary>
        ''' MM/DD
        ''' </summary>
        ''' <remarks></remarks>
        SlsMd = 8

        ''' <summary>
        ''' HH:MM
        ''' </summary>
        ''' <remarks></remarks>
        SlsHm = 9
    End Enum

    ''' <summary>
    ''' Setting this reruns ChangeDisplayFormat at once, so visibility, label texts, positions and
    ''' the control's width all change together.
    ''' </summary>
    <Browsable(True), _
    DefaultValue(GetType(DisplayFormatList), "JpnYmd"), _
    Category("Extend - 表示"), _
    Description("表示形式の設定を行います。")> _
    Public Property DisplayFormat() As DisplayFormatList
        Set(ByVal Value As DisplayFormatList)
            _displayFormat = Value
            ChangeDisplayFormat()
        End Set
        Get
            Return _displayFormat
        End Get
    End Property
    ''' <summary>
    ''' The layout is recomputed only when the DisplayFormat setter runs; assigning this field
    ''' directly does not rearrange the boxes.
    ''' </summary>
    Private _displayFormat As DisplayFormatList = DisplayFormatList.JpnYmd

    ''' <summary>
    ''' 表示形式に合わせた値を取得、設定します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Property Value() As String
        Get
            ' The getter builds the string fresh from the box texts on each read, so its shape
            ' depends on both DisplayFormat and PropertyFormat at the time of reading.
            Return GetValue()
        End Get
        Set(ByVal value As String)
            ' The setter slices the string by fixed widths, so the input must be zero-padded and
            ' laid out as PropertyFormat expects for setting.
            SetValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Value プロパティでのアクセス時のフォーマット形式の定義を行う列挙体
    ''' </summary>
    ''' <remarks></remarks>
    Enum PropertyFormatList
        ''' <summary>
        ''' 操作時は全てスラッシュ(/)及びコロン(:)がある形式。
        ''' </summary>
        ''' <remarks></remarks>
        AllSlashFormat = 0

        ''' <summary>
        ''' 操作時は、全てスラッシュ(/)及びコロン(:)がない形式
        ''' </summary>
        ''' <remarks></remarks>
        AllUnFormat = 1

        ''' <summary>
        ''' 取得時はスラッシュ(/)及びコロン(:)あり、設定時はなし
        ''' </summary>
        ''' <remarks></remarks>
        GetSlashFormatSetUnFormat = 2

        ''' <summary>
        ''' 取得時はスラッシュ(/)及びコロン(:)なし、設定時はスラッシュ(/)及びコロン(:)あり
        ''' </summary>
        ''' <remarks></remarks>
        GetUnFormatSetSlashFormat = 3
    End Enum

    ''' <summary>
    ''' Value プロパティの入出力時の形式を設定します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(True), _
    DefaultValue(GetType(PropertyFormatList), "AllSlashFormat"), _
    Category("Extend - 動作"), _
    Description("Valueプロパティでアクセスするフォーマット形式を設定します。")> _
    Public Property PropertyFormat() As PropertyFormatList
        Get
            Return _propertyFormat
        End Get
        Set(ByVal Value As PropertyFormatList)
            _propertyFormat = Value
        End Set
    End Property
    ''' <summary>
    ''' AllSlashFormat and GetSlashFormatSetUnFormat make GetValue add separators; AllSlashFormat
    ''' and GetUnFormatSetSlashFormat make SetValue skip one separator character after each part.
    ''' </summary>
    Private _propertyFormat As PropertyFormatList = PropertyFormatList.AllSlashFormat

    ''' <summary>
    ''' 入力関連のコントロール全般に共通した設定を行うためのクラス。
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Extend - 動作"), _
    DefaultValue(False), _
    Browsable(True), _
    Description("入力関連のコントロール全般での共通設定を行います。"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ControlSetting() As Forms.InputControlSetting Implements Intfs.IInputControl.ControlSetting
        Get
            Return _myControlSetting
        End Get
    End Property
    ''' <summary>
    ''' MyInit reads ViewItemName from here to name each child box, so changes take effect only
    ''' after MyInit runs again.
    ''' </summary>
    Private _myControlSetting As New Forms.InputControlSetting

#End Region

#Region "エラーチェック関連の定数 変数及びプロパティ等"

    ''' <summary>
    ''' エラーチェックを行った際に得られる情報を格納するコレクション
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public ReadOnly Property ErrorInfo() As Errors.InputErrorInfo Implements Intfs.IInputError.ErrorInfo
        Get
            Return _errorInfo
        End Get
    End Property
    ''' <summary>
    ''' ClearErrorItem swaps in a new instance rather than emptying this one, so a reference taken
    ''' from ErrorInfo before a check keeps the old errors.
    ''' </summary>
    Private _errorInfo As New Errors.InputErrorInfo

    ''' <summary>
    ''' エラーチェック関連の動作を設定する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Extend - エラーチェック"), _
    Browsable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    Description("コントロールで処理するエラー処理(動作など)を指定する場合に設定する内容です。")> _
    Public ReadOnly Property ErrorSetting() As Errors.InputErrorSetting Implements Intfs.IInputError.ErrorSetting
        Get
            Return _errorSetting
        End Get
    End Property
    Private _errorSetting As New Errors.InputErrorSetting

    ''' <summary>
    ''' 必須入力チェックを行うかを設定します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Extend - エラーチェック"), _
    Browsable(True), _
    DefaultValue(False), _
    Description("必須入力チェックを行うかを設定します。必須チェックを行う場合はTrueに設定してください。")> _
    Public Property IsMustInput() As Boolean
        Set(ByVal Value As Boolean)
            _isMustInput = Value
        End Set
        Get
            Return _isMustInput
        End Get
    End Property
    ''' <summary>
    ''' MyInit copies this to every visible child box; when it is False, ErrorCheck treats an empty
    ''' Value as passing before any check runs.
    ''' </summary>
    Private _isMustInput As Boolean = False

    ''' <summary>
    ''' エラープロバイダの独自設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(True), _
    Category("Extend - エラーチェック"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。")> _
    Public ReadOnly Property ErrorProviderSetting() As Errors.InputErrorProviderSetting Implements Intfs.IInputError.ErrorProviderSetting
        Get
            Return _errorProviderSetting
        End Get
    End Property
    Private _errorProviderSetting As New Errors.InputErrorProviderSetting

    ''' <summary>
    ''' 入力可能範囲(From)を設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(True), _
    Category("Extend - エラーチェック"), _
    DefaultValue(""), _
    Description("入力可能な最小値を設定します(NN以上で判定)。未入力の場合は最小値なしとみなします。また、入力はスラッシュまたはコロンありで[ DisplayFormat ]の内容でフォーマットされる形に合わせて入力してください。")> _
    Public Property RangeMinValue() As String
        Set(ByVal Value As String)
            ' The warning appears only in the designer and the value is stored either way; it must
            ' carry separators because MyErrorCheck compares it against a slash/colon-joined
            ' string.
            If Me.DesignMode AndAlso Value.Length <> 0 AndAlso (Value.IndexOf("/"c) = -1 AndAlso _
                                                                Value.IndexOf(":"c) = -1) Then
                MessageBox.Show(Name & "にスラッシュまたはコロンが入力されていません。", "エラー", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            _rangeMinValue = Value
        End Set
        Get
            Return _rangeMinValue
        End Get
    End Property
    Private _rangeMinValue As String = ""

    ''' <summary>
    ''' 入力可能範囲(To)を設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(True), _
    Category("Extend - エラーチェック"), _
    DefaultValue(""), _
    Description("入力可能な最大値を設定します(NN以下で判定)。未入力の場合は最大値なしとみなします。また、入力はスラッシュまたはコロンありで[ DisplayFormat ]の内容でフォーマットされる形に合わせて入力してください。")> _
    Public Property RangeMaxValue() As String
        Set(ByVal Value As String)
            ' Same design-time warning as RangeMinValue; the value is stored whether or not it has
            ' a separator.
            If Me.DesignMode AndAlso Value.Length <> 0 AndAlso (Value.IndexOf("/"c) = -1 AndAlso _
                                                                Value.IndexOf(":"c) = -1) Then
                MessageBox.Show(Name & "にスラッシュが入力されていません。", "エラー", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            _rangeMaxValue = Value
        End Set
        Get
            Return _rangeMaxValue
        End Get
    End Property
    Private _rangeMaxValue As String = ""

    ''' <summary>
    ''' Collects the messages added by ErrorChecked handlers; ClearErrorItem replaces it with a new
    ''' list at the start of each check.
    ''' </summary>
    Private _myErrMsg As New List(Of String)

#End Region

#Region "ユーザーが操作を行ったかの判定関連の定数、変数等"

    ''' <summary>
    ''' ユーザーがコントロールを操作したかをIUserModifiedインターフェイスの定義に之って
    ''' 判定するプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public ReadOnly Property UserModified() As Boolean Implements Intfs.IUserModified.UserModified
        Get
            ' A disabled or hidden control never counts as modified, whatever its boxes hold.
            If Enabled = False Then Return False
            If Visible = False Then Return False
            ' The comparison is a plain string match against the UserModifiedReset snapshot, so
            ' changing PropertyFormat or DisplayFormat between the reset and this read can report
            ' a change even if no box was edited.
            If Me.Value = _modifiedValue Then Return False
            Return True
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Keeps the control fitted to its child boxes: the height follows txtYear and the width ends
    ''' at the right edge of the rightmost visible child.
    ''' </summary>
    Private Sub DateControlExBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Setting Height or Width here raises Resize again; the inequality checks make that second
        ' pass change nothing, so the handler settles.
        If Me.Height <> txtYear.Height Then
            Me.Height = txtYear.Height
        End If

        ' The list runs from the right edge of the layout leftward, so the first visible entry is
        ' the rightmost one. In SlsYmd, minute, hour and lblDay are hidden, so txtDay wins and the
        ' width becomes txtDay.Left + txtDay.Width.
        Dim rightMostCtrl As New List(Of Control)
        rightMostCtrl.Add(lblMinute)
        rightMostCtrl.Add(txtMinute)
        rightMostCtrl.Add(lblHour)
        rightMostCtrl.Add(txtHour)
        rightMostCtrl.Add(lblDay)
        rightMostCtrl.Add(txtDay)
        rightMostCtrl.Add(lblMonth)
        rightMostCtrl.Add(txtMonth)
        rightMostCtrl.Add(txtYear)
        rightMostCtrl.Add(lblYear)

        For Each ctrl As Control In rightMostCtrl
            If ctrl.Visible = True Then
                If Me.Width <> ctrl.Left + ctrl.Width Then
                    Me.Width = ctrl.Left + ctrl.Width
                End If
                Exit For
            End If
        Next

    End Sub

#Region "動作を行うために必要な定数、変数及び一般的なメソッド"

    ''' <summary>
    ''' フォームの初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Sub MyInit()
        ' Only visible boxes get the error settings and required flag. Visible also reads False
        ' while a parent is hidden, so which boxes are included depends on when this runs.
        Dim cntrls As New List(Of Forms.TextBoxExBase)
        If txtYear.Visible Then cntrls.Add(txtYear)
        If txtMonth.Visible Then cntrls.Add(txtMonth)
        If txtDay.Visible Then cntrls.Add(txtDay)
        If txtHour.Visible Then cntrls.Add(txtHour)
        If txtMinute.Visible Then cntrls.Add(txtMinute)

        ' The inner With rebinds the leading dot to the child's ErrorSetting, so the right-hand
        ' sides name ErrorSetting explicitly to read this control's own settings.
        With Me.ErrorSetting
            For Each txtCtrl As Forms.TextBoxExBase In cntrls
                With txtCtrl.ErrorSetting
                    .IsErrorCheckForDisabled = ErrorSetting.IsErrorCheckForDisabled
                    .IsErrorCheckForHide = ErrorSetting.IsErrorCheckForHide
                    .IsErrorCheckForReadOnly = ErrorSetting.IsErrorCheckForReadOnly
                    .RunErrorCheck = ErrorSetting.RunErrorCheck
                End With
            Next
        End With

        For Each txtCtrl As Forms.TextBoxExBase In cntrls
            ' Required-input checking is delegated to the child boxes: MyErrorCheck passes an
            ' all-empty value, and only a child's own ErrorCheck can reject it.
            txtCtrl.IsMustInput = Me.IsMustInput
        Next

        With Me.ControlSetting
            ' All five names are set whether or not the box is visible. With a ViewItemName of
            ' "X", the year box gets "X(年)", which its own error messages can use.
            txtYear.ControlSetting.ViewItemName = .ViewItemName & "(年)"
            txtMonth.ControlSetting.ViewItemName = .ViewItemName & "(月)"
            txtDay.ControlSetting.ViewItemName = .ViewItemName & "(日)"
            txtHour.ControlSetting.ViewItemName = .ViewItemName & "(時)"
            txtMinute.ControlSetting.ViewItemName = .ViewItemName & "(分)"
        End With
    End Sub

    ''' <summary>
    ''' エラーチェック処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ErrorCheck() As Boolean Implements Intfs.IInputError.ErrorCheck
        'エラー情報の初期化
        ClearErrorItem()

        'エラーチェックを行うべきコントロールであるかをチェック
        If SharedControl.IsNeedControlAutoCheck(Me, Me.ErrorSetting, False) = False Then
            ' True means "no error", so a control the shared rule decides to skip always passes.
            Return True
        End If

        Dim beginErrorCheckEventArgs As New Forms.ErrorCheckingEventArgs
        RaiseEvent ErrorChecking(Me, beginErrorCheckEventArgs)
        ' A handler that cancels makes the check pass without running any built-in checks.
        If beginErrorCheckEventArgs.Cancel = True Then
            'エラーチェックの動作をキャンセル
            Return True
        End If

        '未入力である場合は終了(必須チェックは、コントロール外の必須処理で行うため)
        If Me.IsMustInput = False AndAlso Me.Value.Length = 0 Then
            ' An empty, non-required value passes here; a required one goes on so the child boxes
            ' can report it.
            Return True
        End If

        'エラーチェック処理
        If MyErrorCheck() = False Then Return False

        ' ErrorChecked is raised only after every built-in check passes; any messages its handlers
        ' add are recorded and shown, and turn the result into a failure.
        Dim endErrorCheckEventArgs As New Forms.ErrorCheckedEventArgs
        RaiseEvent ErrorChecked(Me, endErrorCheckEventArgs)
        If endErrorCheckEventArgs.ErrorMessage.Count > 0 Then
            For Each errMsg As String In endErrorCheckEventArgs.ErrorMessage
                _errorInfo.AddError(errMsg)
                _myErrMsg.Add(errMsg)
            Next
            ' MyForm throws unless the hosting form is a FormExBase.
            MyForm.MyErrProvider.SetError(Me, _errorInfo("" & vbCrLf & ""), _errorProviderSetting)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' エラーに関するエラープロバイダ表示やエラー情報をクリアします
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearErrorItem() Implements Intfs.IInputError.ClearErrorItem
        ' Replacing the info and list, rather than emptying them, gives each check a fresh set of
        ' messages.
        _errorInfo = New Errors.InputErrorInfo
        ' Clears the indicator through the hosting form's provider, so this also needs the control
        ' placed on a FormExBase.
        MyForm.MyErrProvider.SetError(Me, "")
        _myErrMsg = New List(Of String)
    End Sub

    ''' <summary>
    ''' クリア処理を行います
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ControlClear() Implements Intfs.IControlClear.ControlClear
        ' Errors are cleared before ControlClearing is raised, so they are gone even when a
        ' handler cancels the clear.
        ClearErrorItem()
        'クリア処理の実行(設定によるコントロール ClearValue に設定している内容からクリア)

        'コントロールクリア処理を開始することを通知
        Dim clearingEventArgs As New Forms.ControlClearingEventArgs
        RaiseEvent ControlClearing(Me, clearingEventArgs)

        'クリアの実行がキャンセルされた場合は終了
        If clearingEventArgs.Cancel = True Then
            Exit Sub
        End If

        If IsControlClear Then
            ' This goes through SetValue, so _clearValue must match the fixed-width set layout; ""
            ' blanks every box, including hidden ones.
            Value = _clearValue
        End If

        '変更を行ったことを通知
        Dim clearedEventArgs As New Forms.ControlClearedEventArgs
        ' Raised whenever the clear was not cancelled, even if IsControlClear is False and no box
        ' changed.
        RaiseEvent ControlCleared(Me, clearedEventArgs)
    End Sub

    ''' <summary>
    ''' Holds the Value text at the last UserModifiedReset; it starts empty, so any non-empty Value
    ''' before the first reset counts as modified.
    ''' </summary>
    Private _modifiedValue As String = ""
    Public Sub UserModifiedReset() Implements Intfs.IUserModified.UserModifiedReset
        ' Captures Value in the current PropertyFormat, and UserModified later compares against it
        ' in whatever format is then set.
        _modifiedValue = Value
    End Sub

#End Region

    ''' <summary>
    ''' Pressing Enter in the month box checks the whole control only when month is the last usable
    ''' box, as in the YYYY/MM and MM-less-day layouts; otherwise a later box's handler does the
    ''' check.
    ''' </summary>
    Private Sub txtMonth_KeyPressEnter(ByVal sender As System.Object, ByVal e As Forms.KeyPressEnterEventArgs) Handles txtMonth.KeyPressEnter
        If txtDay.Visible And txtDay.Enabled = True Then
            'あとに入力するコントロールがある場合はそちらに任せる
            Exit Sub
        End If

        If ErrorCheck() = False Then
            ' Cancelling the move keeps focus inside the control, and SelectTopControl then sends
            ' the user back to the first usable box.
            e.MoveCancel = True
            SelectTopControl()
        End If
    End Sub

    ''' <summary>
    ''' When hour is visible and enabled, the check is left to a later box's Enter, as in the full
    ''' date-time layouts.
    ''' </summary>
    Private Sub txtDay_KeyPressEnter(ByVal sender As System.Object, ByVal e As Forms.KeyPressEnterEventArgs) Handles txtDay.KeyPressEnter
        If txtHour.Visible And txtHour.Enabled = True Then
            'あとに入力するコントロールがある場合はそちらに任せる
            Exit Sub
        End If

        If ErrorCheck() = False Then
            e.MoveCancel = True
            SelectTopControl()
        End If
    End Sub

    ''' <summary>
    ''' Hour is the last box in no shown layout except when minute is hidden or disabled, so this
    ''' defers to txtMinute in the usual case.
    ''' </summary>
    Private Sub txtHour_KeyPressEnter(ByVal sender As System.Object, ByVal e As Forms.KeyPressEnterEventArgs) Handles txtHour.KeyPressEnter
        If txtMinute.Visible And txtMinute.Enabled = True Then
            'あとに入力するコントロールがある場合はそちらに任せる
            Exit Sub
        End If

        If ErrorCheck() = False Then
            e.MoveCancel = True
            SelectTopControl()
        End If
    End Sub

    ''' <summary>
    ''' Minute is always last in order, so Enter here always checks the whole control.
    ''' </summary>
    Private Sub txtMinute_KeyPressEnter(ByVal sender As Object, ByVal e As Forms.KeyPressEnterEventArgs) Handles txtMinute.KeyPressEnter
        If ErrorCheck() = False Then
            e.MoveCancel = True
            SelectTopControl()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the layout in three steps: reset every child to visible, choose label texts by
    ''' family (Jpn uses 年月日時分, Sls uses / and :), then hide what the format leaves out.
    ''' </summary>
    Private Sub ChangeDisplayFormat()
        txtYear.Visible = True
        txtMonth.Visible = True
        txtDay.Visible = True
        txtHour.Visible = True
        txtMinute.Visible = True

        lblYear.Visible = True
        lblMonth.Visible = True
        lblDay.Visible = True
        lblHour.Visible = True
        lblMinute.Visible = True

        Select Case _displayFormat
            Case DisplayFormatList.JpnHm, DisplayFormatList.JpnMd, DisplayFormatList.JpnYm, _
                    DisplayFormatList.JpnYmd, DisplayFormatList.JpnYmdHm
                lblYear.Text = "年"
                lblMonth.Text = "月"
                lblDay.Text = "日"
                lblHour.Text = "時"
                lblMinute.Text = "分"

            ' In the Sls family the day and minute labels are empty; when lblDay stays visible in
            ' SlsYmdHm it acts as a blank spacer between the date and the time.
            Case DisplayFormatList.SlsHm, DisplayFormatList.SlsMd, DisplayFormatList.SlsYm, _
                    DisplayFormatList.SlsYmd, DisplayFormatList.SlsYmdHm
                lblYear.Text = "/"
                lblMonth.Text = "/"
                lblDay.Text = ""
                lblHour.Text = ":"
                lblMinute.Text = ""
        End Select

        ' The empty YmdHm cases keep everything visible; each other case hides the boxes the
        ' format leaves out and, for Sls, the trailing separator label.
        Select Case _displayFormat
            Case DisplayFormatList.JpnYmdHm
            Case DisplayFormatList.JpnYmd
                lblHour.Visible = False
                txtHour.Visible = False
                lblMinute.Visible = False
                txtMinute.Visible = False

            Case DisplayFormatList.JpnYm
                lblDay.Visible = False
                txtDay.Visible = False
                lblHour.Visible = False
                txtHour.Visible = False
                lblMinute.Visible = False
                txtMinute.Visible = False

            Case DisplayFormatList.JpnMd
                lblYear.Visible = False
                txtYear.Visible = False
                lblHour.Visible = False
                txtHour.Visible = False
                lblMinute.Visible = False
                txtMinute.Visible = False

            Case DisplayFormatList.JpnHm
                lblYear.Visible = False
                txtYear.Visible = False
                lblMonth.Visible = False
                txtMonth.Visible = False
                lblDay.Visible = False
                txtDay.Visible = False

            Case DisplayFormatList.SlsYmdHm
            Case DisplayFormatList.SlsYmd
                lblDay.Visible = False
                lblHour.Visible = False
                txtHour.Visible = False
                lblMinute.Visible = False
                txtMinute.Visible = False

            ' SlsYm hides lblMonth so "YYYY/MM" has no dangling slash after the month; the Jpn
            ' formats keep their trailing unit label instead.
            Case DisplayFormatList.SlsYm
                lblMonth.Visible = False
                lblDay.Visible = False
                txtDay.Visible = False
                lblHour.Visible = False
                txtHour.Visible = False
                lblMinute.Visible = False
                txtMinute.Visible = False

            Case DisplayFormatList.SlsMd
                lblYear.Visible = False
                txtYear.Visible = False
                lblDay.Visible = False
                lblHour.Visible = False
                txtHour.Visible = False
                lblMinute.Visible = False
                txtMinute.Visible = False

            Case DisplayFormatList.SlsHm
                lblYear.Visible = False
                txtYear.Visible = False
                lblMonth.Visible = False
                txtMonth.Visible = False
                lblDay.Visible = False
                txtDay.Visible = False
                lblMinute.Visible = False
        End Select

        ' Children are placed left to right in this order, skipping hidden ones, each at the
        ' running offset plus a 3-pixel gap.
        Dim newCntrl As New List(Of Control)
        newCntrl.Add(txtYear)
        newCntrl.Add(lblYear)
        newCntrl.Add(txtMonth)
        newCntrl.Add(lblMonth)
        newCntrl.Add(txtDay)
        newCntrl.Add(lblDay)
        newCntrl.Add(txtHour)
        newCntrl.Add(lblHour)
        newCntrl.Add(txtMinute)
        newCntrl.Add(lblMinute)

        ' For example, with every child 30 wide in SlsYm, txtYear sits at 0, lblYear at 33 and
        ' txtMonth at 66.
        Dim cntrlLeft As Integer = 0
        For Each cntrl As Control In newCntrl
            If cntrl.Visible = False Then
            Else
                cntrl.Left = cntrlLeft
                cntrlLeft += cntrl.Width + 3
            End If
        Next

        ' Calls the Resize handler directly so the width refits even when the control's size
        ' itself did not change.
        DateControlExBase_Resize(Me, New System.EventArgs)
    End Sub

    Private Sub SetValue(ByVal value As String)
        ' An empty value clears all five boxes, hidden ones included.
        If value.Length = 0 Then

            txtYear.Text = ""
            txtMonth.Text = ""
            txtDay.Text = ""
            txtHour.Text = ""
            txtMinute.Text = ""

        Else
            ' cnt is the read position in the input. Year takes 4 characters and later parts 2;
            ' the separated layouts also skip one separator character, which is not checked. With
            ' JpnYmd, "2024/05/09" gives year 0–3, month 5–6 and day 8–9, and "20240509" gives
            ' 0–3, 4–5 and 6–7.
            Dim cnt As Integer = 0
            Select Case _propertyFormat
                Case PropertyFormatList.AllSlashFormat, PropertyFormatList.GetUnFormatSetSlashFormat
                    If IsFieldShown(txtYear) Then
                        ' Substring throws ArgumentOutOfRangeException when the value is shorter
                        ' than the fields need, and unpadded parts such as "2024/5/9" split at the
                        ' wrong places.
                        txtYear.Text = value.Substring(cnt, 4)
                        cnt += 5
                    End If

                    If IsFieldShown(txtMonth) Then
                        txtMonth.Text = value.Substring(cnt, 2)
                        cnt += 3
                    End If

                    If IsFieldShown(txtDay) Then
                        txtDay.Text = value.Substring(cnt, 2)
                        cnt += 3
                    End If

                    If IsFieldShown(txtHour) Then
                        txtHour.Text = value.Substring(cnt, 2)
                        cnt += 3
                    End If

                    If IsFieldShown(txtMinute) Then
                        txtMinute.Text = value.Substring(cnt, 2)
                        cnt += 3
                    End If

                ' Here the parts sit back to back, so the offset advances by exactly the width
                ' just read.
                Case PropertyFormatList.AllUnFormat, PropertyFormatList.GetSlashFormatSetUnFormat
                    If IsFieldShown(txtYear) Then
                        txtYear.Text = value.Substring(cnt, 4)
                        cnt += 4
                    End If

                    If IsFieldShown(txtMonth) Then
                        txtMonth.Text = value.Substring(cnt, 2)
                        cnt += 2
                    End If

                    If IsFieldShown(txtDay) Then
                        txtDay.Text = value.Substring(cnt, 2)
                        cnt += 2
                    End If

                    If IsFieldShown(txtHour) Then
                        txtHour.Text = value.Substring(cnt, 2)
                        cnt += 2
                    End If

                    If IsFieldShown(txtMinute) Then
                        txtMinute.Text = value.Substring(cnt, 2)
                        cnt += 2
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Box texts are taken as they stand; nothing here pads them, so a month box holding "5" yields
    ''' "2024/5/09".
    ''' </summary>
    Private Function GetValue() As String
        Dim result As String = ""

        Select Case _propertyFormat
            ' A separator is added only after an earlier part, so JpnHm gives "09:30" rather than
            ' " 09:30", and JpnYmdHm gives "2024/05/09 09:30".
            Case PropertyFormatList.AllSlashFormat, PropertyFormatList.GetSlashFormatSetUnFormat
                If IsFieldShown(txtYear) Then result &= txtYear.Text
                If IsFieldShown(txtMonth) Then
                    If result.Length <> 0 Then result &= "/"
                    result &= txtMonth.Text
                End If
                If IsFieldShown(txtDay) Then
                    If result.Length <> 0 Then result &= "/"
                    result &= txtDay.Text
                End If
                If IsFieldShown(txtHour) Then
                    If result.Length <> 0 Then result &= " "
                    result &= txtHour.Text
                End If
                If IsFieldShown(txtMinute) Then
                    If result.Length <> 0 Then result &= ":"
                    result &= txtMinute.Text
                End If

            ' The unformatted layout simply joins the parts, so JpnYmdHm gives "202405090930".
            Case PropertyFormatList.AllUnFormat, PropertyFormatList.GetUnFormatSetSlashFormat
                If IsFieldShown(txtYear) Then result &= txtYear.Text
                If IsFieldShown(txtMonth) Then result &= txtMonth.Text
                If IsFieldShown(txtDay) Then result &= txtDay.Text
                If IsFieldShown(txtHour) Then result &= txtHour.Text
                If IsFieldShown(txtMinute) Then result &= txtMinute.Text
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Mirrors the hiding table in ChangeDisplayFormat for the five boxes; Case Else covers the two
    ''' Hm formats.
    ''' </summary>
    Private Function IsFieldShown(ByVal txtCtrl As Control) As Boolean
        ' Decided by DisplayFormat alone, so the answer holds even while the form is not shown.
        Select Case _displayFormat
            Case DisplayFormatList.JpnYmdHm, DisplayFormatList.SlsYmdHm
                Return True
            Case DisplayFormatList.JpnYmd, DisplayFormatList.SlsYmd
                Return txtCtrl Is txtYear OrElse txtCtrl Is txtMonth OrElse txtCtrl Is txtDay
            Case DisplayFormatList.JpnYm, DisplayFormatList.SlsYm
                Return txtCtrl Is txtYear OrElse txtCtrl Is txtMonth
            Case DisplayFormatList.JpnMd, DisplayFormatList.SlsMd
                Return txtCtrl Is txtMonth OrElse txtCtrl Is txtDay
            Case Else
                Return txtCtrl Is txtHour OrElse txtCtrl Is txtMinute
        End Select
    End Function

    ''' <summary>
    ''' CType throws InvalidCastException when the hosting form is not a FormExBase, and with no
    ''' form the Nothing result fails on the first member access.
    ''' </summary>
    Private Function MyForm() As Forms.FormExBase
        Return CType(Me.FindForm, Forms.FormExBase)
    End Function

    ''' <summary>
    ''' Runs each visible box's own check from year to minute and stops at the first failure, so
    ''' boxes after it are not checked in that pass.
    ''' </summary>
    Private Function MyPreErrorCheck() As Boolean
        If txtYear.Visible AndAlso txtYear.ErrorCheck = False Then Return False
        If txtMonth.Visible AndAlso txtMonth.ErrorCheck = False Then Return False
        If txtDay.Visible AndAlso txtDay.ErrorCheck = False Then Return False
        If txtHour.Visible AndAlso txtHour.ErrorCheck = False Then Return False
        If txtMinute.Visible AndAlso txtMinute.ErrorCheck = False Then Return False
        Return True
    End Function

    Private Function MyErrorCheck() As Boolean
        If MyPreErrorCheck() = False Then Return False

        ' Value can be empty here only when every shown box is empty, because GetValue adds no
        ' separator before an empty start; that case passes and leaves required checks to the
        ' children.
        Dim targetValue As String = Me.Value
        If targetValue.Length = 0 Then Return True
        ' A partly filled value fails here; for example, JpnYmd with only the day empty gives
        ' "2024/05/", which is non-empty, so the incomplete-date message is set.
        If (txtYear.Visible AndAlso txtYear.Text.Length = 0) OrElse _
           (txtMonth.Visible AndAlso txtMonth.Text.Length = 0) OrElse _
           (txtDay.Visible AndAlso txtDay.Text.Length = 0) OrElse _
           (txtHour.Visible AndAlso txtHour.Text.Length = 0) OrElse _
           (txtMinute.Visible AndAlso txtMinute.Text.Length = 0) Then
            SetErrorItem(MyForm.MyErrMessage.ErrMsgIncompleteDate)
            Return False
        End If

        ' Calendar validity is checked only when year, month and day are all visible; Ym, Md and
        ' Hm layouts get no calendar check in this method.
        If txtYear.Visible AndAlso txtMonth.Visible AndAlso txtDay.Visible Then
            Dim dateCheck As String = txtYear.Text & "/" & txtMonth.Text & "/" & txtDay.Text
            If SharedCheck.IsLongDateF(dateCheck) = False Then
                SetErrorItem(MyForm.MyErrMessage.ErrMsgNoDate)
                Return False
            End If
        End If

        ' Builds the range key with slashes, a space and a colon no matter what PropertyFormat is,
        ' which is why RangeMinValue and RangeMaxValue must be written in separated form.
        Dim targetValueForRangeCheck As String = ""
        If txtYear.Visible Then targetValueForRangeCheck &= txtYear.Text
        If txtMonth.Visible Then
            If targetValueForRangeCheck.Length <> 0 Then targetValueForRangeCheck &= "/"
            targetValueForRangeCheck &= txtMonth.Text
        End If
        If txtDay.Visible Then
            If targetValueForRangeCheck.Length <> 0 Then targetValueForRangeCheck &= "/"
            targetValueForRangeCheck &= txtDay.Text
        End If
        If txtHour.Visible Then
            If targetValueForRangeCheck.Length <> 0 Then targetValueForRangeCheck &= " "
            targetValueForRangeCheck &= txtHour.Text
        End If
        If txtMinute.Visible Then
            If targetValueForRangeCheck.Length <> 0 Then targetValueForRangeCheck &= ":"
            targetValueForRangeCheck &= txtMinute.Text
        End If

        ' Bounds are compared as strings, character by character, so they line up only when parts
        ' are zero-padded to the same widths: "2024/05/09" lies between "2024/01/01" and
        ' "2024/12/31", but "2024/5/09" sorts after "2024/12/31" because '5' is greater than '1'.
        If _rangeMinValue.Length <> 0 AndAlso _rangeMaxValue.Length <> 0 Then
            'From-Toがある場合
            Dim errMsg As String = ""
            ' Both ends are inclusive, so a value equal to either bound passes.
            If (_rangeMinValue <= targetValueForRangeCheck And targetValueForRangeCheck <= _rangeMaxValue) = False Then
                ' $param1$ to $param4$ in the message template are filled with the minimum, "以上",
                ' the maximum and "以下".
                errMsg = MyForm.MyErrMessage.ErrMsgRangeW
                errMsg = errMsg.Replace("$param1$", _rangeMinValue) '開始値
                errMsg = errMsg.Replace("$param2$", "以上") '以上固定
                errMsg = errMsg.Replace("$param3$", _rangeMaxValue) '終了値
                errMsg = errMsg.Replace("$param4$", "以下") '以下固定

                SetErrorItem(errMsg)
                Return False
            End If

        ElseIf _rangeMinValue.Length <> 0 AndAlso _rangeMaxValue.Length = 0 Then
            'Fromのみ
            Dim errMsg As String = ""
            ' Only a value below the minimum fails; one equal to it passes.
            If _rangeMinValue > targetValueForRangeCheck Then
                errMsg = MyForm.MyErrMessage.ErrMsgRangeS
                errMsg = errMsg.Replace("$param1$", _rangeMinValue) '開始値
                errMsg = errMsg.Replace("$param2$", "以上") '以上固定

                SetErrorItem(errMsg)
                Return False
            End If

        ElseIf _rangeMinValue.Length = 0 AndAlso _rangeMaxValue.Length <> 0 Then
            'Toのみ
            Dim errMsg As String = ""
            ' Reuses the single-bound template, filling $param1$ with the maximum and $param2$
            ' with "以下".
            If targetValueForRangeCheck > _rangeMaxValue Then
                errMsg = MyForm.MyErrMessage.ErrMsgRangeS
                errMsg = errMsg.Replace("$param1$", _rangeMaxValue) '最大値
                errMsg = errMsg.Replace("$param2$", "以下") '以下固定

                SetErrorItem(errMsg)
                Return False
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' Records a built-in check failure and shows it at once; unlike ErrorCheck's handler messages,
    ''' it is not added to _myErrMsg.
    ''' </summary>
    Private Sub SetErrorItem(ByVal errMsg As String)
        _errorInfo.AddError(errMsg)
        MyForm.MyErrProvider.SetError(Me, _errorInfo("" & vbCrLf & ""), _errorProviderSetting)
    End Sub

    ''' <summary>
    ''' Picks the first box, from year to minute, that is both visible and enabled, selects its text
    ''' and focuses it so the user can retype straight away.
    ''' </summary>
    Private Sub SelectTopControl()
        Dim srcCtrl As New List(Of Forms.TextBoxExBase)
        srcCtrl.Add(txtYear)
        srcCtrl.Add(txtMonth)
        srcCtrl.Add(txtDay)
        srcCtrl.Add(txtHour)
        srcCtrl.Add(txtMinute)

        For Each txtCtrl As Forms.TextBoxExBase In srcCtrl
            If txtCtrl.Visible And txtCtrl.Enabled Then
                txtCtrl.SelectAll()
                txtCtrl.Focus()
                Exit For
            End If
        Next
    End Sub

End Class

' Provides a WinForms base form that wires its child controls for shared error collection and
' tooltips, input-area panel navigation, clearing, change prompts, saved control values and
' keyboard shortcuts. OnLoad walks the control tree once to attach handlers and adjust grids and
' labels, enables the first input panel, then optionally clears the form and picks the first
' focusable control. Error checking appends to a form-level list that MyErrorShow displays and
' then empties; the first control added becomes the one refocused. Panel navigation enables one
' entry of InputAreaPanels, disables the one it leaves and reconfigures ButtonExBase buttons for
' it. FormClosing filters closes using a flag that the shadowed Close lowers.
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports ZenneNo.Message
Imports ZenneNo.Errors
Imports System.ComponentModel
Imports ZenneNo.Forms.DataGridViewColumn
Imports ZenneNo.Utility
Imports ZenneNo.Intfs

Namespace Forms
''' <summary>拡張デフォルトフォーム</summary>
Public Class FormExBase
    Inherits Form
#Region "公開(イベント関連)"
    ''' <summary>
    ''' Raised by MyControlClear before any control is cleared; a handler that sets Cancel on the
    ''' args stops the whole clear, and MyControlCleared is then not raised either.
    ''' </summary>
    Public Event MyControlClearing(ByVal sender As Object, e As MyControlClearingEventArgs)
    ''' <summary>
    ''' Raised only after MyClassControlClear has finished the whole subtree, with the same mode and
    ''' root control as the clearing event.
    ''' </summary>
    Public Event MyControlCleared(ByVal sender As Object, e As MyControlClearedEventArgs)
    ''' <summary>
    ''' Raised by the InputAreaMove methods with the panel that has just become active, after focus
    ''' and button setup for it are done; it is not raised when InputAreaMoveBack is already on the
    ''' first panel or InputAreaMoveNext on the last.
    ''' </summary>
    Public Event InputAreaMoved(ByVal sender As Object, e As InputAreaMovedEventArgs)
#End Region
#Region "公開(列挙定数)"
    ''' <summary>Escキーが押された場合の動作を表す列挙定数</summary>
    Public Enum EscKeyActionList
        ''' <summary>キー動作をしない</summary>
        None
        ''' <summary>フォームをユーザーの確認なしで閉じる</summary>
        CloseNoMessage
    End Enum
    ''' <summary>Modifiedチェックの種類を表す列挙定数</summary>
    Public Enum UserModifiedModeList
        ''' <summary>チェックしない</summary>
        None
        ''' <summary>チェックするデフォルトはいいえ</summary>
        CheckWithDefaultNoButton
        ''' <summary>チェックするデフォルトははい(無効)</summary>
        CheckWithDefaultYesButton
    End Enum
    ''' <summary>UserModifiedチェックのメッセージを表す列挙定数</summary>
    Public Enum UserModifiedMsgList
        ''' <summary>クリア時に使用するメッセージ</summary>
        ClearMsg
        ''' <summary>画面をフェードする前に使用するメッセージ</summary>
        CloseMsg
    End Enum
#End Region
#Region "非公開(メンバ変数)"
    ''' <summary>
    ''' Declared WithEvents so the SetErrored handler near the end of the class can attach through a
    ''' Handles clause; the instance never changes, which is why MyErrProvider is read-only.
    ''' </summary>
    Private WithEvents _myErrProvider As New ErrorProviderExBase
    Private _myErrMessage As New InputErrorMessage
    ''' <summary>
    ''' True only while MyErrorCheck runs MyClassErrorCheck, and the Finally there resets it even if
    ''' a control's check throws, so code reached from a control's ErrorCheck can see through
    ''' IsNowMyErrorChecking that a form-wide check is in progress.
    ''' </summary>
    Protected _isNowMyErrorChecking As Boolean = False

    ''' <summary>エラーチェックでツールヒントを表示するかどうか</summary>
    Private _showErrorToolTip As Boolean = True
    ''' <summary>ひとつのコントロールしかツールヒントを表示しないコントロール</summary>
    Private _errorToolTip As New SameToolTip

    ''' <summary>
    ''' Read in OnLoad after the base Load event has run; when True the whole form goes through
    ''' MyControlClear, so MyControlClearing handlers can still cancel this clear.
    ''' </summary>
    Private _loadClear As Boolean = False

    ''' <summary>入力エリアパネル</summary>
    Private _inputAreaPanels As New List(Of InputAreaPanelsSetting)

    ''' <summary>Escキーが押された場合の動作</summary>
    Private _escKeyAction As EscKeyActionList = EscKeyActionList.None
    ''' <summary>F10でメニューを選択されないようにする</summary>
    Private _escKeyF10 As Boolean = True
    ''' <summary>フォームロードが終了するまでカーソルを砂時計にする</summary>
    Private _showWaitCursor As Boolean = True
    ''' <summary>ユーザーがオペレーションでフォームを閉じることができるかを表す変数</summary>
    Private _cancelUserClose As Boolean = False
    ''' <summary>Modifiedチェック動作</summary>
    Private _userModifiedMode As UserModifiedModeList = UserModifiedModeList.None

    ''' <summary>ロード中(ShowDialogをコールした後)からカーソルが入ってもエラーのツールチップを表示しない場合</summary>
    ''' <remarks>通常使用は想定しない。ユーザー操作が必要だが、ツールチップの表示が邪魔になる場合に使用</remarks>
    Private _suspendEnterErrorToolTip As Boolean = False

    ''' <summary>この画面で設定された呼び出しキー</summary>
    Private _controlSearchKey As Keys = Keys.F
    ''' <summary>
    ''' This flag and the two below are matched exactly, not as a minimum: IsMustControlSearch
    ''' requires each modifier's pressed state to equal its flag, so with the defaults only Ctrl+F
    ''' with Alt and Shift up starts a search.
    ''' </summary>
    Private _controlSearchUseCtrlKey As Boolean = True
    Private _controlSearchUseAltKey As Boolean = False
    Private _controlSearchUseShiftKey As Boolean = False

    ''' <summary>標準で使用する待ちサブ画面設定保持変数</summary>
    Private _waitWinSetting As New WaitWindowSetting

    ''' <summary>オーナーで非表示スタートするかを保持する変数</summary>
    Private _isOwnerHide As Boolean = False

#End Region

#Region "公開(標準プロパティ)"
    ''' <summary>共有情報格納クラスです</summary>
    <Browsable(False)> _
    Public Property SharedInfo() As Core.MyApplication.SharedInformationBase = Nothing
#End Region

#Region "公開(標準拡張プロパティ)"
    ''' <summary>フォーム標準で使用するエラープロバイダ</summary>
    ''' <remarks>
    ''' フォーム標準でエラープロバイダを使用する場合に使用してください。
    ''' </remarks>
    <Browsable(True), _
     Category("Extend - エラーチェック"), _
     Description("フォーム標準で使用するエラープロバイダです。"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property MyErrProvider() As ErrorProviderExBase
        Get
            Return _myErrProvider
        End Get
    End Property
    ''' <summary>プロパティです</summary>
    ''' <remarks>
    ''' メッセージのプロパティです
    ''' </remarks>
    <Category("Extend - エラーチェック"), _
    Browsable(True), _
    Description("標準チェックで使用するエラーメッセージです。"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property MyErrMessage() As InputErrorMessage
        Get
            Return _myErrMessage
        End Get
    End Property
    ''' <summary>プロパティです</summary>
    ''' <remarks>
    ''' エラーチェック中かどうかのフラグを公開するプロパティです
    ''' </remarks>
    Public ReadOnly Property IsNowMyErrorChecking() As Boolean
        Get
            Return _isNowMyErrorChecking
        End Get
    End Property
    ''' <summary>拡張コントロールでエラーが発生した場合にエラー内容を表すツールチップを表示する場合は true を設定します</summary>
    <Browsable(True), _
     Category("Extend - エラーツールヒント"), _
     DefaultValue(True), _
     Description("拡張コントロールでエラーが発生した場合にエラー内容を表すツールヒントを表示する場合はTrueを設定します。フォームロードで各コントロールと紐付けを行うのでロードされる前に設定が必要です。")> _
    Public Property ShowErrorToolTip() As Boolean
        Get
            Return _showErrorToolTip
        End Get
        Set(ByVal value As Boolean)
            ' Handlers are attached once in OnLoad according to this value, so changing it
            ' afterwards does not change which controls show tooltips on Enter; it still governs
            ' the ShowInit call in OnShown and the SetErrored handler.
            _showErrorToolTip = value
        End Set
    End Property
    ''' <summary>フォーム標準で使用するエラーツールチップ</summary>
    ''' <remarks>
    ''' フォーム標準でエラーツールチップを使用する場合に使用してください。
    ''' </remarks>
    <Browsable(True), _
     Category("Extend - エラーツールヒント"), _
     Description("フォーム標準で使用するエラーツールチップです。"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ErrorToolTip() As SameToolTip
        Get
            Return _errorToolTip
        End Get
    End Property
    <Browsable(True), _
     Category("Extend - 初期化"), _
     DefaultValue(False), _
     Description("フォームロード終了後に全体をクリアする場合はTrueを設定します。")> _
    Public Property LoadClear() As Boolean
        Get
            Return _loadClear
        End Get
        Set(ByVal value As Boolean)
            _loadClear = value
        End Set
    End Property
    ''' <summary>
    ''' The list order is the navigation order: index 0 is the first area, InputAreaMoveNext goes to
    ''' index+1 and InputAreaMoveBack to index-1. The move and init methods dereference InputPanel
    ''' without a null check, while the two GetActiveInputArea methods skip null entries.
    ''' </summary>
    <Browsable(True), _
     Category("Extend - 初期化"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
     Description("入力エリアとなるパネルをアプリケーションでの入力順に設定してください。")> _
    Public Property InputAreaPanels() As List(Of InputAreaPanelsSetting)
        Get
            Return _inputAreaPanels
        End Get
        Set(ByVal value As List(Of InputAreaPanelsSetting))
            ' The setter replaces the list reference; every method reads _inputAreaPanels at call
            ' time, so a new list takes effect on the next navigation call, but InputAreaInit only
            ' runs from OnLoad.
            _inputAreaPanels = value
        End Set
    End Property
    ''' <summary>Escキーが押された場合の動作を設定します</summary>
    <Browsable(True), _
    Category("Extend - 動作"), _
    DefaultValue(GetType(EscKeyActionList), "None"), _
    Description("Escキーが押された場合の動作を設定します。")> _
    Public Property EscKeyAction() As EscKeyActionList
        Get
            Return _escKeyAction
        End Get
        Set(ByVal value As EscKeyActionList)
            _escKeyAction = value
        End Set
    End Property
    ''' <summary>F10でWindows標準のメニュー呼び出しを無効化する場合は true を設定します</summary>
    ''' <remarks>
    ''' この設定が有効な場合は フォーム.KeyDown 、フォーム.KeyUp にてF10の処理取得が可能です
    ''' </remarks>
    <Browsable(True), _
    Category("Extend - 動作"), _
    DefaultValue(True), _
    Description("F10でWindows標準のメニュー呼び出しを無効化する場合はTrueを設定します。")> _
    Public Property EscKeyF10() As Boolean
        Get
            Return _escKeyF10
        End Get
        Set(ByVal value As Boolean)
            _escKeyF10 = value
        End Set
    End Property
    ''' <summary>フォームロード終了までカーソルを砂時計にする場合は true を設定します</summary>
    ''' <remarks>
    ''' 起動してから表示し終わるまでに時間がかかる場合に有効にしてください。
    ''' </remarks>
    <Browsable(True), _
    Category("Extend - 動作"), _
    DefaultValue(True), _
    Description("フォームが表示されるまでにカーソルを砂時計にする場合はTrueを設定します。")> _
    Public Property ShowWaitCursor() As Boolean
        Get
            Return _showWaitCursor
        End Get
        Set(ByVal value As Boolean)
            _showWaitCursor = value
        End Set
    End Property
    ''' <summary>ユーザーがオペレーションなどでフォームを閉じることをキャンセルする場合はTrueを指定します</summary>
    ''' <remarks>
    ''' 内部メソッドのCloseを実行した場合はユーザーではないと判断します
    ''' </remarks>
    <Browsable(True), _
    Category("Extend - 動作"), _
    DefaultValue(False), _
    Description("ユーザーがオペレーションなどでフォームを閉じることをキャンセルする場合はTrueを設定します")> _
    Public Property CancelUserClose() As Boolean
        Get
            Return _cancelUserClose
        End Get
        Set(ByVal value As Boolean)
            _cancelUserClose = value
        End Set
    End Property
    ''' <summary>プロパティです</summary>
    ''' <remarks>標準のModifiedチェックの動作を設定するプロパティです。モードは画面を閉じる場合とクリアのタイミングで動作します</remarks>
    <Browsable(True), _
     Category("Extend - 動作"), _
     Description("Modifiedのチェック動作を設定します。Modifiedは、画面を閉じる場合とクリアボタンに設定されたボタンを押されたタイミングで動作します"), _
     DefaultValue(GetType(UserModifiedModeList), "None")> _
    Public Property UserModifiedMode() As UserModifiedModeList
        Get
            Return _userModifiedMode
        End Get
        Set(ByVal value As UserModifiedModeList)
            ' None skips the change prompt on close; CheckWithDefaultNoButton makes Cancel the
            ' default button of the prompt, and CheckWithDefaultYesButton leaves OK as the
            ' default.
            _userModifiedMode = value
        End Set
    End Property
    ''' <summary>【内部限定】プロパティです</summary>
    ''' <remarks>ロード完了前はエラーのツールチップを表示しないように制御するプロパティです</remarks>
    <Browsable(False), Category("Extend - 動作")> _
    Public Property SuspendEnterErrorToolTip() As Boolean
        Get
            Return _suspendEnterErrorToolTip
        End Get
        Set(ByVal value As Boolean)
            ' When True, the Enter and grid CellEnter handlers return at once so no tooltip
            ' appears when focus arrives; the Leave handlers, CellUserEditError and the error
            ' provider's SetErrored handler do not read it.
            _suspendEnterErrorToolTip = value
        End Set
    End Property

    ''' <summary>【内部限定】プロパティです</summary>
    ''' <remarks>Loadイベント時に親を非表示スタートする場合使用するプロパティです</remarks>
    Protected Friend Property IsOwnerHide() As Boolean
        Get
            Return _isOwnerHide
        End Get
        Set(ByVal value As Boolean)
            ' Set by ShowDialogHide just before ShowDialog and consumed once in OnLoad; OnLoad's
            ' Finally always sets it back to False, so a later ShowDialog on the same instance
            ' does not hide the owner again.
            _isOwnerHide = value
        End Set
    End Property

    ''' <summary>各コントロールで使用する検索画面の呼び出しキーを設定します</summary>
    <Category("Extend - 検索"), _
     DefaultValue(GetType(Keys), "F"), _
     Browsable(True), _
     Description("各コントロールで使用する検索画面の呼び出しキーを設定します。")> _
    Public Property ControlSearchKey() As Keys
        Get
            Return _controlSearchKey
        End Get
        Set(ByVal value As Keys)
            ' Compared with the KeyCode stored by OnKeyDown, not with the character of the key
            ' press, because KeyPress only carries a character.
            _controlSearchKey = value
        End Set
    End Property
    ''' <summary>各コントロールで使用する検索画面の呼び出し補助キー(Ctrlキー)を使用する場合は true を指定します</summary>
    <Browsable(True), _
     Category("Extend - 検索"), _
     DefaultValue(True), _
     Description("各コントロールで使用する検索画面の呼び出し補助キー(Ctrl)を使用する場合はTrueを設定します。")> _
    Public Property ControlSearchUseCtrlKey() As Boolean
        Get
            Return _controlSearchUseCtrlKey
        End Get
        Set(ByVal value As Boolean)
            _controlSearchUseCtrlKey = value
        End Set
    End Property
    '''<summary>各コントロールで使用する検索画面の呼び出し補助キー(Altキー)を使用する場合は true を指定します</summary>
    <Category("Extend - 検索"), _
     DefaultValue(False), _
     Browsable(True), _
     Description("各コントロールで使用する検索画面の呼び出し補助キー(Alt)を使用する場合はTrueを設定します。")> _
    Public Property ControlSearchUseAltKey() As Boolean
        Get
            Return _controlSearchUseAltKey
        End Get
        Set(ByVal value As Boolean)
            _controlSearchUseAltKey = value
        End Set
    End Property
    '''<summary>各コントロールで使用する検索画面の呼び出し補助キー(Shiftキー)を使用する場合は true を指定します</summary>
    <Category("Extend - 検索"), _
     DefaultValue(False), _
     Browsable(True), _
     Description("各コントロールで使用する検索画面の呼び出し補助キー(Shift)を使用する場合はTrueを設定します。")> _
    Public Property ControlSearchUseShiftKey() As Boolean
        Get
            Return _controlSearchUseShiftKey
        End Get
        Set(ByVal value As Boolean)
            _controlSearchUseShiftKey = value
        End Set
    End Property
    ''' <summary>標準で使用する待ちサブ画面の設定です</summary>
    <Browsable(True), _
     Category("Extend - その他"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
     Description("標準で使用する待ちサブ画面の設定です。")> _
     Public ReadOnly Property WaitWinSetting() As WaitWindowSetting
        Get
            Return _waitWinSetting
        End Get
    End Property
#End Region

#Region "公開(標準エラーチェックメソッド)"
    ''' <summary>
    ''' 標準のエラーリストを再作成します
    ''' </summary>
    Public Sub MyErrorClear()
        '変数初期化
        _myErrList = New List(Of FormErrorInfo)
        ' Replaces the list instead of emptying it, so a list already handed to an error view as
        ' its data source keeps its contents; the focus target is reset so the next MyErrorAdd
        ' with a control picks a new one.
        _myErrFocusControl = Nothing
    End Sub
    ''' <summary>
    ''' 標準のエラーチェックを実行します
    ''' </summary>
    ''' <returns>チェック結果
    ''' True：エラー無し
    ''' False：エラーあり</returns>
    Public Function MyErrorCheck(ByVal grp As Control) As Boolean
        ' The flag is raised only around the tab-order walk. The result is decided afterwards from
        ' _myErrList, which this method does not empty first, so errors added earlier by
        ' MyErrorAdd calls also make the result False.
        _isNowMyErrorChecking = True
        Try
            MyClassErrorCheck(grp)
        Finally
            _isNowMyErrorChecking = False
        End Try

        If _myErrList.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' 標準のエラーリストにエラーが登録されているかどうかを返します
    ''' </summary>
    ''' <returns>
    ''' True：エラーあり
    ''' False：エラー無し</returns>
    Public Function IsMyError() As Boolean
        ' Reads the same list as MyErrorCheck without running any check, so it reflects whatever
        ' has been added since the last MyErrorClear or MyErrorShow.
        If _myErrList.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 標準のエラーリストに登録されているエラーの有無を通知し
    ''' ユーザーに登録されているエラーの確認をおこないます
    ''' </summary>
    Public Sub MyErrorShow()
        '確認してほしい画面を出す
        Using myErrView As New MyErrorView
            ' The view receives the list reference itself; the dialog is modal, so MyErrorClear
            ' only replaces the list after the dialog has returned.
            myErrView.ErrorDataSource = _myErrList
            myErrView.ShowDialog()
            myErrView.Close()
            ' The focus target is the first control passed to MyErrorAdd since the last clear, so
            ' the user lands on the earliest error in check order. Text is selected so typing
            ' replaces it, except in DropDownList combos, which have no editable text.
            If _myErrFocusControl IsNot Nothing Then
                _myErrFocusControl.Focus()
                If TypeOf _myErrFocusControl Is TextBox Then
                    DirectCast(_myErrFocusControl, TextBox).SelectAll()
                ElseIf TypeOf _myErrFocusControl Is ComboBox Then
                    Dim cmb As ComboBox = DirectCast(_myErrFocusControl, ComboBox)
                    If cmb.DropDownStyle <> ComboBoxStyle.DropDownList Then
                        cmb.SelectAll()
                    End If
                End If
            End If
            ' Clearing runs inside the Using block after focus has moved, so each set of errors is
            ' shown once and the next check starts from an empty list.
            MyErrorClear()
        End Using
    End Sub
    ''' <summary>標準のエラーツールヒントを更新制御する分けふうの変数をリセットします</summary>
    Public Sub ErrorPopupHide()
        ' Also called by the Leave handlers and by the SetErrored handler when the error text is
        ' empty.
        _errorToolTip.PopupHide()
    End Sub


    '一番多く使う
    'かつ
    '前にある物わかるので隠匿化
    ''' <summary>
    ''' 標準のエラーリストにエラーを登録します
    ''' </summary>
    ''' <param name="msg">エラーメッセージ</param>
    ''' <param name="focus">エラーを発生させたコントロール</param>
    Public Sub MyErrorAdd(ByVal msg As String, ByVal focus As Control)
        '一般用
        Dim errInfo As New FormErrorInfo
        ' Here "\n" is the two-character backslash-n sequence, since VB has no escapes, and it is
        ' removed rather than turned into a line break, so every entry is one line. The subMsg
        ' overload adds it and this removes it again: msg "Required" with subMsg "Code" becomes
        ' "Required\n(Code)" and is stored as "Required(Code)".
        errInfo.Msg = msg.Replace("\n", "")
        _myErrList.Add(errInfo)

        'フォーカスコントロールを更新する
        If _myErrFocusControl Is Nothing Then
            ' The first call that passes a control fixes the focus target; later calls never
            ' replace it, while passing Nothing leaves the slot open for a later call.
            _myErrFocusControl = focus
        End If
    End Sub

    ''' <summary>標準のエラーリストにエラーを登録します</summary>
    ''' <param name="msg">エラーメッセージ</param>
    ''' <param name="subMsg">エラーサブメッセージ</param>
    ''' <param name="focus">エラーを発生させたコントロール</param>
    Public Sub MyErrorAdd(ByVal msg As String, ByVal subMsg As String, ByVal focus As Control)
        '一般用
        MyErrorAdd(msg & "\n(" & subMsg & ")", focus)
    End Sub

    ''' <summary>
    ''' 標準のエラーリストにエラーを登録します
    ''' </summary>
    ''' <param name="ctl">登録したいコントロール</param>
    Public Sub MyErrorAdd(ByVal ctl As Control)
        ' The control must implement both IInputControl and IInputError, otherwise DirectCast
        ' throws InvalidCastException; the entry reads as the message followed by the display
        ' name, for example "Invalid" and "Date" give "Invalid[ Date ]".
        Dim viewItemName As String = DirectCast(ctl, IInputControl).ControlSetting.ViewItemName
        Dim msg As String = DirectCast(ctl, IInputError).ErrorInfo.ErrorMessage.Replace("\n", "")
        ' A date control with an empty message adds nothing, not even a focus target; any other
        ' control is added even with an empty message, giving an entry that holds only the
        ' bracketed name.
        If TypeOf ctl Is DateControlExBase AndAlso msg.Length = 0 Then
            Return
        End If
        MyErrorAdd(msg & "[ " & viewItemName & " ]", ctl)
    End Sub
#Region "MyErrorAddオーバーロード(GridViewSeries)"
    ''' <summary>エラーリストにグリッドのセルのエラーを登録します(Grid内のエラーすべて)</summary>
    ''' <param name="dgv">対象のグリッドコントロール</param>
    Public Sub MyErrorAddGridCell(ByVal dgv As DataGridViewExBase)
        ' Reuses the single-cell overload for each key of the grid's cell error collection, so
        ' entries follow the order in which that collection enumerates its keys.
        For Each keyCell As DataGridViewCell In dgv.CellErrorInfoList.Keys
            MyErrorAddGridCell(dgv, keyCell)
        Next
    End Sub
    ''' <summary>エラーリストにグリッドのセルのエラーを登録します</summary>
    ''' <param name="dgv">対象のグリッドコントロール</param>
    ''' <param name="cell">対象のセル</param>
    Public Sub MyErrorAddGridCell(ByVal dgv As DataGridViewExBase, ByVal cell As DataGridViewCell)
        ' Cells without an entry are ignored, which lets the index and name overloads be called
        ' for any cell.
        If Not dgv.CellErrorInfoList.ContainsKey(cell) Then
            Return
        End If

        Dim sMsg As New System.Text.StringBuilder
        sMsg.Append(dgv.CellErrorInfoList(cell).ErrorMessage.Replace("\n", ""))
        sMsg.Append("[ ").Append(dgv.ViewItemName).Append(" - ")
        sMsg.Append(dgv.Columns(cell.ColumnIndex).HeaderText).Append(" ]")
        ' Row numbers are shown one-based: a cell with RowIndex 2 under header "Qty" in a grid
        ' whose ViewItemName is "Detail" yields "msg[ Detail - Qty ] (3行目)".
        sMsg.Append(" (").Append(cell.RowIndex + 1).Append("行目)")
        ' The grid, not the cell, becomes the focus target, so MyErrorShow focuses the grid as a
        ' whole.
        MyErrorAdd(sMsg.ToString, dgv)
    End Sub
    ''' <summary>エラーリストにグリッドのセルのエラーを登録します</summary>
    ''' <param name="dgv">対象のグリッドコントロール</param>
    ''' <param name="colIndex">対象の列インデックス</param>
    ''' <param name="rowIndex">対象の行インデックス</param>
    Public Sub MyErrorAddGridCell(ByVal dgv As DataGridViewExBase, ByVal colIndex As Integer, ByVal rowIndex As Integer)
        ' dgv.Item throws for indexes outside the grid before the error lookup is reached.
        MyErrorAddGridCell(dgv, dgv.Item(colIndex, rowIndex))
    End Sub
    ''' <summary>エラーリストにグリッドのセルのエラーを登録します</summary>
    ''' <param name="dgv">対象のグリッドコントロール</param>
    ''' <param name="colName">対象の列名</param>
    ''' <param name="rowIndex">対象の行インデックス</param>
    Public Sub MyErrorAddGridCell(ByVal dgv As DataGridViewExBase, ByVal colName As String, ByVal rowIndex As Integer)
        MyErrorAddGridCell(dgv, dgv.Item(colName, rowIndex))
    End Sub

    ''' <summary>エラーリストにグリッドのセルのエラーを登録します</summary>
    ''' <param name="dgv">対象のグリッドコントロール</param>
    Public Sub MyErrorAddGridRow(ByVal dgv As DataGridViewExBase)
        ' Same pattern as the cell version, over the grid's row error collection.
        For Each keyRow As DataGridViewRow In dgv.RowErrorInfoList.Keys
            MyErrorAddGridRow(dgv, keyRow)
        Next
    End Sub
    ''' <summary>エラーリストにグリッドのセルのエラーを登録します</summary>
    ''' <param name="dgv">対象のグリッドコントロール</param>
    ''' <param name="row">対象のロー</param>
    Public Sub MyErrorAddGridRow(ByVal dgv As DataGridViewExBase, ByVal row As DataGridViewRow)
        If Not dgv.RowErrorInfoList.ContainsKey(row) Then
            Return
        End If

        Dim sMsg As New System.Text.StringBuilder
        sMsg.Append(dgv.RowErrorInfoList(row).ErrorMessage.Replace("\n", ""))
        sMsg.Append("[ ").Append(dgv.ViewItemName).Append(" ]")
        ' Same one-based numbering as cells, taken from row.Index, with no column part in the
        ' brackets.
        sMsg.Append(" (").Append(row.Index + 1).Append("行目)")
        MyErrorAdd(sMsg.ToString, dgv)
    End Sub
    ''' <summary>エラーリストにグリッドのセルのエラーを登録します</summary>
    ''' <param name="dgv">対象のグリッドコントロール</param>
    ''' <param name="rowIndex">対象の行インデックス</param>
    Public Sub MyErrorAddGridRow(ByVal dgv As DataGridViewExBase, ByVal rowIndex As Integer)
        MyErrorAddGridRow(dgv, dgv.Rows(rowIndex))
    End Sub
    ''' <summary>エラーリストにグリッドのセルのエラーを登録します</summary>
    ''' <param name="dgv">対象のグリッドコントロール</param>
    Public Sub MyErrorAddGridAll(ByVal dgv As DataGridViewExBase)
        ' Messages stored for the grid as a whole carry neither row nor column; each becomes its
        ' own entry with the grid as focus target.
        For Each msg As String In dgv.GridErrorInfo.ErrorMessageList
            MyErrorAdd(msg.Replace("\n", "") & "[ " & dgv.ViewItemName & " ]", dgv)
        Next
    End Sub
#End Region
    ''' <summary>先頭コントロールを取得しフォーカスをセットします</summary>
    ''' <param name="cont">フォーカスを取得したい入力エリアのコントロール</param>
    ''' <returns>
    ''' True：フォーカスセット成功
    ''' False：フォーカスセット失敗
    ''' </returns>
    Public Function FocusControlTop(ByVal cont As Control) As Boolean
        ' Looks for the first focusable control in tab order inside cont. The Focus result is
        ' returned as is, so False can also mean a control was found but could not take focus, for
        ' example while the form is not yet visible.
        Dim topControl As Control = GetFocusControlTop(cont)
        If topControl Is Nothing Then
            Return False
        End If

        Dim result As Boolean = topControl.Focus()
        If TypeOf topControl Is TextBox Then
            DirectCast(topControl, TextBox).SelectAll()
        ElseIf TypeOf topControl Is ComboBox Then
            Dim cmb As ComboBox = DirectCast(topControl, ComboBox)
            If cmb.DropDownStyle <> ComboBoxStyle.DropDownList Then
                cmb.SelectAll()
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Assigning ActiveControl does not need the form to be visible, unlike Focus, so this is the
    ''' variant OnLoad calls; it selects no text.
    ''' </summary>
    Public Sub ActiveControlTop(cont As Control)
        Dim topControl As Control = GetFocusControlTop(cont)
        If topControl Is Nothing Then
            Return
        End If
        Me.ActiveControl = topControl
    End Sub

    ''' <summary>渡された入力エリアコントロールを参照しフォーカスを取得できるコントロールを返します</summary>
    ''' <param name="cont">テキストボックスコントロールのフォーカスを取得したい入力エリアのコントロール</param>
    ''' <returns>フォーカスを取得できるコントロール(取得できない場合はNothing)</returns>
    ''' <remarks>渡された入力エリアコントロール上にコントロールがひとつもない場合はNothingを返します。</remarks>
    Public Function GetFocusControlTop(ByVal cont As Control) As Control
        ' A cont of Nothing throws NullReferenceException here; a container without children
        ' returns Nothing.
        If cont.Controls.Count <= 0 Then '子コントロールを持たない場合
            Return Nothing
        End If

        ' Controls(0) is the first child by z-order, not by tab order, so the walks below follow
        ' the tab order starting from it.
        Dim firstControl As Control = cont.Controls(0) '先頭コントロールを取得
        If firstControl Is Nothing Then
            Return Nothing
        End If

        Dim nextControl As Control = firstControl
        Dim oldControl As Control = Nothing
        ' GetNextControl with False steps to the previous control in tab order, including nested
        ' containers. Each focusable one found overwrites oldControl, so when the walk runs off
        ' the start it holds the earliest focusable control before Controls(0). Example: tab order
        ' A (disabled), B, C where C is Controls(0): the walk visits B, then A, and returns B.
        Do Until nextControl Is Nothing
            nextControl = cont.GetNextControl(nextControl, False) '逆入力順で次のコントロールを取得
            If IsSetFocus(nextControl) Then oldControl = nextControl
        Loop

        If oldControl IsNot Nothing Then
            Return oldControl
        End If

        ' Only when nothing earlier qualifies is Controls(0) itself tried, and after that the
        ' forward walk returns the first focusable control following it.
        If IsSetFocus(firstControl) Then
            Return firstControl
        End If

        nextControl = firstControl
        Do Until nextControl Is Nothing
            nextControl = cont.GetNextControl(nextControl, True)
            If IsSetFocus(nextControl) Then Return nextControl
        Loop

        Return Nothing
    End Function
    ''' <summary>渡されたコントロールを参照し拡張コントロールのクリアメソッドをコールします</summary>
    ''' <param name="grp">コントロールコレクションを内包するコントロール(通常はフォーム)</param>
    Public Sub MyControlClear(ByVal grp As Control)
        ' Mode UserCall marks the clear as coming from this public method; the same args object is
        ' read back after the event, so any handler setting Cancel stops the clear.
        Dim controlCancelEventArgs As New MyControlClearingEventArgs(EnumType.ControlClearMode.UserCall, grp)
        RaiseEvent MyControlClearing(Me, controlCancelEventArgs)
        If controlCancelEventArgs.Cancel Then Return

        MyClassControlClear(grp)

        Dim controlClearedEventArgs As New MyControlClearedEventArgs(EnumType.ControlClearMode.UserCall, grp)
        RaiseEvent MyControlCleared(Me, controlClearedEventArgs)
    End Sub
#End Region

#Region "公開(標準内部制御メソッド)"
    ''' <summary>
    ''' Sets IsOwnerHide so OnLoad hides the owner while the dialog loads; the Finally makes the
    ''' owner visible again once ShowDialog returns, also when loading or the dialog throws.
    ''' </summary>
    Public Function ShowDialogHide(ByVal owner As FormExBase) As System.Windows.Forms.DialogResult
        Try
            IsOwnerHide = True
            Return ShowDialog(owner)
        Finally
            owner.Visible = True
        End Try
    End Function
#End Region

#Region "公開(Performメソッド)"
    ''' <summary>
    ''' Calls Form.OnKeyDown directly, so form KeyDown handlers run but this class's OnKeyDown
    ''' override does not, and the key stored for search shortcuts is left unchanged.
    ''' </summary>
    Public Shadows Sub PerformKeyDown(ByVal keyData As Keys)
        Dim keyEvent As New System.Windows.Forms.KeyEventArgs(keyData)
        MyBase.OnKeyDown(keyEvent)
    End Sub
    ''' <summary>
    ''' Likewise bypasses the OnKeyPress override, so neither the Escape handling nor the search
    ''' shortcut logic runs for a simulated key press.
    ''' </summary>
    Public Shadows Sub PerformKeyPress(ByVal keyChar As Char)
        Dim keyEvent As New System.Windows.Forms.KeyPressEventArgs(keyChar)
        MyBase.OnKeyPress(keyEvent)
    End Sub
    Public Shadows Sub PerformKeyUp(ByVal keyData As Keys)
        Dim keyEvent As New System.Windows.Forms.KeyEventArgs(keyData)
        MyBase.OnKeyUp(keyEvent)
    End Sub
#End Region

#Region "公開(入力エリア制御用メソッド)"
    ''' <summary>
    ''' Scans from the last panel down and acts on the highest-index panel that is enabled and
    ''' visible. Example with three panels and index 2 active: panel 2 is cleared, panel 1 enabled
    ''' and focused, panel 2 disabled, buttons set up for panel 1 and InputAreaMoved raised for it.
    ''' At index 0 the panel is only cleared and refocused. If no panel qualifies, nothing happens.
    ''' </summary>
    Public Sub InputAreaMoveBack()
        Dim index As Integer
        For index = _inputAreaPanels.Count - 1 To 0 Step -1
            Dim pnl As PanelExBase = _inputAreaPanels(index).InputPanel
            If pnl.Enabled Then
                If pnl.Visible Then
                    ' The clear goes through MyControlClear, so a MyControlClearing handler can
                    ' cancel the clear while the move to the previous panel still happens.
                    MyControlClear(pnl)
                    If index = 0 Then
                        FocusControlTop(pnl)
                    Else
                        ' The previous panel is enabled before focusing because a child of a
                        ' disabled panel reports Enabled as False and IsSetFocus would reject
                        ' every candidate; the current panel is disabled only after focus has left
                        ' it.
                        _inputAreaPanels(index - 1).InputPanel.Enabled = True
                        FocusControlTop(_inputAreaPanels(index - 1).InputPanel)
                        pnl.Enabled = False
                        InputAreaSetupButtons(Me, _inputAreaPanels(index - 1).InputPanel)
                        RaiseEvent InputAreaMoved(Me, New InputAreaMovedEventArgs(_inputAreaPanels(index - 1).InputPanel))
                    End If
                    Exit Sub
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Uses the same highest-enabled-visible scan as InputAreaMoveBack but clears nothing; when the
    ''' active panel is already the last one nothing changes and no event is raised.
    ''' </summary>
    Public Sub InputAreaMoveNext()
        Dim index As Integer
        For index = _inputAreaPanels.Count - 1 To 0 Step -1
            Dim pnl As PanelExBase = _inputAreaPanels(index).InputPanel
            If pnl.Enabled Then
                If pnl.Visible Then
                    If index = _inputAreaPanels.Count - 1 Then Exit Sub
                    _inputAreaPanels(index + 1).InputPanel.Enabled = True
                    FocusControlTop(_inputAreaPanels(index + 1).InputPanel)
                    pnl.Enabled = False
                    InputAreaSetupButtons(Me, _inputAreaPanels(index + 1).InputPanel)
                    RaiseEvent InputAreaMoved(Me, New InputAreaMovedEventArgs(_inputAreaPanels(index + 1).InputPanel))
                    Exit Sub
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' With isClear the whole form is cleared, cancellably, before the list is checked, so a form
    ''' without input areas is still cleared. Panel 0 is then enabled, focused and its buttons set
    ''' before every later panel is disabled, and the event is raised for panel 0.
    ''' </summary>
    Public Sub InputAreaMoveFirst(ByVal isClear As Boolean)
        If isClear Then
            MyControlClear(Me)
        End If

        If _inputAreaPanels.Count <= 0 Then Return

        Dim pnl As PanelExBase = _inputAreaPanels(0).InputPanel
        Dim isChangeEnabled As Boolean = False
        If pnl.Enabled = False Then isChangeEnabled = True
        pnl.Enabled = True
        FocusControlTop(pnl)
        InputAreaSetupButtons(Me, pnl)
        Dim index As Integer
        For index = 1 To _inputAreaPanels.Count - 1
            _inputAreaPanels(index).InputPanel.Enabled = False
        Next
        RaiseEvent InputAreaMoved(Me, New InputAreaMovedEventArgs(pnl))
    End Sub
    ''' <summary>
    ''' Each listed control's IsControlClear flag is inverted for the duration of a full clear and
    ''' inverted back afterwards, so a control with the flag True takes part with it False; listing
    ''' the same control twice cancels its inversion.
    ''' </summary>
    Public Sub InputAreaMoveFirst(ByVal noClearControls As List(Of IControlClear))
        '一回逆転
        For Each ctl As IControlClear In noClearControls
            ctl.IsControlClear = Not ctl.IsControlClear
        Next

        '処理実行
        InputAreaMoveFirst(True)

        '逆転を戻す
        For Each ctl As IControlClear In noClearControls
            ctl.IsControlClear = Not ctl.IsControlClear
        Next
    End Sub
    ''' <summary>
    ''' Called from OnLoad before the base Load event: panel 0 is enabled and its buttons
    ''' configured, every other panel is disabled, and focus is not moved. An empty list changes
    ''' nothing.
    ''' </summary>
    Public Sub InputAreaInit()
        For index As Integer = 0 To _inputAreaPanels.Count - 1
            Dim pnl As PanelExBase = _inputAreaPanels(index).InputPanel
            If index = 0 Then
                pnl.Enabled = True
                InputAreaSetupButtons(Me, pnl)
            Else
                pnl.Enabled = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Unlike the move methods this scans upward from index 0 and skips null entries, returning the
    ''' lowest-index panel that is enabled and visible; when only one panel is enabled, as the
    ''' navigation methods leave it, both directions find the same panel.
    ''' </summary>
    Public Function GetActiveInputArea() As PanelExBase
        If _inputAreaPanels.Count = 0 Then Return Nothing

        Dim index As Integer
        For index = 0 To _inputAreaPanels.Count - 1
            Dim pnlInfo As InputAreaPanelsSetting = _inputAreaPanels(index)
            If pnlInfo Is Nothing Then Continue For
            If pnlInfo.InputPanel Is Nothing Then Continue For
            If pnlInfo.InputPanel.Enabled = False Then Continue For
            If pnlInfo.InputPanel.Visible = False Then Continue For
            Return pnlInfo.InputPanel
        Next
        Return Nothing
    End Function
    ''' <summary>現在表示されている入力エリアの設定を取得します</summary>
    ''' <returns>該当の入力エリア設定</returns>
    Public Function GetActiveInputAreaSetting() As InputAreaPanelsSetting
        ' Returns the settings entry rather than the panel, which FormClosing needs for
        ' IsUserModifiedTarget.
        If _inputAreaPanels.Count = 0 Then Return Nothing

        Dim index As Integer
        For index = 0 To _inputAreaPanels.Count - 1
            Dim pnlInfo As InputAreaPanelsSetting = _inputAreaPanels(index)
            If pnlInfo Is Nothing Then Continue For
            If pnlInfo.InputPanel Is Nothing Then Continue For
            If pnlInfo.InputPanel.Enabled = False Then Continue For
            If pnlInfo.InputPanel.Visible = False Then Continue For
            Return pnlInfo
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' 渡されたコントロールを参照し実装したIUserModifiedにてフラグを取得します
    ''' </summary>
    ''' <param name="grp">コントロールコレクションを内包するコントロール(通常はフォーム)</param>
    ''' <returns>処理結果 True：変更あり、False：変更なし</returns>
    Public Function MyControlUserModified(ByVal grp As Control) As Boolean
        ' Depth-first search that returns on the first control whose UserModified is True; a
        ' control implementing IUserModified is checked itself and, unless it is a UserControl,
        ' its children are searched too.
        For Each grpControl As Control In grp.Controls
            If TypeOf grpControl Is IUserModified Then
                If DirectCast(grpControl, IUserModified).UserModified Then Return True
            End If
            ' A UserControl's children are not visited; only the UserControl's own IUserModified
            ' answer counts for it.
            If TypeOf grpControl Is UserControl Then Continue For '内包しているのでとらえなくて良い
            If grpControl.Controls.Count > 0 Then
                If MyControlUserModified(grpControl) Then Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' 渡されたコントロールを参照し実装したIUserModifiedにてフラグを読み込み
    ''' ユーザーに対してのメッセージを表示しOKが押されたことを返却します
    ''' </summary>
    ''' <param name="grp">コントロールコレクションを内包するコントロール</param>
    ''' <param name="msgList">使用するメッセージ</param>
    ''' <returns>処理結果 True：キャンセル、False：処理継続</returns>
    Public Function MyControlUserModified(ByVal grp As Control, ByVal msgList As UserModifiedMsgList) As Boolean
        ' No changes means no prompt and False. Otherwise the meaning differs from the first
        ' overload: True here means the user chose Cancel and the caller should stop.
        If MyControlUserModified(grp) = False Then
            Return False 'もし変更がない場合はFalseで返却
        End If

        Dim sMsg As New System.Text.StringBuilder
        Select Case msgList
            Case UserModifiedMsgList.ClearMsg
                sMsg.Append("画面の内容が変更されています。").AppendLine()
                sMsg.Append("入力された内容をクリアしてもよろしいですか？")
            Case UserModifiedMsgList.CloseMsg
                sMsg.Append("画面の内容が変更されています。").AppendLine()
                sMsg.Append("画面を閉じてもよろしいですか？")
        End Select

        ' In OKCancel Button1 is OK and Button2 is Cancel; only CheckWithDefaultNoButton moves the
        ' default to Cancel, every other mode keeps OK, including None when this is called
        ' directly.
        Dim defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1
        If _userModifiedMode = UserModifiedModeList.CheckWithDefaultNoButton Then
            defaultButton = MessageBoxDefaultButton.Button2
        End If

        If MessageBox.Show(sMsg.ToString, "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, defaultButton) = Windows.Forms.DialogResult.OK Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 渡されたコントロールを参照しIUserModifiedのリセットを行います
    ''' </summary>
    ''' <param name="grp">コントロールコレクションを内包するコントロール</param>
    Public Sub MyControlUserModifiedReset(ByVal grp As Control)
        ' Mirrors the change search but resets every IUserModified control, not just the first,
        ' and again leaves UserControl children to the UserControl itself.
        For Each grpControl As Control In grp.Controls
            If TypeOf grpControl Is IUserModified Then
                DirectCast(grpControl, IUserModified).UserModifiedReset()
            End If
            If TypeOf grpControl Is UserControl Then Continue For
            If grpControl.Controls.Count > 0 Then
                MyControlUserModifiedReset(grpControl)
            End If
        Next
    End Sub
#End Region

#Region "内部(コントロール永続化制御用メソッド)"
    ''' <summary>コントロールの最後に入力された値を取得します</summary>
    ''' <param name="iManagement">コントロール用永続化インターフェース</param>
    ''' <returns>永続化されている値</returns>
    Protected Friend Function ControlValueRead(ByVal iManagement As IControlValueManagement) As String
        ' SharedInfo must be set before any persistence call, since its path is read without a
        ' null check; a missing file yields Nothing without creating anything.
        If Not File.Exists(SharedInfo.ControlValueManagementPath) Then Return Nothing
        Dim key As String = ControlValueCreateNodeKey(iManagement)
        Return SharedIO.SimpleXmlDocumentRead(SharedInfo.ControlValueManagementPath, key.ToString, Nothing)
    End Function

    ''' <summary>コントロールの最後に入力された値を書き込みます</summary>
    ''' <param name="iManagement">コントロール用永続化インターフェース</param>
    ''' <param name="value">書き込みたい値</param>
    Protected Friend Sub ControlValueWrite(ByVal iManagement As IControlValueManagement, ByVal value As String)
        Dim key As String = ControlValueCreateNodeKey(iManagement)
        SharedIO.SimpleXmlDocumentWrite(SharedInfo.ControlValueManagementPath, key.ToString, value, True, True)
    End Sub
    ''' <summary>コントロールの最後に入力された値を書き込みます</summary>
    ''' <param name="iManagement">コントロール用永続化インターフェース</param>
    ''' <param name="value">書き込みたい値</param>
    ''' <param name="isNullWrite">読み取った時点で存在しなくてもNothingを永続化しない場合はTrueを設定します</param>
    Protected Friend Sub ControlValueWrite(ByVal iManagement As IControlValueManagement, ByVal value As String, ByVal isNullWrite As Boolean)
        ' With isNullWrite False a Nothing value is skipped and nothing is written; with True it
        ' is stored as an empty string. Non-null values are written either way.
        If value Is Nothing Then
            If isNullWrite = False Then Exit Sub
            value = ""
        End If
        ControlValueWrite(iManagement, value)
    End Sub
    ''' <summary>ノードに渡すキーを作成します</summary>
    ''' <param name="iManagement">コントロール用永続化インターフェース</param>
    ''' <returns>ノードに渡すキー</returns>
    Protected Function ControlValueCreateNodeKey(ByVal iManagement As IControlValueManagement) As String
        Dim useKey As New System.Text.StringBuilder
        ' UniqueKey builds "FormName.ControlName", for example "Form1.txtCode", so the same
        ' control name on different forms is stored separately; OriginalKey uses the control's own
        ' key as given and throws when it is empty. Any other enum value yields an empty key.
        Select Case iManagement.ControlValueAccessKey
            Case EnumType.ControlValueAccessKeyList.UniqueKey
                ' The DirectCast throws InvalidCastException when the implementer of
                ' IControlValueManagement is not a Control.
                useKey.Append(Me.Name).Append(".").Append(DirectCast(iManagement, Control).Name)
            Case EnumType.ControlValueAccessKeyList.OriginalKey
                If String.IsNullOrEmpty(iManagement.ControlValueOriginalKey) Then
                    Throw New Exceptions.BaseException("[ ControlValueAccessKey = OriginalKey ]が指定されている場合は、ControlValueOriginalKeyに値を設定する必要があります。", False)
                End If
                useKey.Append(iManagement.ControlValueOriginalKey)
        End Select
        Return useKey.ToString
    End Function
#End Region

#Region "内部(画面制御補助メソッド)"
    ''' <summary>
    ''' Starts True and is lowered only for the duration of the shadowed Close; FormClosing reads
    ''' it, so any close not routed through that method, such as the title-bar button, Alt+F4 or
    ''' Close on a Form-typed reference, counts as a user close.
    ''' </summary>
    Private _isUserClose As Boolean = True
    Public Function IsUserClose() As Boolean
        Return _isUserClose
    End Function
    ''' <summary>押されたキー(KeyEventaArgsでは取れない)を取るのに使用します</summary>
    Private _keyDownChar As Keys = Keys.A
    ''' <summary>
    ''' Stores only the KeyCode, without modifier bits, because KeyPress delivers just a character;
    ''' IsMustControlSearch compares this stored code with ControlSearchKey. Keys.A is the value
    ''' held before any key has passed through here.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        _keyDownChar = e.KeyCode
        MyBase.OnKeyDown(e)
    End Sub
    ''' <summary>
    ''' Escape handling and search shortcuts run before the base KeyPress event, so form KeyPress
    ''' handlers see e.Handled already True when a search was started.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'Escキーが押された場合の共通動作
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Escape) Then
            With My.Computer.Keyboard
                ' Escape acts only with no modifier held, read from the live keyboard state.
                ' CloseNoMessage calls this class's Close, so the close is not a user close and
                ' CancelUserClose does not block it, while the change prompt in FormClosing still
                ' can.
                If .AltKeyDown = False AndAlso .CtrlKeyDown = False AndAlso .ShiftKeyDown = False Then
                    Select Case _escKeyAction
                        Case EscKeyActionList.None
                            '何もしない

                        Case EscKeyActionList.CloseNoMessage
                            Me.Close()

                    End Select
                End If
            End With
        End If

        '検索ボタンを持つコントロール処理
        If TypeOf Me.ActiveControl Is IControlSearch Then
            ' For a control that offers search, the shortcut must match and the control must be
            ' enabled, visible and, for a TextBox, not read-only; only then is the search run and
            ' the key press marked handled.
            Dim ctrlSearch As IControlSearch = DirectCast(ActiveControl, IControlSearch)
            If IsMustControlSearch(ctrlSearch) Then
                Dim isMustSearch As Boolean = True
                If ActiveControl.Enabled = False Then isMustSearch = False
                If ActiveControl.Visible = False Then isMustSearch = False
                If TypeOf ActiveControl Is TextBox Then
                    If DirectCast(ActiveControl, TextBox).ReadOnly Then
                        isMustSearch = False
                    End If
                End If
                If isMustSearch Then
                    ctrlSearch.ControlSearchExcute()
                    e.Handled = True
                End If
            End If
        ElseIf TypeOf Me.ActiveControl Is DataGridViewExBase Then
            ' For a grid, the search settings come from the current cell's column, found through
            ' CurrentCellAddress.X.
            Dim dgv As DataGridViewExBase = DirectCast(Me.ActiveControl, DataGridViewExBase)
            If dgv.CurrentCell IsNot Nothing Then
                Dim col As System.Windows.Forms.DataGridViewColumn = dgv.Columns(dgv.CurrentCellAddress.X)
                ' Search is allowed when MaxEditRows is below 1, when the grid has fewer than
                ' MaxEditRows+1 rows, or when the current row is not the last. Example:
                ' MaxEditRows 5 and RowCount 6 blocks row index 5 but allows row index 4; with
                ' RowCount 5 every row is allowed.
                If dgv.MaxEditRows < 1 OrElse dgv.RowCount < dgv.MaxEditRows + 1 OrElse dgv.CurrentCell.RowIndex < dgv.RowCount - 1 Then
                    If TypeOf col Is IControlSearch Then
                        Dim colSearch As IControlSearch = DirectCast(col, IControlSearch)
                        If IsMustControlSearch(colSearch) Then
                            ' A read-only current cell suppresses the search, matching the
                            ' read-only TextBox rule above.
                            If Not dgv.CurrentCell.ReadOnly Then
                                colSearch.ControlSearchExcute()
                                e.Handled = True
                            End If
                        End If
                    End If
                End If
            End If
        End If

        MyBase.OnKeyPress(e)
    End Sub
    ''' <summary>検索操作が有効かどうかを返します</summary>
    ''' <param name="iSearch">対象のコントロール</param>
    ''' <returns>結果</returns>
    Private Function IsMustControlSearch(ByVal iSearch As IControlSearch) As Boolean
        ' A search mode of None never searches. Each modifier's live state must equal its
        ' configured flag and the key stored in OnKeyDown must equal ControlSearchKey; with the
        ' defaults Ctrl+F passes while Ctrl+Shift+F and plain F do not.
        If iSearch.ControlSearchMode = EnumType.ControlSearchModeList.None Then
            Return False
        End If

        If My.Computer.Keyboard.CtrlKeyDown <> _controlSearchUseCtrlKey Then Return False
        If My.Computer.Keyboard.AltKeyDown <> _controlSearchUseAltKey Then Return False
        If My.Computer.Keyboard.ShiftKeyDown <> _controlSearchUseShiftKey Then Return False
        If _keyDownChar <> Me._controlSearchKey Then Return False

        Return True
    End Function
#End Region

#Region "内部(標準イベント)"
    ''' <summary>フォームロードイベントです</summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Order matters: handlers are attached and the first input area enabled before the base
        ' OnLoad raises Load, so Load handlers already see that state; the optional clear and the
        ' choice of initial control come after Load. DesignMode skips the panel, clear and focus
        ' steps.
        If _showWaitCursor Then Cursor.Current = Cursors.WaitCursor
        Try
            '各コントロールのイベント追加
            MyClassControlInit(Me)

            If Not Me.DesignMode Then InputAreaInit()

            '前段階のロードを実行
            MyBase.OnLoad(e)

            If Not Me.DesignMode Then
                'クリア
                If _loadClear Then MyControlClear(Me)

                ' Searches the whole form's tab order, not just the active panel; since the other
                ' panels are disabled by then, their controls are not candidates.
                ActiveControlTop(Me)
            End If

            '親を隠蔽してスタートする場合
            If IsOwnerHide Then
                ' The owner is hidden only when one exists; the flag is cleared here and again in
                ' Finally, so it affects exactly one load.
                If Me.Owner IsNot Nothing Then
                    IsOwnerHide = False
                    Me.Owner.Visible = False
                End If
            End If
        Finally
            ' Restores the cursor even when Load throws, and resets IsOwnerHide so a later
            ' ShowDialog without ShowDialogHide does not hide the owner.
            If _showWaitCursor Then Cursor.Current = Cursors.Default
            IsOwnerHide = False '何かしらの理由でフォームが閉まる時に戻さなければならない
        End Try
    End Sub
    ''' <summary>フォームが表示されたイベントです</summary>
    Protected Overrides Sub OnShown(e As System.EventArgs)
        Try
            ' Each showing starts with closes counted as user closes.
            _isUserClose = True
            '開始時にコントロール状態を取得する
            If Not Me.DesignMode AndAlso _showErrorToolTip Then
                ' ShowInit gets the form only once it is shown, only outside design mode and only
                ' when the tooltip option is on.
                _errorToolTip.ShowInit(Me)
            End If

            If TypeOf Me.ActiveControl Is DataGridView Then
                Dim dgv As DataGridView = DirectCast(Me.ActiveControl, DataGridView)
                If dgv.CurrentCell IsNot Nothing Then
                    ' When the initially active grid opened in edit mode, ending and restarting
                    ' the edit with BeginEdit(True) makes the editor select all the cell's text
                    ' now that the form is visible.
                    If dgv.CurrentCell.IsInEditMode Then
                        dgv.EndEdit() '編集を終了する
                        dgv.BeginEdit(True) '編集をスタートする。このタイミングだと選択もされる
                    End If
                End If
            End If

            MyBase.OnShown(e)
        Finally
            ' Resets the cursor again, covering cursor changes made between Load and Shown.
            If _showWaitCursor Then Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>Windowsのメニュバーを起動するキーコマンドを無効にする場合に制御を行います</summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As Keys) As Boolean
        ' Intercepts only F10 with no modifier bits. For the two message values matched below it
        ' raises the form's KeyUp or KeyDown through the base methods, skipping this class's
        ' OnKeyDown override, and for any F10 message it returns True so base processing never
        ' receives the key.
        If _escKeyF10 Then
            If keyData = Keys.F10 Then
                Select Case msg.Msg
                    Case &H105
                        MyBase.OnKeyUp(New KeyEventArgs(keyData))
                    Case &H104
                        MyBase.OnKeyDown(New KeyEventArgs(keyData))
                End Select
                Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    ''' <summary>フォームに対してコンボボックスが選択された状態でCtrl+Returnキーが押された場合はOnKeyDownに対してイベントを発生させます</summary>
    ''' <param name="keyData">キーコード</param>
    ''' <returns>キーが処理されたかどうか</returns>
    ''' <remarks><paramref name="keyData" />に<paramref name="keyData" /></remarks>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Ctrl+Return on a ComboBox with Shift and Alt up becomes a form KeyDown and is consumed,
        ' so the combo and default dialog-key handling do not get it; the KeyCode mask strips
        ' modifier bits so only the key itself is compared.
        If Me.ActiveControl IsNot Nothing Then
            If TypeOf Me.ActiveControl Is ComboBox Then
                If (keyData And Windows.Forms.Keys.KeyCode) = Keys.Return Then
                    If My.Computer.Keyboard.CtrlKeyDown Then
                        If My.Computer.Keyboard.ShiftKeyDown = False Then
                            If My.Computer.Keyboard.AltKeyDown = False Then
                                Dim keyEvent As New System.Windows.Forms.KeyEventArgs(keyData)
                                MyBase.OnKeyDown(keyEvent)
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Shadows means only calls through a FormExBase-typed reference or from inside the class reach
    ''' this method. The flag is restored in Finally, so after a close cancelled by a handler, later
    ''' closes count as user closes again.
    ''' </summary>
    Public Shadows Sub Close()
        _isUserClose = False
        Try
            MyBase.Close()
        Finally
            _isUserClose = True
        End Try
    End Sub
#End Region

#Region "非公開(標準エラーチェックメソッド)"
    ''' <summary>
    ''' Filled by the MyErrorAdd overloads in call order and consumed by MyErrorShow.
    ''' </summary>
    Private _myErrList As New List(Of FormErrorInfo)
    ''' <summary>
    ''' Holds the first non-Nothing control passed to MyErrorAdd since the last MyErrorClear.
    ''' </summary>
    Private _myErrFocusControl As Control = Nothing
#End Region

#Region "非公開(標準イベント)"
    ''' <summary>
    ''' Attached in OnLoad to every IInputError control's Enter event; shows the text obtained by
    ''' calling ErrorInfo with an empty string and True, and nothing when that text is empty.
    ''' </summary>
    Private Sub ErrorToolTipTargetEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        If _suspendEnterErrorToolTip Then Return

        Dim msg As String = DirectCast(sender, IInputError).ErrorInfo("", True)
        If msg.Length = 0 Then Return

        Dim ctrl As Control = DirectCast(sender, Control)
        _errorToolTip.ShowPopup(msg, ctrl)
    End Sub
    Private Sub ErrorToolTipTargetLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorToolTip.PopupHide()
    End Sub
    ''' <summary>
    ''' Uses the cell's ErrorText and shows it only when the grid is in the active control chain and
    ''' not inside its own clear, so errors on an unfocused grid or set during clearing do not pop
    ''' up.
    ''' </summary>
    Private Sub ErrorToolTipTargetGridCellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If _suspendEnterErrorToolTip Then Return

        Dim targetCell As DataGridViewCell = DirectCast(sender, DataGridViewExBase).Item(e.ColumnIndex, e.RowIndex)
        Dim msg As String = targetCell.ErrorText
        If msg.Length = 0 Then Return

        If IsActiveDataGridView(sender) = False Then Return
        If IsNowControlClearDataGridView(sender) Then Return

        Dim ctrl As Control = DirectCast(sender, Control)
        _errorToolTip.ShowPopup(msg, ctrl, targetCell)
    End Sub
    Private Sub ErrorToolTipTargetGridCellLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        _errorToolTip.PopupHide()
    End Sub
    ''' <summary>
    ''' Applies the same active-grid and clearing checks as CellEnter, but ignores
    ''' SuspendEnterErrorToolTip.
    ''' </summary>
    Private Sub ErrorToolTipTargetGridCellUserEditError(ByVal sender As Object, e As CellUserEditErrorEventArgs)
        Dim msg As String = e.Cell.ErrorText
        If msg.Length = 0 Then Return

        If IsActiveDataGridView(sender) = False Then Return
        If IsNowControlClearDataGridView(sender) Then Return

        Dim ctrl As Control = DirectCast(sender, Control)
        _errorToolTip.ShowPopup(msg, ctrl, e.Cell)
    End Sub
    ''' <summary>
    ''' True when the active control is the sender or one of its ancestors, or when the sender is an
    ''' ancestor of the active control, as when a cell editor hosted inside the grid has focus.
    ''' </summary>
    Private Function IsActiveDataGridView(ByVal sender As Object) As Boolean
        If Me.ActiveControl Is Nothing Then Return False

        Dim senderControl As Control = DirectCast(sender, Control)
        Do Until senderControl Is Nothing
            If Me.ActiveControl.Equals(senderControl) Then
                Return True
            End If
            senderControl = senderControl.Parent
        Loop

        Dim activeCtl As Control = Me.ActiveControl
        Do Until activeCtl Is Nothing
            If sender.Equals(activeCtl) Then
                Return True
            End If
            activeCtl = activeCtl.Parent
        Loop

        Return False
    End Function
    ''' <summary>
    ''' Any sender that is not a DataGridViewExBase counts as not clearing.
    ''' </summary>
    Private Function IsNowControlClearDataGridView(ByVal sender As Object) As Boolean
        If TypeOf sender Is DataGridViewExBase = False Then Return False

        Return DirectCast(sender, DataGridViewExBase).IsNowControlClear
    End Function

    ''' <summary>
    ''' Passes Enabled changes of a link-capable control, with its LinkControl list, to
    ''' SharedControl; the Visible handler below does the same for visibility.
    ''' </summary>
    Private Sub LinkControlAnyEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim linkCtl As ILinkControl = DirectCast(sender, ILinkControl)
        SharedControl.LinkEnabledExcute(DirectCast(sender, Control), linkCtl.LinkControl)
    End Sub

    Private Sub LinkControlAnyVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim linkCtl As ILinkControl = DirectCast(sender, ILinkControl)
        SharedControl.LinkEnabledVisible(DirectCast(sender, Control), linkCtl.LinkControl)
    End Sub
    ''' <summary>LinkControlに検索ボタン用のラベルが設定されていた場合にコントロールをコードで追加しますします</summary>
    ''' <param name="ctl">対象のコントロール</param>
    Private Sub SetLinkControlSearch(ByVal ctl As Control)
        ' Only controls implementing both IControlSearch and ILinkControl get past here. Each
        ' linked LabelExBase is told which control it searches for, and the control adds its click
        ' handler to the label; other link targets, null entries and a null or empty list are
        ' skipped.
        If TypeOf ctl Is IControlSearch = False Then Return

        Dim srcCtl As IControlSearch = DirectCast(ctl, IControlSearch)
        Dim iLinks As List(Of LinkControlSetteing) = DirectCast(ctl, ILinkControl).LinkControl

        '存在するコントロールかどうかを設定
        If iLinks IsNot Nothing Then
            If iLinks.Count <= 0 Then Return

            For Each link As LinkControlSetteing In iLinks
                If link.LinkControl Is Nothing Then Continue For
                If TypeOf link.LinkControl Is LabelExBase = False Then Continue For

                Dim linkCtl As LabelExBase = DirectCast(link.LinkControl, LabelExBase)
                linkCtl.SetSearchLinkControl(ctl)
                srcCtl.SearchIconClickAddHandler(DirectCast(link.LinkControl, LabelExBase))
            Next
        End If
    End Sub
#End Region

#Region "非公開(標準メソッド)"
    ''' <summary>標準エラーチェックメソッド実処理</summary>
    ''' <param name="grp">コントロールコレクションを内包するコントロール(通常はフォーム)</param>
    Private Sub MyClassErrorCheck(ByVal grp As Control)
        ' Controls are visited in the order of the sorted dictionary from GetTabOrderControls,
        ' which sets the error list order and so which control MyErrorShow focuses. An IInputError
        ' control is checked through that interface even if it is a grid; other grids use
        ' ErrorCheckAll and add cell, row and whole-grid messages in that order.
        Dim sortList As SortedDictionary(Of String, Control) = SharedControl.GetTabOrderControls(grp)
        For Each grpControl As Control In sortList.Values
            If TypeOf grpControl Is IInputError Then
                Dim iInput As IInputError = DirectCast(grpControl, IInputError)
                If iInput.ErrorCheck() = False Then
                    MyErrorAdd(grpControl)
                End If
            ElseIf TypeOf grpControl Is DataGridViewExBase Then
                Dim dgvControl As DataGridViewExBase = DirectCast(grpControl, DataGridViewExBase)
                If dgvControl.ErrorCheckAll = False Then
                    MyErrorAddGridCell(dgvControl)
                    MyErrorAddGridRow(dgvControl)
                    MyErrorAddGridAll(dgvControl)
                End If
            End If
        Next
    End Sub
    ''' <summary>標準クリアメソッド実処理</summary>
    ''' <param name="grp">コントロールコレクションを内包するコントロール(通常はフォーム)</param>
    Private Sub MyClassControlClear(ByVal grp As Control)
        ' Children are cleared before their container; unlike the change search, the walk also
        ' descends into UserControls, so a UserControl implementing IControlClear is cleared after
        ' its own children.
        For Each grpControl As Control In grp.Controls
            If grpControl.Controls.Count > 0 Then
                MyClassControlClear(grpControl)
            End If
            If TypeOf grpControl Is IControlClear Then
                Dim iClear As IControlClear = DirectCast(grpControl, IControlClear)
                iClear.ControlClear()
            End If
        Next
    End Sub
    ''' <summary>イニシャライズメソッドオーバーロード</summary>
    ''' <param name="grp">コントロールコレクションを内包するコントロール(通常はフォーム)</param>
    Private Sub MyClassControlInit(ByVal grp As Control)
        ' Entry point used by OnLoad; only this top-level call creates the label list and
        ' reparents the collected labels.
        MyClassControlInit(grp, True, Nothing)
    End Sub
    ''' <summary>標準クリアメソッド実処理オーバーロード</summary>
    ''' <param name="grp">コントロールコレクションを内包するコントロール(通常はフォーム)</param>
    Private Sub MyClassControlInit(ByVal grp As Control, ByVal isFirst As Boolean, ByRef labelParents As List(Of LabelExBase))
        ' labelParents is passed ByRef through the recursion so nested calls add to the one list
        ' created here.
        If isFirst Then labelParents = New List(Of LabelExBase)

        For Each grpControl As Control In grp.Controls
            If grpControl.Controls.Count > 0 Then
                MyClassControlInit(grpControl, False, labelParents)
            End If
            ' Tooltip handlers depend on ShowErrorToolTip at load time; through the ElseIf a grid
            ' that also implements IInputError gets the plain Enter and Leave handlers instead of
            ' the cell handlers.
            If ShowErrorToolTip Then
                If TypeOf grpControl Is IInputError Then
                    AddHandler grpControl.Enter, AddressOf ErrorToolTipTargetEnter
                    AddHandler grpControl.Leave, AddressOf ErrorToolTipTargetLeave
                ElseIf TypeOf grpControl Is DataGridViewExBase Then
                    With DirectCast(grpControl, DataGridViewExBase)
                        AddHandler .Leave, AddressOf ErrorToolTipTargetLeave
                        AddHandler .CellEnter, AddressOf ErrorToolTipTargetGridCellEnter
                        AddHandler .CellLeave, AddressOf ErrorToolTipTargetGridCellLeave
                        AddHandler .CellUserEditError, AddressOf ErrorToolTipTargetGridCellUserEditError
                    End With
                End If
            End If
            ' Link handlers and search labels are set up whatever the tooltip setting.
            If TypeOf grpControl Is ILinkControl Then
                Dim iLink As ILinkControl = DirectCast(grpControl, ILinkControl)
                AddHandler iLink.EnabledAnyChanged, AddressOf LinkControlAnyEnabledChanged
                AddHandler iLink.VisibleAnyChanged, AddressOf LinkControlAnyVisibleChanged

                SetLinkControlSearch(grpControl)
            End If

            ' Labels with a LoadParent are only collected here; moving them inside this loop would
            ' change the Controls collection being enumerated.
            If TypeOf grpControl Is LabelExBase Then
                Dim ctrl As LabelExBase = DirectCast(grpControl, LabelExBase)
                If ctrl.LoadParent IsNot Nothing Then
                    labelParents.Add(ctrl)
                End If
            ElseIf TypeOf grpControl Is ButtonExBase Then
                Dim ctrl As ButtonExBase = DirectCast(grpControl, ButtonExBase)
                ctrl.AddHandlerFormKeyDown()
            ElseIf TypeOf grpControl Is DateControlExBase Then
                Dim ctrl As DateControlExBase = DirectCast(grpControl, DateControlExBase)
                ctrl.MyInit()
            ElseIf TypeOf grpControl Is ToolStripExBase Then
                Dim ctrl As ToolStripExBase = DirectCast(grpControl, ToolStripExBase)
                If ctrl.UseCustomRenderer Then
                    ctrl.SetMyRenderer()
                End If
            ElseIf TypeOf grpControl Is DataGridViewExBase Then
                Dim ctrl As DataGridViewExBase = DirectCast(grpControl, DataGridViewExBase)
                Dim i As Integer
                ' Header alignment is copied from each extended column type, row alignment only
                ' from text box columns; NotSet leaves the existing style untouched.
                For i = 0 To ctrl.ColumnCount - 1
                    If TypeOf ctrl.Columns(i) Is DataGridViewTextBoxColumnExBase Then
                        Dim col As DataGridViewTextBoxColumnExBase = DirectCast(ctrl.Columns(i), DataGridViewTextBoxColumnExBase)
                        If col.AlignmentHead <> DataGridViewContentAlignment.NotSet Then
                            col.HeaderCell.Style.Alignment = col.AlignmentHead
                        End If
                        If col.AlignmentRows <> DataGridViewContentAlignment.NotSet Then
                            col.DefaultCellStyle.Alignment = col.AlignmentRows
                        End If
                    ElseIf TypeOf ctrl.Columns(i) Is DataGridViewButtonColumnExBase Then
                        Dim col As DataGridViewButtonColumnExBase = DirectCast(ctrl.Columns(i), DataGridViewButtonColumnExBase)
                        If col.AlignmentHead <> DataGridViewContentAlignment.NotSet Then
                            col.HeaderCell.Style.Alignment = col.AlignmentHead
                        End If
                    ElseIf TypeOf ctrl.Columns(i) Is DataGridViewCheckBoxColumnExBase Then
                        Dim col As DataGridViewCheckBoxColumnExBase = DirectCast(ctrl.Columns(i), DataGridViewCheckBoxColumnExBase)
                        If col.AlignmentHead <> DataGridViewContentAlignment.NotSet Then
                            col.HeaderCell.Style.Alignment = col.AlignmentHead
                        End If
                    End If
                Next

                '⇒IsSetBlankDataSourceNullValue
                If ctrl.IsSetBlankDataSourceNullValue Then
                    ' Null cell values then display as an empty string.
                    ctrl.DefaultCellStyle.NullValue = ""
                End If
                '⇒IsSetBlankDataSourceNullValue

                ctrl.SetMyDefaultCellStyle()
            End If
        Next

        If isFirst Then
            For Each lab As LabelExBase In labelParents
                ' The label moves into LoadParent and is offset by LoadParent's own position: a
                ' label at Top 10, Left 20 with a LoadParent at Top 50, Left 100 ends at Top 60,
                ' Left 120 inside LoadParent.
                lab.Parent = lab.LoadParent
                lab.Top += lab.LoadParent.Top
                lab.Left += lab.LoadParent.Left
            Next
        End If
    End Sub
#End Region

#Region "非公開(フォーカス制御メソッド)"
    ''' <summary>フォーカスセットする場合にTrueを返却します</summary>
    ''' <param name="ctrl">処理対象コントロール</param>
    ''' <returns>
    ''' True：フォーカスセットする
    ''' False：フォーカスセットしない
    ''' </returns>
    Private Function IsSetFocus(ByVal ctrl As Control) As Boolean
        ' Enabled and Visible also reflect disabled or hidden ancestors, so children of an
        ' inactive input panel never qualify.
        If ctrl Is Nothing Then Return False
        If ctrl.Enabled = False Then Return False
        If ctrl.Visible = False Then Return False
        If ctrl.TabStop = False Then Return False

        Return True
    End Function
#End Region

#Region "非公開(入力エリア関連制御補助メソッド)"
    ''' <summary>
    ''' 入力エリアの変更に伴い、ボタンに指定された入力エリアコントロールの設定に伴い
    ''' コントロールの初期化を行います
    ''' </summary>
    ''' <param name="grp">コントロールコレクションを内包するコントロール</param>
    ''' <param name="pnl">処理中の入力エリアコントロール</param>
    Private Sub InputAreaSetupButtons(ByVal grp As Control, ByVal pnl As PanelExBase)
        ' Callers pass Me as grp, so every button on the form is checked, whatever container holds
        ' it.
        For Each grpControl As Control In grp.Controls
            If grpControl.Controls.Count > 0 Then
                InputAreaSetupButtons(grpControl, pnl)
            End If
            If TypeOf grpControl Is ButtonExBase = False Then Continue For

            Dim btnInfo As ButtonExBase = DirectCast(grpControl, ButtonExBase)
            ' Buttons without area settings keep their current text and state.
            If btnInfo.InputAreaSetting Is Nothing OrElse btnInfo.InputAreaSetting.Count <= 0 Then Continue For

            Dim btnAreaInfo As ButtonInputAreaSetting
            For Each btnAreaInfo In btnInfo.InputAreaSetting
                ' An entry without a panel throws as soon as it is reached, naming the button;
                ' entries after the first match are not examined.
                If btnAreaInfo.InputAreaPanel Is Nothing Then
                    Dim sMsg As New System.Text.StringBuilder
                    sMsg.Append("ButtonExBase.InputAreaSetting.InputAreaPanelにパネルコントロールが設定されていません。").AppendLine().AppendLine()
                    sMsg.Append("Name：" & btnInfo.Name).AppendLine()
                    sMsg.Append("Text：" & btnInfo.Text)
                    Throw New Exceptions.BaseException(sMsg.ToString, False)
                End If

                ' Entries are matched by panel Name, not by reference; the first match sets
                ' Enabled and Visible, and Text only when IsTextChange is set. Buttons with no
                ' matching entry stay as they are.
                If btnAreaInfo.InputAreaPanel.Name = pnl.Name Then
                    If btnAreaInfo.IsTextChange Then
                        btnInfo.Text = btnAreaInfo.SetText
                    End If
                    btnInfo.Enabled = btnAreaInfo.SetEnabled
                    btnInfo.Visible = btnAreaInfo.SetVisible

                    Exit For 'このパネルは１つと決まっているため抜ける
                End If
            Next
        Next
    End Sub
#End Region

#Region "非公開(エラープロバイダー)"
    ''' <summary>
    ''' Empty text hides the popup; non-empty text is shown only when the error belongs to the
    ''' current active control, so errors set on other controls stay on the provider without a
    ''' popup.
    ''' </summary>
    Private Sub _myErrProvider_SetErrored(sender As Object, e As SetErroredEventArgs) Handles _myErrProvider.SetErrored
        If Not ShowErrorToolTip Then Return

        If e.ErrorText.Length = 0 Then
            _errorToolTip.PopupHide()
            Exit Sub
        End If

        'アクティブコントロール以外にエラーを発生する事は禁止する
        If ActiveControl Is Nothing OrElse Not ActiveControl.Equals(e.ErrorControl) Then
            'アクティブコントロールでない場合、コントロール毎設定されうるエラーを停止する
            Exit Sub
        End If

        _errorToolTip.ShowPopup(e.ErrorText, e.ErrorControl)
    End Sub
#End Region

#Region "非公開(画面制御)"
    ''' <summary>
    ''' A user close with CancelUserClose is cancelled outright. Otherwise, with a change mode set,
    ''' only the active input area is examined, and only if its setting marks it as a target; Cancel
    ''' in the prompt cancels the close. The tooltip is disposed only when the close goes ahead.
    ''' </summary>
    Private Sub FormExBase_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '手動でユーザークローズはキャンセルされる設定となっている場合
        If _cancelUserClose AndAlso _isUserClose Then
            e.Cancel = True
            Exit Sub
        End If

        If _userModifiedMode <> UserModifiedModeList.None Then
            Dim actSetting As InputAreaPanelsSetting = GetActiveInputAreaSetting()
            If actSetting IsNot Nothing AndAlso actSetting.IsUserModifiedTarget AndAlso
               MyControlUserModified(actSetting.InputPanel, UserModifiedMsgList.CloseMsg) Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        If _errorToolTip IsNot Nothing Then
            _errorToolTip.Dispose()
        End If
    End Sub
#End Region

End Class
End Namespace

Imports System.ComponentModel

Namespace Forms
<ToolboxBitmap(GetType(DataGridView))> _
Public Class DataGridViewExBase
    Inherits DataGridView
    Implements Intfs.IControlClear
    Implements Intfs.IUserModified

#Region " Event -> BeginErrorChecking "
    ''' <summary>
    ''' Raised by ErrorCheckAll once the visibility, enabled and read-only gates pass; a handler
    ''' that sets Cancel makes ErrorCheckAll return True without checking anything, so the grid
    ''' counts as valid.
    ''' </summary>
    Public Event GridBeginErrorChecking As GridBeginErrorCheckingEventHandler
    Public Delegate Sub GridBeginErrorCheckingEventHandler(ByVal sender As Object, ByVal e As GridBeginErrorCheckingEventArgs)

    ''' <summary>
    ''' Raised only after MyErrorCheckGridBegin succeeds; any message a handler puts into
    ''' ErrorMessage is added as a grid-level error and ErrorCheckAll returns False before a single
    ''' cell is checked.
    ''' </summary>
    Public Event GridBeginErrorChecked As GridBeginErrorCheckedEventHandler
    Public Delegate Sub GridBeginErrorCheckedEventHandler(ByVal sender As Object, ByVal e As GridBeginErrorCheckedEventArgs)

    ''' <summary>
    ''' Raised by ErrorCheckCell after the cell's previous error is cleared and the editability gate
    ''' passes; setting Cancel makes the cell count as valid and skips the built-in checks and the
    ''' text-to-combo link.
    ''' </summary>
    Public Event CellErrorChecking As CellErrorCheckingEventHandler
    Public Delegate Sub CellErrorCheckingEventHandler(ByVal sender As Object, ByVal e As CellErrorCheckingEventArgs)

    ''' <summary>
    ''' Raised only when the built-in text or combo check passed; messages added here become the
    ''' cell's error text and the cell fails, so the link step after it is skipped.
    ''' </summary>
    Public Event CellErrorChecked As CellErrorCheckedEventHandler
    Public Delegate Sub CellErrorCheckedEventHandler(ByVal sender As Object, ByVal e As CellErrorCheckedEventArgs)

    ''' <summary>
    ''' Raised by ErrorCheckRow, which ErrorCheckAll calls only for rows whose visible cells all
    ''' passed.
    ''' </summary>
    Public Event RowErrorChecking As RowErrorCheckingEventHandler
    Public Delegate Sub RowErrorCheckingEventHandler(ByVal sender As Object, ByVal e As RowErrorCheckingEventArgs)

    ''' <summary>
    ''' Messages added here become the row's ErrorText and fail the row; this is the only source of
    ''' row-level errors.
    ''' </summary>
    Public Event RowErrorChecked As RowErrorCheckedEventHandler
    Public Delegate Sub RowErrorCheckedEventHandler(ByVal sender As Object, ByVal e As RowErrorCheckedEventArgs)

    ''' <summary>
    ''' Raised only when no cell or row failed; Cancel makes ErrorCheckAll return True and skips the
    ''' duplicate and must-check tests.
    ''' </summary>
    Public Event GridEndErrorChecking As GridEndErrorCheckingEventHandler
    Public Delegate Sub GridEndErrorCheckingEventHandler(ByVal sender As Object, ByVal e As GridEndErrorCheckingEventArgs)

    ''' <summary>
    ''' Messages added here are appended to the grid-level error; ErrorCheckAll then returns False
    ''' because it reads IsErrorAll last.
    ''' </summary>
    Public Event GridEndErrorChecked As GridEndErrorCheckedEventHandler
    Public Delegate Sub GridEndErrorCheckedEventHandler(ByVal sender As Object, ByVal e As GridEndErrorCheckedEventArgs)
#End Region

#Region " Event -> Control Clear "
    ''' <summary>
    ''' Raised first by ControlClear; Cancel stops the clear entirely, so neither the rows nor the
    ''' recorded errors are cleared.
    ''' </summary>
    Public Event ControlClearing As Intfs.IControlClear.ControlClearingEventHandler Implements Intfs.IControlClear.ControlClearing
    ''' <summary>
    ''' Raised at the very end of ControlClear, after rows and errors are gone, while
    ''' IsNowControlClear is still True.
    ''' </summary>
    Public Event ControlCleared As Intfs.IControlClear.ControlClearedEventHandler Implements Intfs.IControlClear.ControlCleared
#End Region

#Region " Event -> 編集エラー "
    ''' <summary>
    ''' Raised from ProcessDialogKey when the cell just committed by Enter or Tab fails
    ''' ErrorCheckCell under AllCheck; the key is consumed and the current cell stays where it is.
    ''' </summary>
    Public Event CellUserEditError As CellUserEditErrorEventHandler
    Public Delegate Sub CellUserEditErrorEventHandler(ByVal sender As Object, ByVal e As CellUserEditErrorEventArgs)
#End Region

#Region " Event -> Row Select "
    ''' <summary>
    ''' Raised on Enter in ProcessDataGridViewKey for the current row and on a double-click of a
    ''' data cell for the clicked row; RaiseUserRowSelectEvent skips it when the grid is empty or
    ''' has no current cell.
    ''' </summary>
    Public Event UserRowSelect As UserRowSelectEventHandler
    Public Delegate Sub UserRowSelectEventHandler(ByVal sender As Object, ByVal e As UserRowSelectEventArgs)
#End Region

#Region " Event -> Column Control Search "
    ''' <summary>
    ''' The three search events are raised only through the Protected Friend On... methods further
    ''' down, which let column classes in the same assembly notify the grid's handlers.
    ''' </summary>
    Public Event ColumnControlSearching As ColumnControlSearchingEventHandler
    Public Delegate Sub ColumnControlSearchingEventHandler(ByVal sender As Object, ByVal e As ColumnControlSearchingEventArgs)
    Public Event ColumnControlSearched As ColumnControlSearchedEventHandler
    Public Delegate Sub ColumnControlSearchedEventHandler(ByVal sender As Object, ByVal e As ColumnControlSearchedEventArgs)
    Public Event ColumnUserControlSearch As ColumnUserControlSearchEventHandler
    Public Delegate Sub ColumnUserControlSearchEventHandler(ByVal sender As Object, ByVal e As ColumnUserControlSearchEventArgs)
#End Region

#Region " Event -> UserPreDeletingRow "
    ''' <summary>
    ''' Raised before a row is removed, both by RowRemoveAt when isEvent is True and by a user
    ''' delete through OnUserDeletingRow; Cancel prevents the removal and also suppresses the
    ''' confirmation message.
    ''' </summary>
    Public Event UserPreDeletingRow As UserPreDeletingRowEventHandler
    Public Delegate Sub UserPreDeletingRowEventHandler(ByVal sender As Object, ByVal e As UserPreDeletingRowEventArgs)
#End Region

#Region " Event -> UserFormat "
    ''' <summary>
    ''' Raised by AutoFormatEnter for UserFormat text columns when editing begins on a non-empty
    ''' cell; whatever the handler leaves in CellValue is written back into the cell.
    ''' </summary>
    Public Event UserFormatCellBeginEdit As UserFormatCellBeginEditEventHandler
    Public Delegate Sub UserFormatCellBeginEditEventHandler(ByVal sender As Object, ByVal e As UserFormatCellBeginEditEventArgs)
    ''' <summary>
    ''' Raised by AutoFormatLeave for UserFormat text columns at the end of an edit; CellValue
    ''' replaces the cell value before the base CellEndEdit event fires.
    ''' </summary>
    Public Event UserFormatCellEndEdit As UserFormatCellEndEditEventHandler
    Public Delegate Sub UserFormatCellEndEditEventHandler(ByVal sender As Object, ByVal e As UserFormatCellEndEditEventArgs)
#End Region

#Region " Declaration (Public) "

    ''' <summary>
    ''' No setup happens here; every default comes from the field initializers below.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region " Declaration -> Enum "

    ''' <summary>
    ''' Chooses how SelectNextCell and SelectBackCell move. GridDefault steps one row in the same
    ''' column and NoMove stays put; every other value is resolved by MySelectMoveCell. The More
    ''' values wrap around the grid until they come back to the start cell, and the NextControl
    ''' values hand focus to the next form control once the grid's end is passed.
    ''' </summary>
    Public Enum CellMoveModeType As Integer
        GridDefault '0:デフォルトのグリッド動作
        NoMove '1:移動なし
        EnterRight '2:→方向のみEnter移動
        EnterRightMore '3:→方向のみEnter循環移動
        EnterRightNextControl '4:→方向のみEnter移動優先で未入力セルがなければ、次コントロール移動
        EnterBottom '5:↓方向のみEnter移動
        EnterBottomMore '6:↓方向のみEnter循環移動
        EnterBottomNextControl '7:↓方向のみEnter移動優先で未入力セルがなければ、次コントロール移動
        EnterBottomRight '8:↓方向優先のEnter移動
        EnterBottomRightMore '9:↓方向優先のEnter循環移動
        EnterBottomRightNextControl '10:↓方向優先のEnter移動優先で未入力セルがなければ、次コントロール移動
    End Enum

    ''' <summary>
    ''' ForErrorCheckAll makes ErrorCheckAll call ExcuteDeleteEmptyRows before any validation runs.
    ''' </summary>
    Public Enum DeleteEmptyRowsType
        None
        ForErrorCheckAll  '自動エラーチェックの最初に処理
    End Enum

    ''' <summary>
    ''' Read by OnCellPainting to write row numbers into the row header: RowNumber zero-pads the
    ''' number to four digits, RowNumberUnFormat writes it as is.
    ''' </summary>
    Public Enum DrawHeaderSeqList
        None
        RowNumber
        RowNumberUnFormat
    End Enum

#End Region

#Region " Declaration -> Property Grid Behaivor "

    ''' <summary>
    ''' Default EnterRight: Enter moves right to the next editable tab-stop cell and wraps to the
    ''' first column of the next row.
    ''' </summary>
    Private _cellMoveMode As CellMoveModeType = CellMoveModeType.EnterRight
    <Category("Extend - 動作")> _
    <DefaultValue(GetType(CellMoveModeType), "EnterRight")> _
    <Description("セルの移動モードを設定します。")> _
    <Browsable(True)> _
    Public Property CellMove() As CellMoveModeType
        Get
            Return _cellMoveMode
        End Get
        Set(ByVal value As CellMoveModeType)
            _cellMoveMode = value
        End Set
    End Property

    ''' <summary>
    ''' Read by ProcessDialogKey and ProcessDataGridViewKey: on an empty add row, or past the
    ''' MaxEditRows limit, Enter or Tab without Shift moves focus to the next control on the form.
    ''' </summary>
    Private _isNewRowNextControl As Boolean = True
    <Category("Extend - 動作")> _
    <DefaultValue(True)> _
    <Description("新規行で何も入力されずEnterキーが押された場合に次のコントロールに移動する場合はTrueを設定します")> _
    <Browsable(True)> _
    Public Property IsNewRowNextControl() As Boolean
        Get
            Return _isNewRowNextControl
        End Get
        Set(ByVal value As Boolean)
            _isNewRowNextControl = value
        End Set
    End Property

    ''' <summary>
    ''' When True, ProcessDataGridViewKey turns Enter on an editable extended text or combo cell
    ''' into BeginEdit instead of a cell move, so the first Enter opens the editor and the next one
    ''' commits it.
    ''' </summary>
    Private _isBeginEditKeyPressEnter As Boolean = True
    <Category("Extend - 動作")> _
    <DefaultValue(True)> _
    <Description("編集可能なテキスト／コンボでEnterキーが押されたら編集状態にします")> _
    <Browsable(True)> _
    Public Property IsBeginEditKeyPressEnter() As Boolean
        Get
            Return _isBeginEditKeyPressEnter
        End Get
        Set(ByVal value As Boolean)
            _isBeginEditKeyPressEnter = value
        End Set
    End Property

    ''' <summary>
    ''' When True, OnCellEnter opens the editor as soon as an editable text cell becomes current;
    ''' combo cells begin editing on enter regardless of this flag.
    ''' </summary>
    Private _isBeginEditOnEnter As Boolean = True
    <Category("Extend - 動作")> _
    <DefaultValue(True)> _
    <Description("編集可能なセルにフォーカスが設定された場合に編集状態にします")> _
    <Browsable(True)> _
    Public Property IsBeginEditOnEnter() As Boolean
        Get
            Return _isBeginEditOnEnter
        End Get
        Set(ByVal value As Boolean)
            _isBeginEditOnEnter = value
        End Set
    End Property

    Private _isMaxLengthSJis As Boolean = True

    Private _changeItemLinkSetting As New List(Of ComboChangeItemLinkSetting)

    ''' <summary>
    ''' A positive value caps the number of rows that can be entered: OnCellBeginEdit cancels
    ''' editing in the last row once RowCount exceeds it, and Enter or Tab past that row leaves the
    ''' grid. Zero disables the limit. Example: MaxEditRows 3 with the add row present means at
    ''' RowCount 4 the fourth row, index 3, cannot be edited.
    ''' </summary>
    Private _maxEditRows As Integer = 0
    <Category("Extend - 動作")> _
    <DefaultValue(0)> _
    <Description("最大入力可能行数を設定します。０を指定した場合には入力制限なしとなります")> _
    <Browsable(True)> _
    Public Property MaxEditRows() As Integer
        Get
            Return _maxEditRows
        End Get
        Set(ByVal value As Integer)
            _maxEditRows = value
        End Set
    End Property

    ''' <summary>
    ''' Selects whether ErrorCheckAll first removes rows whose IDeleteEmptyRows columns are all
    ''' empty.
    ''' </summary>
    Private _deleteEmptyRows As DeleteEmptyRowsType = DeleteEmptyRowsType.None
    <Category("Extend - 動作")> _
    <DefaultValue(GetType(DeleteEmptyRowsType), "None")> _
    <Description("空行の自動削除モードを設定します")> _
    <Browsable(True)> _
    Public Property DeleteEmptyRows() As DeleteEmptyRowsType
        Get
            Return _deleteEmptyRows
        End Get
        Set(ByVal value As DeleteEmptyRowsType)
            _deleteEmptyRows = value
        End Set
    End Property

    ''' <summary>
    ''' When True and the current cell's value is Nothing, OnEditingControlShowing sets the combo
    ''' editor's SelectedIndex to -1 so the editor does not show a leftover selection.
    ''' </summary>
    Private _isResetComboSelectIndex As Boolean = True
    <Category("Extend - 動作")> _
    <DefaultValue(True)> _
    <Description("コンボボックスが設定されたセルの[ Cell.Value Is Nothing ]の場合は、コンボの選択を未選択(SelectIndex=-1)するリセットする場合はTrueを設定してください")> _
    <Browsable(True)> _
    Public Property IsResetComboSelectIndex() As Boolean
        Get
            Return _isResetComboSelectIndex
        End Get
        Set(value As Boolean)
            _isResetComboSelectIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Read by IsMustTabKeyProcess; Tab is handled like Enter only when this is True and
    ''' StandardTab is False.
    ''' </summary>
    Private _isAutomaticTabKey As Boolean = True
    <Category("Extend - 動作")> _
    <DefaultValue(True)> _
    <Description("TABキーの制御を自動で行うかを設定します。自動で行う場合はTrueを指定します。Trueにするとセルが編集時／未編集時に関わらずEnterキーと同じセル移動を行います。ただし、StandardTab=Trueの場合は標準の動作に従い何もしません。")> _
    <Browsable(True)> _
    Public Property IsAutomaticTabKey() As Boolean
        Get
            Return _isAutomaticTabKey
        End Get
        Set(value As Boolean)
            _isAutomaticTabKey = value
        End Set
    End Property

    Private _isSetBlankDataSourceNullValue As Boolean = False
    <Category("Extend - 動作")> _
    <DefaultValue(False)> _
    <Description("初期化時に[ DefaultCellStyle.DataSourceNullValue ]をブランク("")で設定する場合はTrue設定します。グリッドを未入力にするとデフォルトでは値がNothingになるので回避方法として指定ができます。ただし、初回のバインドでバインド先がNothingでバインドされるとブランクにはなりません。")> _
    <Browsable(True)> _
    Public Property IsSetBlankDataSourceNullValue() As Boolean
        Get
            Return _isSetBlankDataSourceNullValue
        End Get
        Set(ByVal value As Boolean)
            ' The setter only ever writes an empty string into DataSourceNullValue; setting False
            ' later leaves the earlier value in place, and in design mode the style is not touched
            ' at all.
            If Not Me.DesignMode Then
                If value = True Then
                    Me.DefaultCellStyle.DataSourceNullValue = ""
                End If
            End If
            _isSetBlankDataSourceNullValue = value
        End Set
    End Property

    ''' <summary>
    ''' While True, OnCellEnter does not open an editor. ControlClear, RowRemoveAt, RowMove,
    ''' RowMoveMost and the user-delete pair set it around their own row changes and reset it in
    ''' Finally blocks, so the current cell jumping during those changes never starts an edit.
    ''' </summary>
    Private _cellEnterForceNoEdit As Boolean = False
    <Browsable(True)> _
    <DefaultValue(False)> _
    Public Property CellEnterForceNoEdit() As Boolean
        Get
            Return _cellEnterForceNoEdit
        End Get
        Set(value As Boolean)
            _cellEnterForceNoEdit = value
        End Set
    End Property

    ''' <summary>
    ''' True only while ControlClear runs, including during its two events and the error reset,
    ''' which lets code called during the clear detect it.
    ''' </summary>
    Private _isNowControlClear As Boolean = False
    <Category("Extend - 動作")> _
    <Browsable(False)> _
    Public ReadOnly Property IsNowControlClear() As Boolean
        Get
            Return _isNowControlClear
        End Get
    End Property

    ''' <summary>
    ''' Read by RowDeleteMsg; when False, rows are removed without asking.
    ''' </summary>
    Private _isRowDeleteMsg As Boolean = True
    <Category("Extend - 動作")> _
    <DefaultValue(True)> _
    <Description("RowRemoveCurrent・RowRemoveAtメソッド or ユーザーの行削除前に削除メッセージを表示する場合はTrueを設定します")> _
    <Browsable(True)> _
    Public Property IsRowDeleteMsg() As Boolean
        Get
            Return _isRowDeleteMsg
        End Get
        Set(ByVal value As Boolean)
            _isRowDeleteMsg = value
        End Set
    End Property

    ''' <summary>
    ''' Passed inverted as the second argument of MessageBoxExBase.ShowQues in RowDeleteMsg.
    ''' </summary>
    Private _isRowDeleteMsgBtnYes As Boolean = True
    <Category("Extend - 動作")> _
    <DefaultValue(True)> _
    <Description("行削除で確認メッセージが表示される場合にデフォルトボタンをYesにする場合はTrueを設定します")> _
    <Browsable(True)> _
    Public Property IsRowDeleteMsgBtnYes() As Boolean
        Get
            Return _isRowDeleteMsgBtnYes
        End Get
        Set(ByVal value As Boolean)
            _isRowDeleteMsgBtnYes = value
        End Set
    End Property

    ''' <summary>
    ''' When True, OnCellEnter drops the combo list down right after editing begins on a combo cell.
    ''' </summary>
    Private _isEnterComboDropDown As Boolean = True
    <Category("Extend - 動作")> _
    <DefaultValue(True)> _
    <Description("セルにフォーカスが移動した際にコンボボックスをドロップダウンさせる場合はTrueを設定します")> _
    <Browsable(True)> _
    Public Property IsEnterComboDropDown() As Boolean
        Get
            Return _isEnterComboDropDown
        End Get
        Set(value As Boolean)
            _isEnterComboDropDown = value
        End Set
    End Property

    ''' <summary>
    ''' When False, ControlClear keeps the rows and the data source but still runs ErrorClearAll and
    ''' raises both clear events.
    ''' </summary>
    Private _isControlClear As Boolean = True
    <Category("Extend - 初期化")> _
    <DefaultValue(True)> _
    <Description("自動でクリア処理を行う場合はTrueを設定します。ただし、エラーアイコンなどは設定に関係なくクリアします")> _
    <Browsable(True)> _
    Public Property IsControlClear() As Boolean Implements Intfs.IControlClear.IsControlClear
        Get
            Return _isControlClear
        End Get
        Set(ByVal value As Boolean)
            _isControlClear = value
        End Set
    End Property

#End Region

#Region " Declaration -> Property Grid Error Info "

    ''' <summary>
    ''' True when any cell error, row error or grid-level message is recorded. ErrorCheckAll reads
    ''' it as its final answer, so messages added by GridEndErrorChecked handlers also fail the
    ''' check.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property IsErrorAll() As Boolean
        Get
            If _cellErrorInfoList.Count = 0 And _
                _rowErrorInfoList.Count = 0 And _
                _gridErrorInfo.ErrorCount = 0 Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' NoCheck disables ErrorCheckAll and the Enter/Tab handling in ProcessDialogKey. AllCheck
    ''' additionally checks each cell as the user leaves it by key or by filling it to
    ''' MaxInputLength; any other mode keeps the key handling but skips that per-cell check.
    ''' </summary>
    Private _runErrorCheck As Core.EnumType.ControlErrorCheckMode = EnumType.ControlErrorCheckMode.AllCheck
    <Browsable(True)> _
    <Category("Extend - エラーチェック")> _
    <DefaultValue(GetType(Core.EnumType.ControlErrorCheckMode), "AllCheck")> _
    <Description("自動エラーチェックの実行モードを設定してください。自動エラーチェックを行う場合は、EditModeをEditOnEnter以外を指定してください。また、自動エラーチェックを実行しないことも可能です")> _
    Public Property RunErrorCheck() As Core.EnumType.ControlErrorCheckMode
        Get
            Return _runErrorCheck
        End Get
        Set(ByVal value As Core.EnumType.ControlErrorCheckMode)
            _runErrorCheck = value
        End Set
    End Property

    ''' <summary>
    ''' ErrorCheckAll returns True without checking a hidden grid unless this is True; the error
    ''' reset and empty-row deletion before that gate still run.
    ''' </summary>
    Private _isErrorCheckForHide As Boolean = False
    <Browsable(True)> _
    <Category("Extend - エラーチェック")> _
    <DefaultValue(False)> _
    <Description("[ Visible=False ]の場合に自動エラーチェックを実行する場合はTrueを設定してください")> _
    Public Property IsErrorCheckForHide() As Boolean
        Get
            Return _isErrorCheckForHide
        End Get
        Set(ByVal value As Boolean)
            _isErrorCheckForHide = value
        End Set
    End Property

    ''' <summary>
    ''' Same gate as IsErrorCheckForHide, applied when Enabled is False.
    ''' </summary>
    Private _isErrorCheckForDisabled As Boolean = False
    <Browsable(True)> _
    <Category("Extend - エラーチェック")> _
    <DefaultValue(False)> _
    <Description("[ Enabled=False ]の場合に自動エラーチェックを実行する場合はTrueを設定してください")> _
    Public Property IsErrorCheckForDisabled() As Boolean
        Get
            Return _isErrorCheckForDisabled
        End Get
        Set(ByVal value As Boolean)
            _isErrorCheckForDisabled = value
        End Set
    End Property

    ''' <summary>
    ''' Same gate again, applied when the grid's ReadOnly is True.
    ''' </summary>
    Private _isErrorCheckForReadOnly As Boolean = False
    <Browsable(True)> _
    <Category("Extend - エラーチェック")> _
    <DefaultValue(False)> _
    <Description("[ ReadOnly=True ]の場合に自動エラーチェックを実行する場合はTrueを設定してください")> _
    Public Property IsErrorCheckForReadOnly() As Boolean
        Get
            Return _isErrorCheckForReadOnly
        End Get
        Set(ByVal value As Boolean)
            _isErrorCheckForReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Handed to the form's error provider by SetGridErrorItem when grid-level messages are shown.
    ''' </summary>
    <Browsable(True)> _
    <Category("Extend - エラーチェック")> _
    <Description("コントロール独自でエラープロバイダの表示方法を指定する場合に設定する内容です。")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ErrorProviderSetting() As Core.Errors.InputErrorProviderSetting
        Get
            Return _errorProviderSetting
        End Get
    End Property
    Private _errorProviderSetting As New Core.Errors.InputErrorProviderSetting

    ''' <summary>
    ''' ErrorCheckCell lets any cell that IsCellEdit rejects (read-only grid, hidden cell or
    ''' read-only cell) pass unchecked unless this is True.
    ''' </summary>
    Private _isErrorCheckForCellEdit As Boolean = False
    <Browsable(True)> _
    <Category("Extend - エラーチェック")> _
    <DefaultValue(False)> _
    <Description("編集できないセルに自動エラーチェックを実行する場合はTrueを設定してください")> _
    Public Property IsErrorCheckForCellEdit() As Boolean
        Get
            Return _isErrorCheckForCellEdit
        End Get
        Set(ByVal value As Boolean)
            _isErrorCheckForCellEdit = value
        End Set
    End Property

    ''' <summary>
    ''' Keyed by the cell object; SetCellErrorItem appends to an entry and ClearCellErrorItem
    ''' removes it. ClearAllErrorItem replaces the whole dictionary, so a reference taken from
    ''' CellErrorInfoList before ErrorCheckAll points at the old, abandoned one.
    ''' </summary>
    Private _cellErrorInfoList As New Dictionary(Of DataGridViewCell, Core.Errors.InputErrorInfo)
    <Browsable(False)> _
    Public ReadOnly Property CellErrorInfoList() As Dictionary(Of DataGridViewCell, Core.Errors.InputErrorInfo)
        Get
            Return _cellErrorInfoList
        End Get
    End Property

    ''' <summary>
    ''' Row counterpart of _cellErrorInfoList with the same ownership rules; ClearAllErrorItem
    ''' replaces it too.
    ''' </summary>
    Private _rowErrorInfoList As New Dictionary(Of DataGridViewRow, Core.Errors.InputErrorInfo)
    <Browsable(False)> _
    Public ReadOnly Property RowErrorInfoList() As Dictionary(Of DataGridViewRow, Core.Errors.InputErrorInfo)
        Get
            Return _rowErrorInfoList
        End Get
    End Property

    ''' <summary>
    ''' Holds the grid-level messages; ErrorClearAll and ClearAllErrorItem swap in a fresh instance
    ''' rather than emptying this one.
    ''' </summary>
    Private _gridErrorInfo As New Core.Errors.InputErrorInfo
    <Browsable(False)> _
    Public ReadOnly Property GridErrorInfo() As Core.Errors.InputErrorInfo
        Get
            Return _gridErrorInfo
        End Get
    End Property

    ''' <summary>
    ''' Checked in MyErrorCheckGridBegin: no rows, or only the add row, sets a grid error and stops
    ''' ErrorCheckAll before any cell is checked.
    ''' </summary>
    Private _isMustLineInput As Boolean = False
    <Browsable(True)> _
    <Category("Extend - エラーチェック")> _
    <DefaultValue(False)> _
    <Description("最低１行以上の入力がないとエラーとする場合はTrueに設定してください")> _
    Public Property IsMustLineInput() As Boolean
        Get
            Return _isMustLineInput
        End Get
        Set(ByVal value As Boolean)
            _isMustLineInput = value
        End Set
    End Property

    ''' <summary>
    ''' Parsed by MyDupeCheck: '|' separates groups and ',' separates column names inside a group,
    ''' each group tested on its own. Example: 'A,B|C' checks the pair A+B across rows, then C
    ''' alone. Names are used exactly as written, without trimming.
    ''' </summary>
    Private _isDupeInput As String = ""
    <Category("Extend - エラーチェック")> _
    <DefaultValue("")> _
    <Description("特定のグループで重複した入力をエラーとする場合はそのグループ文字を設定します。複数の列をグループとする場合は、カンマをセパレータとし、パイプ文字で複数グループを指定できます。ex.ItemCode,ItemName|ItemSub1")> _
    <Browsable(True)> _
    Public Property IsDupeInput() As String
        Get
            Return _isDupeInput
        End Get
        Set(ByVal value As String)
            _isDupeInput = value
        End Set
    End Property

    ''' <summary>
    ''' When False, MyDupeCheck skips rows whose columns in the group all read as empty; when True
    ''' those rows take part, so two fully blank rows count as duplicates.
    ''' </summary>
    Private _isDupeInputNullError As Boolean = False
    <Category("Extend - エラーチェック")> _
    <DefaultValue(False)> _
    <Description("特定のグループでの重複エラーの判定で空白(Nothing)もエラーとする場合はTrueを設定します。")> _
    <Browsable(True)> _
    Public Property IsDupeInputNullError() As Boolean
        Get
            Return _isDupeInputNullError
        End Get
        Set(ByVal value As Boolean)
            _isDupeInputNullError = value
        End Set
    End Property

#End Region

#Region " Declaration -> Property Draw "

    Private _drawHeaderSeq As DrawHeaderSeqList = DrawHeaderSeqList.None
    <Category("Extend - 表示")> _
    <DefaultValue(GetType(DrawHeaderSeqList), "None")> _
    <Description("左固定列に行番号を表示する／しないを設定します。また、描画する場合はどのように描画するかを設定します。")> _
    <Browsable(True)> _
    Public Property DrawHeaderSeq() As DrawHeaderSeqList
        Get
            Return _drawHeaderSeq
        End Get
        Set(ByVal value As DrawHeaderSeqList)
            _drawHeaderSeq = value
        End Set
    End Property

    ''' <summary>
    ''' OnCellPainting uses this string only if it contains '{0}'; otherwise it falls back to '( {0}
    ''' )'.
    ''' </summary>
    Private _drawHeaderSeqFormatString As String = "( {0} )"
    <Browsable(True)> _
    <Category("Extend - 表示")> _
    <DefaultValue("( {0} )")> _
    <Description("左固定列に行番号を表示する場合の書式設定を行います。内部でString.Formatを使用して{0}に列番号を代入するため、指定文字には必ず{0}を含めてください。")> _
    Public Property DrawHeaderSeqFormatString() As String
        Get
            Return _drawHeaderSeqFormatString
        End Get
        Set(ByVal value As String)
            _drawHeaderSeqFormatString = value
        End Set
    End Property

    ''' <summary>
    ''' Also the default file name in ShowSaveDialog when no previous export path has been stored.
    ''' </summary>
    Private _viewItemName As String = ""
    <Category("Extend - 表示")> _
    <DefaultValue("")> _
    <Description("エラー表示などで使用される項目の論理名を設定します")> _
    <Browsable(True)> _
    Public Property ViewItemName() As String
        Get
            Return _viewItemName
        End Get
        Set(ByVal value As String)
            _viewItemName = value
        End Set
    End Property

    ''' <summary>
    ''' Together with DrawMustInputHeaderColor, OnCellPainting tints the headers of must-input text
    ''' columns and must-select combo columns, using that color at alpha 30.
    ''' </summary>
    Private _drawMustInputHeader As Boolean = True
    <Category("Extend - 表示")> _
    <DefaultValue(True)> _
    <Description("必須入力に指定された列ヘッダ背景を指定色で描画するか設定します")> _
    <Browsable(True)> _
    Public Property DrawMustInputHeader() As Boolean
        Get
            Return _drawMustInputHeader
        End Get
        Set(ByVal value As Boolean)
            _drawMustInputHeader = value
        End Set
    End Property

    Private _drawMustInputHeaderColor As Color = Color.DodgerBlue
    <Category("Extend - 表示")> _
    <DefaultValue(GetType(Color), "DodgerBlue")> _
    <Description("必須入力に指定された列ヘッダ背景色を設定します。")> _
    <Browsable(True)> _
    Public Property DrawMustInputHeaderColor() As Color
        Get
            Return _drawMustInputHeaderColor
        End Get
        Set(ByVal value As Color)
            _drawMustInputHeaderColor = value
        End Set
    End Property

    ''' <summary>
    ''' When False, OnCellPainting repaints every cell without its focus rectangle and marks the
    ''' paint as handled.
    ''' </summary>
    Private _drawFocusLine As Boolean = True
    <Category("Extend - 表示")> _
    <DefaultValue(True)> _
    <Description("フォーカス枠を描画するか設定します")> _
    <Browsable(True)> _
    Public Property DrawFocusLine() As Boolean
        Get
            Return _drawFocusLine
        End Get
        Set(ByVal value As Boolean)
            _drawFocusLine = value
        End Set
    End Property

#End Region

#Region " Declaration -> Function Get Value "

    ''' <summary>
    ''' Nothing and DBNull.Value come back as an empty string. Any other value goes through Visual
    ''' Basic's implicit conversion to String.
    ''' </summary>
    Default Public ReadOnly Property ItemStr(ByVal columnIndex As Integer, ByVal rowIndex As Integer) As String
        Get
            If Me.Item(columnIndex, rowIndex).Value Is Nothing OrElse IsDBNull(Me.Item(columnIndex, rowIndex).Value) Then Return ""
            Return Me.Item(columnIndex, rowIndex).Value
        End Get
    End Property
    ''' <summary>
    ''' Same as the index overload, with the column located by name.
    ''' </summary>
    Default Public ReadOnly Property ItemStr(ByVal columnName As String, ByVal rowIndex As Integer) As String
        Get
            If Me.Item(columnName, rowIndex).Value Is Nothing OrElse IsDBNull(Me.Item(columnName, rowIndex).Value) Then Return ""
            Return Me.Item(columnName, rowIndex).Value
        End Get
    End Property
    ''' <summary>
    ''' Only Nothing maps to defValue; any other value, DBNull included, goes through Visual Basic's
    ''' implicit conversion to Integer. Example: a string "12" gives 12, Nothing with defValue -1
    ''' gives -1.
    ''' </summary>
    Public ReadOnly Property ItemInt(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal defValue As Integer) As Integer
        Get
            If Me.Item(columnIndex, rowIndex).Value Is Nothing Then Return defValue
            Return Me.Item(columnIndex, rowIndex).Value
        End Get
    End Property
    ''' <summary>
    ''' Name-based form of the Integer getter with the same Nothing rule.
    ''' </summary>
    Public ReadOnly Property ItemInt(ByVal columnName As String, ByVal rowIndex As Integer, ByVal defValue As Integer) As Integer
        Get
            If Me.Item(columnName, rowIndex).Value Is Nothing Then Return defValue
            Return Me.Item(columnName, rowIndex).Value
        End Get
    End Property
    ''' <summary>
    ''' Long variant of ItemInt; the same Nothing-only default rule applies to both overloads.
    ''' </summary>
    Public ReadOnly Property ItemLng(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal defValue As Long) As Long
        Get
            If Me.Item(columnIndex, rowIndex).Value Is Nothing Then Return defValue
            Return Me.Item(columnIndex, rowIndex).Value
        End Get
    End Property
    Public ReadOnly Property ItemLng(ByVal columnName As String, ByVal rowIndex As Integer, ByVal defValue As Long) As Long
        Get
            If Me.Item(columnName, rowIndex).Value Is Nothing Then Return defValue
            Return Me.Item(columnName, rowIndex).Value
        End Get
    End Property
    ''' <summary>
    ''' Double variant of ItemInt, same Nothing-only default rule.
    ''' </summary>
    Public ReadOnly Property ItemDbl(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal defValue As Double) As Double
        Get
            If Me.Item(columnIndex, rowIndex).Value Is Nothing Then Return defValue
            Return Me.Item(columnIndex, rowIndex).Value
        End Get
    End Property
    Public ReadOnly Property ItemDbl(ByVal columnName As String, ByVal rowIndex As Integer, ByVal defValue As Double) As Double
        Get
            If Me.Item(columnName, rowIndex).Value Is Nothing Then Return defValue
            Return Me.Item(columnName, rowIndex).Value
        End Get
    End Property
    ''' <summary>
    ''' Decimal variant of ItemInt, same Nothing-only default rule.
    ''' </summary>
    Public ReadOnly Property ItemDec(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal defValue As Decimal) As Decimal
        Get
            If Me.Item(columnIndex, rowIndex).Value Is Nothing Then Return defValue
            Return Me.Item(columnIndex, rowIndex).Value
        End Get
    End Property
    Public ReadOnly Property ItemDec(ByVal columnName As String, ByVal rowIndex As Integer, ByVal defValue As Decimal) As Decimal
        Get
            If Me.Item(columnName, rowIndex).Value Is Nothing Then Return defValue
            Return Me.Item(columnName, rowIndex).Value
        End Get
    End Property

#End Region

#Region " Declaration -> Function DefaultCellStyle "

    ''' <summary>
    ''' Read only by SetMyDefaultCellStyle; with False that method does nothing, whatever the two
    ''' style objects hold.
    ''' </summary>
    Private _useMyDefaultCellStyle As Boolean = False
    <Category("Extend - デザイン")> _
    <DefaultValue(False)> _
    <Description("独自のデフォルトセルスタイルを使用する場合はTrueを設定します。Trueを設定した場合には、MyDefaultCellStyleNormal／MyDefaultCellStyleReadOnlyの内容が各セルのDefaultCellStyleに反映されます。フォームロード後にプログラムコードでセルのReadOnly属性を変更した場合は、手動でセル属性の再設定を行う必要があります。")> _
    <Browsable(True)> _
    Public Property UseMyDefaultCellStyle() As Boolean
        Get
            Return _useMyDefaultCellStyle
        End Get
        Set(ByVal value As Boolean)
            _useMyDefaultCellStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Style source for editable columns in SetMyDefaultCellStyle and for editable cells in
    ''' SetCellBackColor.
    ''' </summary>
    Private _myDefaultCellStyleNormal As New DataGridViewCellStyleExBase
    <Category("Extend - デザイン")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("編集可能セルのデフォルトスタイルを設定する情報を取得します。")> _
    <Browsable(True)> _
    Public ReadOnly Property MyDefaultCellStyleNormal() As DataGridViewCellStyleExBase
        Get
            Return _myDefaultCellStyleNormal
        End Get
    End Property

    ''' <summary>
    ''' Style source for read-only columns and read-only cells in the same two methods.
    ''' </summary>
    Private _myDefaultCellStyleReadOnly As New DataGridViewCellStyleExBase
    <Category("Extend - デザイン")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("編集不可(ReadOnly)セルのデフォルトスタイルを設定する情報を取得します。")> _
    <Browsable(True)> _
    Public ReadOnly Property MyDefaultCellStyleReadOnly() As DataGridViewCellStyleExBase
        Get
            Return _myDefaultCellStyleReadOnly
        End Get
    End Property

#End Region

#Region " Declaration -> Function User Modified Value "

    ''' <summary>
    ''' Snapshot written by UserModifiedReset: one dictionary per non-new row, keyed by column name,
    ''' with the values of the columns GetModifiedTargetColumn picks. UserModified compares the live
    ''' grid against it by row position.
    ''' </summary>
    Private _modifiedValue As New List(Of Dictionary(Of String, Object))

#End Region

#Region " Declaration -> Function Export "

    ''' <summary>
    ''' Controls whether ExportToCsv writes a first line made of the exported columns' header texts.
    ''' </summary>
    Private _isExportHeader As Boolean = True
    <Category("Extend - データ出力")> _
    <DefaultValue(True)> _
    <Description("データ出力でヘッダ行を出力する場合はTrueを設定します。")> _
    <Browsable(True)> _
    Public Property IsExportHeader() As Boolean
        Get
            Return _isExportHeader
        End Get
        Set(value As Boolean)
            _isExportHeader = value
        End Set
    End Property

    ''' <summary>
    ''' One dialog wrapper kept for the grid's lifetime, so each export reuses the same
    ''' SaveFileDialog.
    ''' </summary>
    Private _exportFileDialog As New SaveFileDialogExBase

    ''' <summary>
    ''' Selects the extension and filter in ShowSaveDialog; the export methods in this class pass
    ''' only Csv.
    ''' </summary>
    Protected Friend Enum GridDataExportTypeList
        Csv
        Xls
    End Enum

#End Region

#Region " Function "

    ''' <summary>
    ''' Resolves the column name and delegates, so both overloads end in the same restyling path.
    ''' </summary>
    Public WriteOnly Property CellReadOnly(ByVal columnIndex As Integer, ByVal rowIndex As Integer) As Boolean
        Set(ByVal value As Boolean)
            CellReadOnly(Me.Columns(columnIndex).Name, rowIndex) = value
        End Set
    End Property
    ''' <summary>
    ''' Assigning the value the cell already has returns early and leaves the back color alone;
    ''' otherwise SetCellBackColor recolors the cell for its new read-only state.
    ''' </summary>
    Public WriteOnly Property CellReadOnly(ByVal columnName As String, ByVal rowIndex As Integer) As Boolean
        Set(ByVal value As Boolean)
            Dim cell As DataGridViewCell = Me.Item(columnName, rowIndex)
            If cell.ReadOnly = value Then Exit Property
            cell.ReadOnly = value

            SetCellBackColor(cell)
        End Set
    End Property

    ''' <summary>
    ''' Sets ReadOnly on the whole row and recolors each of its cells, doing nothing when the row
    ''' already has that value.
    ''' </summary>
    Public WriteOnly Property RowReadOnly(ByVal rowIndex As Integer) As Boolean
        Set(ByVal value As Boolean)
            Dim row As DataGridViewRow = Me.Rows(rowIndex)
            If row.ReadOnly = value Then Exit Property
            row.ReadOnly = value

            For i As Integer = 0 To Me.ColumnCount - 1
                SetCellBackColor(row.Cells(i))
            Next
        End Set
    End Property

    ''' <summary>
    ''' A read-only cell takes MyDefaultCellStyleReadOnly's back color. For an editable cell a new
    ''' DataGridViewCellStyleExBase supplies the default back color: if MyDefaultCellStyleNormal
    ''' still has that default, the cell takes its row's inherited back color, otherwise the
    ''' configured normal color is applied.
    ''' </summary>
    Private Sub SetCellBackColor(ByVal cell As DataGridViewCell)
        If cell.ReadOnly Then
            cell.Style.BackColor = Me.MyDefaultCellStyleReadOnly.BackColor
        Else
            Dim ncs As New DataGridViewCellStyleExBase
            If ncs.BackColor = Me.MyDefaultCellStyleNormal.BackColor Then
                cell.Style.BackColor = Me.Rows(cell.RowIndex).InheritedStyle.BackColor
            Else
                cell.Style.BackColor = Me.MyDefaultCellStyleNormal.BackColor
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when comparing the grid with the UserModifiedReset snapshot finds a difference. A
    ''' disabled, hidden or read-only grid, or one with no tracked columns, reports False without
    ''' comparing.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property UserModified() As Boolean Implements Intfs.IUserModified.UserModified
        Get
            If Me.Enabled = False Then Return False
            If Me.Visible = False Then Return False
            If Me.ReadOnly = True Then Return False

            Dim targetCellList As List(Of String) = Me.GetModifiedTargetColumn()
            If targetCellList.Count = 0 Then Return False

            Dim intRows As Integer = 0
            ' The add row is never in the snapshot, so it is excluded from both the count check
            ' and the loop.
            If Me.AllowUserToAddRows Then intRows = 1

            '行数が違う場合には修正あり
            If _modifiedValue.Count <> Me.Rows.Count - intRows Then Return True

            ' Row r is compared with snapshot entry r by position, so moving rows or deleting and
            ' re-adding them counts as a change.
            For r As Integer = 0 To Me.Rows.Count - intRows - 1

                Dim d As Dictionary(Of String, Object) = _modifiedValue(r)

                For Each colName As String In targetCellList
                    Dim iValue As Object = Me.Item(colName, r).Value
                    ' Each tracked name is looked up in the snapshot dictionary, so the tracked
                    ' column set must match the one at snapshot time.
                    Dim iModify As Object = d(colName)

                    ' Nothing on both sides is unchanged. Nothing against an empty string is also
                    ' unchanged, so a cell cleared to "" after starting as Nothing is not a
                    ' change; Nothing against any other value is.
                    If iValue Is Nothing AndAlso iModify Is Nothing Then Continue For
                    If iValue Is Nothing OrElse iModify Is Nothing Then
                        If TypeOf (iValue) Is String AndAlso String.IsNullOrEmpty(Convert.ToString(iValue)) Then Continue For
                        If TypeOf (iModify) Is String AndAlso String.IsNullOrEmpty(Convert.ToString(iModify)) Then Continue For
                        Return True
                    End If

                    ' Uses the current value's Equals, so values of different types, such as
                    ' Integer 1 and String "1", count as different.
                    If iValue.Equals(iModify) = False Then
                        Return True
                    End If
                Next

            Next

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Runs between ControlClearing and ControlCleared with IsNowControlClear set. With a
    ''' BindingSource it focuses the grid, selects the top cell and ends editing before clearing the
    ''' list, then restores the previously active control; any other data source is detached; an
    ''' unbound grid has its rows removed. Errors are cleared in every case unless ControlClearing
    ''' cancels.
    ''' </summary>
    Public Sub ControlClear() Implements Intfs.IControlClear.ControlClear

        Try
            _isNowControlClear = True

            Dim clearingArgs As New ControlClearingEventArgs
            RaiseEvent ControlClearing(Me, clearingArgs)
            If clearingArgs.Cancel Then Exit Sub

            If _isControlClear Then
                ' Clearing through the BindingSource empties the list while keeping the binding
                ' itself in place.
                If TypeOf (MyBase.DataSource) Is BindingSource Then

                    ' Remembered so focus can go back to whatever was active before the grid took
                    ' it for the clear.
                    Dim befFocsControl As Control = Nothing
                    Try
                        If Me.FindForm Is Nothing = False Then
                            befFocsControl = Me.FindForm.ActiveControl
                        End If

                        If Me.CanFocus = True Then
                            Me.Focus()
                        End If

                        ' Selecting the top cell and committing first leaves no cell in edit mode
                        ' when the list is emptied.
                        Me.SelectTopCell(True)
                        Me.EndEdit()
                        ' Keeps OnCellEnter from opening an editor while the current cell moves as
                        ' rows disappear.
                        _cellEnterForceNoEdit = True
                        Try
                            Dim bindSource As BindingSource = MyBase.DataSource
                            bindSource.Clear()
                        Finally
                            _cellEnterForceNoEdit = False
                        End Try
                    Finally
                        ' Runs even if clearing threw, so focus always returns to the earlier
                        ' control.
                        If befFocsControl Is Nothing = False Then
                            befFocsControl.Focus()
                        End If
                    End Try

                Else

                    If MyBase.DataSource Is Nothing = False Then
                        MyBase.DataSource = Nothing
                    Else
                        ' The add row cannot be removed, so the loop starts just above it when
                        ' AllowUserToAddRows is True.
                        Dim rIndex As Integer = Me.Rows.Count - 1
                        If Me.AllowUserToAddRows Then
                            rIndex = rIndex - 1
                        End If

                        ' Removing from the last row down keeps every remaining index valid during
                        ' the loop.
                        For r As Integer = rIndex To 0 Step -1
                            Me.Rows.RemoveAt(r)
                        Next
                    End If

                End If
            End If

            ' Runs even when IsControlClear is False, so error marks are always reset by a clear.
            ErrorClearAll()

            Dim clearedArgs As New ControlClearedEventArgs
            RaiseEvent ControlCleared(Me, clearedArgs)
        Finally
            _isNowControlClear = False
        End Try

    End Sub

    ''' <summary>
    ''' Clears every row's cell and row errors, then the grid's error-provider message and
    ''' grid-level messages. MyForm casts FindForm, so the grid must sit on a FormExBase.
    ''' </summary>
    Public Sub ErrorClearAll()
        For row As Integer = 0 To Me.RowCount - 1
            ErrorClearRow(row)
        Next
        Me.MyForm.MyErrProvider.SetError(Me, "")
        _gridErrorInfo = New Core.Errors.InputErrorInfo
    End Sub
    ''' <summary>
    ''' Clears each cell of the row, then the row's own error entry and ErrorText.
    ''' </summary>
    Public Sub ErrorClearRow(ByVal rowIndex As Integer)
        For col As Integer = 0 To Me.ColumnCount - 1
            ErrorClearCell(col, rowIndex)
        Next
        Me.ClearRowErrorItem(Me.Rows(rowIndex))
    End Sub
    Public Sub ErrorClearRow(ByVal row As DataGridViewRow)
        ErrorClearRow(row.Index)
    End Sub

    ''' <summary>
    ''' Cells with no ErrorText are skipped; otherwise the dictionary entry is removed and the text
    ''' blanked.
    ''' </summary>
    Public Sub ErrorClearCell(ByVal cell As DataGridViewCell)
        If cell.ErrorText.Length = 0 Then Exit Sub
        Me.ClearCellErrorItem(cell)
    End Sub
    Public Sub ErrorClearCell(ByVal colIndex As Integer, ByVal rowIndex As Integer)
        ErrorClearCell(Me.Item(colIndex, rowIndex))
    End Sub
    Public Sub ErrorClearCell(ByVal colName As String, ByVal rowIndex As Integer)
        ErrorClearCell(Me.Item(colName, rowIndex))
    End Sub

    ''' <summary>
    ''' Removes the current row through RowRemoveAt with edit commit, then picks a new current cell
    ''' in the same column. If the first selected cell is on the add row, or there is no current
    ''' row, nothing is removed and False is returned.
    ''' </summary>
    Public Function RowRemoveCurrent(ByVal isEvent As Boolean) As Boolean

        If Me.SelectedCells Is Nothing = False _
            AndAlso Me.SelectedCells.Count >= 1 Then
            Dim cel As DataGridViewCell = Me.SelectedCells(0)
            ' Landing on the add row only makes it current when the grid has focus; the function
            ' still reports False.
            If Me.Rows(cel.RowIndex).IsNewRow Then
                Try
                    If Me.ContainsFocus Then
                        Me.CurrentCell = cel
                    End If
                Catch ex As Exception
                    Return False
                End Try
                Return False
            End If
        End If

        ' With no current row the grid selects its first editable cell instead, but only while
        ' focused, enabled and visible.
        If Me.CurrentRow Is Nothing Then
            If Me.ContainsFocus And Me.Enabled And Me.Visible Then
                Me.SelectTopCell()
            End If
            Return False
        End If
        If Me.CurrentRow.IsNewRow Then Return False

        ' The address is saved before removal because the current cell changes as the row goes
        ' away.
        Dim y As Integer = Me.CurrentCellAddress.Y
        Dim x As Integer = Me.CurrentCellAddress.X

        If Me.RowRemoveAt(Me.CurrentRow.Index, True, isEvent) = False Then Return False

        '削除後に選択するセルのインデックス処理
        If Me.ContainsFocus And Me.RowCount >= 1 Then

            ' Traced without an add row: 5 rows, removing row 4 leaves RowCount 4, equal to y, so
            ' the new last row 3 becomes current; removing row 1 instead leaves y = 1 below
            ' RowCount, so row 1, formerly row 2, becomes current.
            If Me.RowCount = 1 Then
                '行数=1の場合はインデックス=0のセルを選択
                Me.CurrentCell = Me.Item(x, 0)
                Me.CurrentCell.Selected = True
            ElseIf Me.RowCount = y AndAlso Me.Rows(y - 1).IsNewRow Then
                '削除行へのインデックス値と全体行数が同じで1つ上が新規入力行なら1つ上のインデックス値行を指定
                Me.CurrentCell = Me.Item(x, Me.RowCount - 2)
                Me.CurrentCell.Selected = True
            ElseIf Me.RowCount = y AndAlso Me.Rows(y - 1).IsNewRow = False Then
                '削除行へのインデックス値と全体行数が同じで1つ上が新規入力行でないなら終端行を指定
                Me.CurrentCell = Me.Item(x, Me.RowCount - 1)
                Me.CurrentCell.Selected = True
            Else
                '上記に当てはまらない場合にはそのままのインデックス値を指定する
                Me.CurrentCell = Me.Item(x, y)
                Me.CurrentCell.Selected = True
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' Removes one row with optional edit commit, events and confirmation. Returns False for an
    ''' empty grid, an out-of-range index, the add row or a cancelled delete. With isEvent,
    ''' UserPreDeletingRow runs first, then the confirmation, then the base UserDeletingRow with the
    ''' combined cancel flag, and UserDeletedRow after removal; without isEvent only the
    ''' confirmation can stop it.
    ''' </summary>
    Public Function RowRemoveAt(ByVal index As Integer, ByVal isEditEnd As Boolean, ByVal isEvent As Boolean) As Boolean

        If Me.RowCount <= 0 Then Return False
        If index < 0 OrElse index >= Me.RowCount Then Return False
        If Me.Rows(index).IsNewRow Then Return False

        Try

            ' CellEnterForceNoEdit is raised only when isEditEnd is True, but the Finally clears
            ' it on every path.
            If isEditEnd Then
                _cellEnterForceNoEdit = True
                If Me.CurrentCell Is Nothing = False Then
                    If Me.CurrentCell.IsInEditMode Then Me.EndEdit()
                End If
            End If

            ' Kept before removal so UserDeletedRow can still be given the removed row.
            Dim befRowInfo As DataGridViewRow = Me.Rows(index)
            Dim isCancel As Boolean = False

            If isEvent Then

                Dim userDeletingArgs As New UserPreDeletingRowEventArgs(Me.Rows(index))
                userDeletingArgs.Cancel = isCancel
                RaiseEvent UserPreDeletingRow(Me, userDeletingArgs)
                isCancel = userDeletingArgs.Cancel

            End If

            ' The confirmation is skipped when a UserPreDeletingRow handler has already cancelled.
            If isCancel = False Then
                isCancel = (RowDeleteMsg() = False)
            End If

            If isEvent Then
                ' Calls the base OnUserDeletingRow directly, bypassing this class's override, so
                ' the pre-delete event and message are not repeated; base handlers can still
                ' cancel through the args.
                Dim rowCancelArgs As New DataGridViewRowCancelEventArgs(Me.Rows(index))
                rowCancelArgs.Cancel = isCancel
                MyBase.OnUserDeletingRow(rowCancelArgs)
                If rowCancelArgs.Cancel Then
                    Return False
                End If
            ElseIf isCancel Then
                Return False
            End If

            Me.Rows.RemoveAt(index)

            If isEvent Then
                Dim deletedArgs As New DataGridViewRowEventArgs(befRowInfo)
                ' Likewise calls the base OnUserDeletedRow, skipping the override that reselects
                ' the current row.
                MyBase.OnUserDeletedRow(deletedArgs)
            End If

        Finally
            _cellEnterForceNoEdit = False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Swaps the current row with the one above (isDown False) or below. Nothing happens with no
    ''' current row, on the add row, with one row or fewer, at the top when going up, or when the
    ''' row below is the last row or the add row.
    ''' </summary>
    Public Sub RowMove(ByVal isDown As Boolean)

        If Me.CurrentRow Is Nothing Then Exit Sub
        If Me.CurrentRow.IsNewRow Then Exit Sub
        If Me.Rows.Count <= 1 Then Exit Sub

        Dim targetRow As DataGridViewRow = Nothing

        If isDown = False Then
            If Me.CurrentRow.Index = 0 Then Exit Sub
            targetRow = Me.Rows(Me.CurrentRow.Index - 1)
        Else
            If Me.CurrentRow.Index = Me.Rows.Count - 1 Then Exit Sub
            If Me.Rows(Me.CurrentRow.Index + 1).IsNewRow Then Exit Sub
            targetRow = Me.Rows(Me.CurrentRow.Index + 1)
        End If

        'フォーカスがある場合には編集終了イベントを発生させる
        If Me.CurrentCell Is Nothing = False Then
            If Me.CurrentCell.IsInEditMode Then
                Me.EndEdit()
            End If
        End If

        Try
            Me.CellEnterForceNoEdit = True

            ' For a BindingSource the neighbour item is removed and reinserted at the current
            ' position, shifting the current item by one. Example moving down from Position 2:
            ' item 3 is removed and reinserted at 2, so the current item ends at 3.
            If TypeOf (Me.DataSource) Is BindingSource Then
                Dim bind As BindingSource = DirectCast(Me.DataSource, BindingSource)
                Dim curIndex As Integer = bind.Position
                If isDown = False Then
                    Dim obj As Object = bind.Item(curIndex - 1)
                    bind.RemoveAt(curIndex - 1)
                    bind.Insert(curIndex, obj)
                Else
                    Dim obj As Object = bind.Item(curIndex + 1)
                    bind.RemoveAt(curIndex + 1)
                    bind.Insert(curIndex, obj)
                End If

            Else
                ' Unbound: the neighbour row object is removed and reinserted on the other side of
                ' the current row. Moving up from row 2: row 1 is removed, the current row becomes
                ' index 1, and the old row 1 goes in at index 2.
                Me.Rows.RemoveAt(targetRow.Index)
                If isDown = False Then
                    Me.Rows.Insert(Me.CurrentRow.Index + 1, targetRow)
                Else
                    Me.Rows.Insert(Me.CurrentRow.Index, targetRow)
                End If
            End If

            ' Leaves only the moved row selected.
            If Me.CurrentRow Is Nothing = False Then
                Me.ClearSelection()
                Me.CurrentRow.Selected = True
            End If

        Finally
            Me.CellEnterForceNoEdit = False
        End Try

    End Sub

    ''' <summary>
    ''' Moves the current row to the top (isDown False) or to the end, then makes the same column of
    ''' that row current. The guards match RowMove, and a current cell is required as well.
    ''' </summary>
    Public Sub RowMoveMost(ByVal isDown As Boolean)

        '行がカレントでない／新規行／行数が0の場合は移動できない
        If Me.CurrentRow Is Nothing Then Exit Sub
        If Me.CurrentCell Is Nothing Then Exit Sub
        If Me.CurrentRow.IsNewRow Then Exit Sub
        If Me.Rows.Count <= 1 Then Exit Sub

        If isDown = False Then
            If Me.CurrentRow.Index = 0 Then Exit Sub
        Else
            If Me.CurrentRow.Index = Me.Rows.Count - 1 Then Exit Sub
            If Me.Rows(Me.CurrentRow.Index + 1).IsNewRow Then Exit Sub
        End If

        '編集中なら編集を終了用とする
        If Me.CurrentCell.IsInEditMode Then
            Me.EndEdit()
        End If
        '編集後にカレントセル／行が選択できない場合があるので、移動前にカレントセルの列インデックスをバックアップ
        Dim colIndex As Integer = Me.CurrentCell.ColumnIndex

        Try
            Me.CellEnterForceNoEdit = True
            ' A BindingSource gets its current item removed and reinserted at 0 or appended with
            ' Add; an unbound grid does the same with the row object.
            If TypeOf (Me.DataSource) Is BindingSource Then
                Dim bindSrc As BindingSource = DirectCast(Me.DataSource, BindingSource)
                Dim targObj As Object = bindSrc.Current
                bindSrc.RemoveAt(bindSrc.Position)
                If isDown = False Then
                    bindSrc.Insert(0, targObj)
                Else
                    bindSrc.Add(targObj)
                End If
            Else
                Dim targRow As DataGridViewRow = Me.CurrentRow
                Me.Rows.RemoveAt(targRow.Index)
                If isDown = False Then
                    Me.Rows.Insert(0, targRow)
                Else
                    Me.Rows.Add(targRow)
                End If
            End If

            Me.ClearSelection()
            ' Going down, the last data row sits above the add row when there is one, hence
            ' Rows.Count - 2. Example: 4 data rows plus the add row give Rows.Count 5, so row 3
            ' becomes current.
            If isDown = False Then
                Me.CurrentCell = Me.Item(colIndex, 0)
            ElseIf Me.Rows(Me.Rows.Count - 1).IsNewRow AndAlso Me.Rows.Count >= 2 Then
                Me.CurrentCell = Me.Item(colIndex, Me.Rows.Count - 2)
            Else
                Me.CurrentCell = Me.Item(colIndex, Me.Rows.Count - 1)
            End If
            Me.CurrentRow.Selected = True

        Finally
            Me.CellEnterForceNoEdit = False
        End Try

    End Sub

    ''' <summary>
    ''' Name and index overloads pass the column on as a DataGridViewCheckBoxColumn, so the column
    ''' must be one.
    ''' </summary>
    Public Sub CheckBoxCellSelect(ByVal cName As String, ByVal value As Boolean)
        CheckBoxCellSelect(Me.Columns(cName), value)
    End Sub
    Public Sub CheckBoxCellSelect(ByVal cIndex As Integer, ByVal value As Boolean)
        CheckBoxCellSelect(Me.Columns(cIndex), value)
    End Sub
    ''' <summary>
    ''' Writes the TrueValue or FalseValue of row 0's check box cell into every row of the column,
    ''' the add row included, then repaints the grid; an empty grid is left alone.
    ''' </summary>
    Public Sub CheckBoxCellSelect(ByVal column As DataGridViewCheckBoxColumn, ByVal value As Boolean)
        If Me.Rows.Count <= 0 Then Exit Sub

        Dim iValue As Object = Nothing
        If value = True Then
            iValue = CType(Me.Item(column.Index, 0), DataGridViewCheckBoxCell).TrueValue
        Else
            iValue = CType(Me.Item(column.Index, 0), DataGridViewCheckBoxCell).FalseValue
        End If

        For r As Integer = 0 To Me.Rows.Count - 1
            Me.Item(column.Index, r).Value = iValue
        Next

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Uses the current cell's address; with no current cell it is (-1, -1) and the answer is
    ''' False.
    ''' </summary>
    Public Function IsCellEdit() As Boolean
        Dim p As Point = Me.CurrentCellAddress
        Return IsCellEdit(p.X, p.Y)
    End Function
    Public Function IsCellEdit(ByVal colName As String, ByVal rowIndex As Integer) As Boolean

        Return IsCellEdit(Me.Item(colName, rowIndex).ColumnIndex, rowIndex)

    End Function
    ''' <summary>
    ''' A cell counts as editable only if the grid and the cell are not read-only and the cell is
    ''' visible; negative indexes return False.
    ''' </summary>
    Public Function IsCellEdit(ByVal colIndex As Integer, ByVal rowIndex As Integer) As Boolean

        If colIndex < 0 OrElse rowIndex < 0 Then Return False
        If Me.ReadOnly Then Return False
        If Me.Item(colIndex, rowIndex).Visible = False Then Return False
        If Me.Item(colIndex, rowIndex).ReadOnly Then Return False

        Return True
    End Function

    Public Function SelectNextCell() As Boolean
        Dim p As Point = Me.CurrentCellAddress
        Return SelectNextCell(p.X, p.Y)
    End Function
    Public Function SelectNextCell(ByVal colName As String, ByVal rowIndex As Integer) As Boolean
        Return SelectNextCell(Me.Item(colName, rowIndex).ColumnIndex, rowIndex)
    End Function
    ''' <summary>
    ''' GridDefault moves one row down in the same column and returns False from the last row;
    ''' NoMove always returns False; every other mode goes through MySelectNextCell. True means a
    ''' cell, or for NextControl modes another control, was selected.
    ''' </summary>
    Public Function SelectNextCell(ByVal colIndex As Integer, ByVal rowIndex As Integer) As Boolean

        Select Case _cellMoveMode

            Case Is = CellMoveModeType.GridDefault

                If rowIndex >= Me.RowCount - 1 Then Return False
                Me.CurrentCell = Me.Item(colIndex, rowIndex + 1)
                Return True

            Case Is = CellMoveModeType.NoMove

                Return False

            Case Else

                Return MySelectNextCell(colIndex, rowIndex, _cellMoveMode)

        End Select

    End Function

    Public Function SelectBackCell() As Boolean
        Dim p As Point = Me.CurrentCellAddress
        Return SelectBackCell(p.X, p.Y)
    End Function
    Public Function SelectBackCell(ByVal colName As String, ByVal rowIndex As Integer) As Boolean
        Return SelectBackCell(Me.Item(colName, rowIndex).ColumnIndex, rowIndex)
    End Function
    ''' <summary>
    ''' Mirror of SelectNextCell: GridDefault moves one row up and returns False at row 0; other
    ''' modes search backwards.
    ''' </summary>
    Public Function SelectBackCell(ByVal colIndex As Integer, ByVal rowIndex As Integer) As Boolean

        Select Case _cellMoveMode

            Case Is = CellMoveModeType.GridDefault

                If rowIndex <= 0 Then Return False
                Me.CurrentCell = Me.Item(colIndex, rowIndex - 1)
                Return True

            Case Is = CellMoveModeType.NoMove

                Return False

            Case Else

                Return MySelectBackCell(colIndex, rowIndex, _cellMoveMode)

        End Select

    End Function

    Public Function SelectTopCell() As Boolean
        Return SelectTopCell(False)
    End Function

    ''' <summary>
    ''' Scans rows top to bottom and columns left to right for the first visible, editable cell,
    ''' clears the selection and selects it. That cell also becomes current only when
    ''' withCurrentCell is True and row 0 is not the add row. Returns True for a disabled, empty or
    ''' fully read-only grid, and False only if an exception occurs.
    ''' </summary>
    Public Function SelectTopCell(ByVal withCurrentCell As Boolean) As Boolean
        Try

            If Me.Enabled = False Then Return True
            If Me.RowCount < 1 Then Return True

            For rowIndex As Integer = 0 To Me.RowCount - 1
                If Me.Rows(rowIndex).Visible = False Then Continue For
                For colIndex As Integer = 0 To Me.Columns.Count - 1
                    If Me.Columns(colIndex).Visible = False Then Continue For
                    If IsCellEdit(colIndex, rowIndex) Then
                        If withCurrentCell And Me.RowCount >= 1 And Me.Rows(0).IsNewRow = False Then
                            Me.CurrentCell = Me.Item(colIndex, rowIndex)
                        End If
                        Me.ClearSelection()
                        Me.Item(colIndex, rowIndex).Selected = True
                        Return True
                    End If
                Next
            Next

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region " Function -> Error Check "

    ''' <summary>
    ''' Runs the full validation. ClearAllErrorItem and ExcuteDeleteEmptyRows run before any gate,
    ''' so even a skipped check wipes old errors. Order: begin events and the must-line check, then
    ''' each visible data row's visible cells followed by its row check, then end events with the
    ''' duplicate and must-check tests. Returns True when skipped or cancelled, False on any
    ''' recorded error.
    ''' </summary>
    Public Function ErrorCheckAll() As Boolean

        Me.ClearAllErrorItem()
        Me.ExcuteDeleteEmptyRows()

        If _runErrorCheck = EnumType.ControlErrorCheckMode.NoCheck Then Return True
        If Me.Visible = False AndAlso _isErrorCheckForHide = False Then Return True
        If Me.Enabled = False AndAlso _isErrorCheckForDisabled = False Then Return True
        If Me.ReadOnly AndAlso _isErrorCheckForReadOnly = False Then Return True

        Dim beginChkArgs As New GridBeginErrorCheckingEventArgs
        RaiseEvent GridBeginErrorChecking(Me, beginChkArgs)
        If beginChkArgs.Cancel Then Return True

        ' A must-line failure stops here, before GridBeginErrorChecked is raised.
        If Me.MyErrorCheckGridBegin() = False Then Return False

        Dim beginChkedArgs As New GridBeginErrorCheckedEventArgs
        RaiseEvent GridBeginErrorChecked(Me, beginChkedArgs)
        If beginChkedArgs.ErrorMessage.Count > 0 Then
            Me.SetGridErrorItem(beginChkedArgs.ErrorMessage)
            Return False
        End If

        Dim erroredCellCount As Long = 0
        Dim erroredRowCount As Long = 0

        ' Every visible cell of a row is checked even after one fails, so all its errors show; the
        ' row check runs only when all of its cells passed.
        For row As Integer = 0 To Me.RowCount - 1
            If Me.Rows(row).IsNewRow Then Continue For
            If Me.Rows(row).Visible = False Then Continue For
            Dim editing As Boolean = False
            For col As Integer = 0 To Me.Columns.Count - 1
                If Me.Columns(col).Visible = False Then Continue For
                If Me.ErrorCheckCell(col, row) = False Then
                    erroredCellCount += 1
                    editing = True
                End If
            Next
            If editing = False Then
                If Me.ErrorCheckRow(row) = False Then
                    erroredRowCount += 1
                End If
            End If
        Next

        ' Any cell or row error ends the check before the grid-end stage, so duplicate and
        ' must-check errors appear only on an otherwise clean grid.
        If erroredCellCount + erroredRowCount > 0 Then Return False

        Dim endChkArgs As New GridEndErrorCheckingEventArgs
        RaiseEvent GridEndErrorChecking(Me, endChkArgs)
        If endChkArgs.Cancel Then Return True

        ' A failing MyErrorCheckGridEnd returns before GridEndErrorChecked is raised.
        If Me.MyErrorCheckGridEnd() = False Then Return False

        Dim endChkedArgs As New GridEndErrorCheckedEventArgs
        RaiseEvent GridEndErrorChecked(Me, endChkedArgs)
        If endChkedArgs.ErrorMessage.Count > 0 Then
            Me.SetGridErrorItem(endChkedArgs.ErrorMessage)
        End If

        ' Read after the end events so grid messages added by GridEndErrorChecked handlers count.
        If Me.IsErrorAll Then Return False

        Return True
    End Function

    ''' <summary>
    ''' These three overloads fill in the cell's current value as editValue and False as isUserInput
    ''' where not supplied.
    ''' </summary>
    Public Function ErrorCheckCell(ByVal col As Integer, ByVal row As Integer) As Boolean
        Return ErrorCheckCell(col, row, Me.Item(col, row).Value, False)
    End Function

    Public Function ErrorCheckCell(ByVal col As Integer, ByVal row As Integer, ByVal isUserInput As Boolean) As Boolean
        Return ErrorCheckCell(col, row, Me.Item(col, row).Value, isUserInput)
    End Function

    Public Function ErrorCheckCell(ByVal col As Integer, ByVal row As Integer, ByVal editValue As Object) As Boolean
        Return ErrorCheckCell(col, row, editValue, False)
    End Function

    ''' <summary>
    ''' Core per-cell check. The cell's earlier error is cleared first. Cells failing IsCellEdit
    ''' pass unless IsErrorCheckForCellEdit; then CellErrorChecking may cancel, the built-in check
    ''' for the column type runs, CellErrorChecked may add messages, and a passing cell finally has
    ''' its text/combo link applied. editValue matters only to extended combo columns, isUserInput
    ''' only to the unique-input test.
    ''' </summary>
    Public Function ErrorCheckCell(ByVal col As Integer, ByVal row As Integer, ByVal editValue As Object, ByVal isUserInput As Boolean) As Boolean

        Me.ClearCellErrorItem(Me.Item(col, row))
        If Me.IsCellEdit(col, row) = False AndAlso _isErrorCheckForCellEdit = False Then Return True

        Dim chkingArgs As New CellErrorCheckingEventArgs(Me.Item(col, row), Me, isUserInput)
        RaiseEvent CellErrorChecking(Me, chkingArgs)
        If chkingArgs.Cancel Then Return True

        If Me.MyErrorCheckCell(col, row, editValue, isUserInput) = False Then Return False

        Dim chkedArgs As New CellErrorCheckedEventArgs(Me.Item(col, row), Me, isUserInput)
        RaiseEvent CellErrorChecked(Me, chkedArgs)
        If chkedArgs.ErrorMessage.Count > 0 Then
            Me.SetCellErrorItem(Me.Item(col, row), chkedArgs.ErrorMessage)
            Return False
        End If

        ' The link result is not used here; for text columns MyErrorCheckForTextBox has already
        ' run the same link and failed on a mismatch.
        Me.ExcuteCellLinkTextToCombo(Me.Item(col, row))

        Return True
    End Function

    ''' <summary>
    ''' Clears the row's earlier error, raises RowErrorChecking and then RowErrorChecked; only
    ''' messages from RowErrorChecked fail the row, as there is no built-in row rule.
    ''' </summary>
    Public Function ErrorCheckRow(ByVal row As Integer) As Boolean

        Dim drvRow As DataGridViewRow = Me.Rows(row)
        ClearRowErrorItem(drvRow)

        Dim chkingArgs As New RowErrorCheckingEventArgs(drvRow, Me)
        RaiseEvent RowErrorChecking(Me, chkingArgs)

        Dim chkedArgs As New RowErrorCheckedEventArgs(drvRow, Me)
        RaiseEvent RowErrorChecked(Me, chkedArgs)
        If chkedArgs.ErrorMessage.Count > 0 Then
            Me.SetRowErrorItem(drvRow, chkedArgs.ErrorMessage)
            Return False
        End If

        Return True
    End Function

#End Region

#Region " Function -> Set Error Item "

    ''' <summary>
    ''' Wraps the single message in a list and uses the list overload.
    ''' </summary>
    Public Sub SetCellErrorItem(ByVal cell As DataGridViewCell, ByVal errMsg As String)
        Dim strList As New List(Of String)
        strList.Add(errMsg)

        SetCellErrorItem(cell, strList)
    End Sub

    ''' <summary>
    ''' Messages accumulate per cell until ClearCellErrorItem or ClearAllErrorItem. ErrorText is set
    ''' to the InputErrorInfo's text for the vbCrLf separator, with the two characters \n in any
    ''' message replaced by a real line break.
    ''' </summary>
    Public Sub SetCellErrorItem(ByVal cell As DataGridViewCell, ByVal errMsgList As List(Of String))
        If _cellErrorInfoList.ContainsKey(cell) = False Then
            _cellErrorInfoList.Add(cell, New Core.Errors.InputErrorInfo)
        End If

        Dim cellErrMsg As Core.Errors.InputErrorInfo = _cellErrorInfoList(cell)
        For Each s As String In errMsgList
            cellErrMsg.AddError(s)
        Next

        cell.ErrorText = cellErrMsg(vbCrLf).Replace("\n", vbCrLf)
    End Sub

    ''' <summary>
    ''' Wraps the single message in a list and uses the list overload.
    ''' </summary>
    Public Sub SetRowErrorItem(ByVal row As DataGridViewRow, ByVal errMsg As String)
        Dim strList As New List(Of String)
        strList.Add(errMsg)

        Me.SetRowErrorItem(row, strList)
    End Sub

    ''' <summary>
    ''' Row counterpart of SetCellErrorItem: messages accumulate in _rowErrorInfoList and the row's
    ''' ErrorText shows them with the same \n replacement.
    ''' </summary>
    Public Sub SetRowErrorItem(ByVal row As DataGridViewRow, ByVal errMsgList As List(Of String))
        If _rowErrorInfoList.ContainsKey(row) = False Then
            _rowErrorInfoList.Add(row, New Core.Errors.InputErrorInfo)
        End If

        Dim rowErrMsg As Core.Errors.InputErrorInfo = _rowErrorInfoList(row)
        For Each s As String In errMsgList
            rowErrMsg.AddError(s)
        Next

        row.ErrorText = rowErrMsg(vbCrLf).Replace("\n", vbCrLf)
    End Sub

    ''' <summary>
    ''' Wraps the single message in a list and uses the list overload.
    ''' </summary>
    Public Sub SetGridErrorItem(ByVal errMsg As String)
        Dim strList As New List(Of String)
        strList.Add(errMsg)

        Me.SetGridErrorItem(strList)
    End Sub

    ''' <summary>
    ''' Appends to _gridErrorInfo and shows the whole collected text on the form's error provider
    ''' next to the grid, formatted by ErrorProviderSetting.
    ''' </summary>
    Public Sub SetGridErrorItem(ByVal errMsgList As List(Of String))
        For Each s As String In errMsgList
            _gridErrorInfo.AddError(s)
        Next

        Me.MyForm.MyErrProvider.SetError(Me, _gridErrorInfo(vbCrLf), _errorProviderSetting)
    End Sub
#End Region

#Region " Function "

    ''' <summary>
    ''' Current-cell shortcut; the two overloads below resolve a cell by name or index and delegate.
    ''' </summary>
    Public Function ExcuteCellLinkTextToCombo() As Boolean
        Return ExcuteCellLinkTextToCombo(Me.CurrentCell)
    End Function
    Public Function ExcuteCellLinkTextToCombo(ByVal cname As String, ByVal rindex As Integer) As Boolean
        Return ExcuteCellLinkTextToCombo(Me.Item(cname, rindex))
    End Function
    Public Function ExcuteCellLinkTextToCombo(ByVal cindex As Integer, ByVal rindex As Integer) As Boolean
        Return ExcuteCellLinkTextToCombo(Me.Item(cindex, rindex))
    End Function

    ''' <summary>
    ''' Keeps a text column and its linked combo column consistent within a row. From a text cell:
    ''' no link passes; a combo without DataSource fails; Nothing clears the combo; a value equal to
    ''' the combo's, or found among the DataSource's ValueMember keys, is copied and passes;
    ''' otherwise the combo is cleared and False returned. From a combo cell the value is copied to
    ''' the linked text cell. Other column types fall through and return False.
    ''' </summary>
    Public Function ExcuteCellLinkTextToCombo(ByVal cell As DataGridViewCell) As Boolean

        If TypeOf (Me.Columns(cell.ColumnIndex)) Is DataGridViewColumn.DataGridViewTextBoxColumnExBase Then

            Dim textCol As DataGridViewColumn.DataGridViewTextBoxColumnExBase = DirectCast(Me.Columns(cell.ColumnIndex), DataGridViewColumn.DataGridViewTextBoxColumnExBase)
            If textCol.LinkComboColumnName.Length = 0 Then Return True

            Dim comboCol As DataGridViewColumn.DataGridViewComboBoxColumnExBase = DirectCast(Me.Columns(textCol.LinkComboColumnName), DataGridViewColumn.DataGridViewComboBoxColumnExBase)
            If comboCol.DataSource Is Nothing Then Return False

            '調査対象のセルに値が無い場合には連動した相手先コンボの無選択にして終了
            If cell.Value Is Nothing Then
                Me.Item(textCol.LinkComboColumnName, cell.RowIndex).Value = Nothing
                Return True
            End If

            '連動した相手先コンボで選択された値と現在のテキストセルの値が同じなら正常とし終了
            If Me.Item(textCol.LinkComboColumnName, cell.RowIndex).Value Is Nothing = False _
                AndAlso cell.Value.Equals(Me.Item(textCol.LinkComboColumnName, cell.RowIndex).Value) Then Return True

            '連動元セルの値と同じ値のコンボが連動先にある場合は正常とし終了
            If Utility.SharedReflection.IsListKey(comboCol.DataSource, comboCol.ValueMember, cell.Value) Then
                Me.Item(textCol.LinkComboColumnName, cell.RowIndex).Value = cell.Value
                Return True
            End If

            '値が無い場合には連動した相手先コンボの無選択にして終了
            Me.Item(textCol.LinkComboColumnName, cell.RowIndex).Value = Nothing
            Return False

        ElseIf TypeOf (Me.Columns(cell.ColumnIndex)) Is DataGridViewColumn.DataGridViewComboBoxColumnExBase Then

            Dim comboCol As DataGridViewColumn.DataGridViewComboBoxColumnExBase = DirectCast(Me.Columns(cell.ColumnIndex), DataGridViewColumn.DataGridViewComboBoxColumnExBase)
            If comboCol.LinkTextColumnName.Length = 0 Then Return True

            Dim textCol As DataGridViewColumn.DataGridViewTextBoxColumnExBase = DirectCast(Me.Columns(comboCol.LinkTextColumnName), DataGridViewColumn.DataGridViewTextBoxColumnExBase)

            '値が無い場合には終了
            If cell.Value Is Nothing OrElse DirectCast(cell.Value, String).Length = 0 Then Return False

            '連動した相手先ラベルと現在のコンボセルに選択されている値が同じなら正常とし終了
            If cell.Value.Equals(Me.Item(comboCol.LinkTextColumnName, cell.RowIndex).Value) Then Return True

            '連動元コンボの値を相手先テキストに設定して終了
            Me.Item(comboCol.LinkTextColumnName, cell.RowIndex).Value = cell.Value
            Return True

        End If

    End Function

    ''' <summary>
    ''' Runs the link for the named column over every row except the add row, ignoring each result.
    ''' </summary>
    Public Sub ExcuteCellLinkTextToCombo(ByVal cname As String)
        For r As Integer = 0 To Me.RowCount - 1
            If Me.Rows(r).IsNewRow Then Continue For
            ExcuteCellLinkTextToCombo(Me.Item(cname, r))
        Next
    End Sub
    ''' <summary>
    ''' Index-based form of the per-column link run.
    ''' </summary>
    Public Sub ExcuteCellLinkTextToCombo(ByVal cindex As Integer)
        For r As Integer = 0 To Me.RowCount - 1
            If Me.Rows(r).IsNewRow Then Continue For
            ExcuteCellLinkTextToCombo(Me.Item(cindex, r))
        Next
    End Sub

    ''' <summary>
    ''' Re-links every column implementing IGridItemLink whose IsAutoLink and IsMustLinkExcute are
    ''' both True; called after the data source changes so linked cells match the newly bound data.
    ''' </summary>
    Public Sub ExcuteCellLinkTextToComboRefresh()
        For c As Integer = 0 To Me.Columns.Count - 1
            Dim clm As System.Windows.Forms.DataGridViewColumn = Me.Columns(c)
            If TypeOf (clm) Is Intfs.IGridItemLink Then
                Dim linkColumn As Intfs.IGridItemLink = DirectCast(clm, Intfs.IGridItemLink)
                If linkColumn.IsAutoLink Then
                    If linkColumn.IsMustLinkExcute = False Then
                        Continue For
                    End If
                    Me.ExcuteCellLinkTextToCombo(c)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' These four wrappers return the indexes of rows whose extended check box reads as checked
    ''' (True) or unchecked (False).
    ''' </summary>
    Public Function GetCheckedRowIndexs(ByVal colIndex As Integer) As List(Of Integer)

        Return Me.MyGetCheckedRowIndexs(True, colIndex)

    End Function
    Public Function GetCheckedRowIndexs(ByVal colName As String) As List(Of Integer)

        Return Me.MyGetCheckedRowIndexs(True, Me.Columns(colName).Index)

    End Function
    Public Function GetUnCheckedRowIndexs(ByVal colIndex As Integer) As List(Of Integer)

        Return Me.MyGetCheckedRowIndexs(False, colIndex)

    End Function
    Public Function GetUnCheckedRowIndexs(ByVal colName As String) As List(Of Integer)

        Return Me.MyGetCheckedRowIndexs(False, Me.Columns(colName).Index)

    End Function
    ''' <summary>
    ''' Throws BaseException unless the column is a DataGridViewCheckBoxColumnExBase. Each non-new
    ''' row's FormattedValue is cast to Boolean and compared with checked; example: with only row 1
    ''' ticked, checked False returns rows 0 and 2 of a three-row grid.
    ''' </summary>
    Private Function MyGetCheckedRowIndexs(ByVal checked As Boolean, ByVal colIndex As Integer) As List(Of Integer)

        Dim reList As New List(Of Integer)
        If Me.RowCount <= 0 Then Return reList

        Dim dgv As DataGridViewColumn.DataGridViewCheckBoxColumnExBase = Nothing
        If TypeOf (Me.Columns(colIndex)) Is DataGridViewColumn.DataGridViewCheckBoxColumnExBase Then
        Else
            Throw New Core.Exceptions.BaseException("チェック状態の行取得でセルタイプが拡張チェックボックス以外が引き渡されました。", False)
        End If
        dgv = DirectCast(Me.Columns(colIndex), DataGridViewColumn.DataGridViewCheckBoxColumnExBase)

        For i As Integer = 0 To Me.Rows.Count - 1
            If Me.Rows(i).IsNewRow Then Continue For
            If checked = DirectCast(Me.Item(colIndex, i).FormattedValue, Boolean) Then
                reList.Add(i)
            End If
        Next

        Return reList
    End Function

    ''' <summary>
    ''' Applies the custom default style to every column in turn.
    ''' </summary>
    Public Sub SetMyDefaultCellStyle()
        For col As Integer = 0 To Me.Columns.Count - 1
            SetMyDefaultCellStyle(col)
        Next
    End Sub
    Public Sub SetMyDefaultCellStyle(ByVal cname As String)
        SetMyDefaultCellStyle(Me.Columns(cname))
    End Sub
    Public Sub SetMyDefaultCellStyle(ByVal cindex As Integer)
        SetMyDefaultCellStyle(Me.Columns(cindex))
    End Sub
    ''' <summary>
    ''' Copies back color, font, fore color and both selection colors from the normal or read-only
    ''' style into the column's DefaultCellStyle, chosen by the column's ReadOnly at call time; does
    ''' nothing unless UseMyDefaultCellStyle.
    ''' </summary>
    Public Sub SetMyDefaultCellStyle(ByVal column As System.Windows.Forms.DataGridViewColumn)
        If Me._useMyDefaultCellStyle = False Then Exit Sub
        Dim mdcs As DataGridViewCellStyleExBase = _myDefaultCellStyleNormal
        If column.ReadOnly Then mdcs = _myDefaultCellStyleReadOnly

        With column.DefaultCellStyle
            .BackColor = mdcs.BackColor
            .Font = mdcs.Font
            .ForeColor = mdcs.ForeColor
            .SelectionBackColor = mdcs.SelectionBackColor
            .SelectionForeColor = mdcs.SelectionForeColor
        End With
    End Sub

    ''' <summary>
    ''' Resets every cell of the row through SetCellBackColor; rows outside the grid are ignored.
    ''' </summary>
    Public Sub SetRowStyleDefaultBackColor(ByVal row As Integer)
        If row < 0 Then Exit Sub
        If row >= Me.Rows.Count Then Exit Sub

        For col As Integer = 0 To Me.ColumnCount - 1
            SetCellBackColor(Me.Item(col, row))
        Next
    End Sub

    ''' <summary>
    ''' Overrides every cell's back color in the row; rows outside the grid are ignored.
    ''' </summary>
    Public Sub SetRowStyleBackColor(ByVal row As Integer, ByVal bkColor As Color)

        If row < 0 Then Exit Sub
        If row >= Me.Rows.Count Then Exit Sub

        For col As Integer = 0 To Me.ColumnCount - 1
            Me.Item(col, row).Style.BackColor = bkColor
        Next

    End Sub

    ''' <summary>
    ''' Shifts each RGB channel of bkColor by value, clamped to 0..255, and uses that shifted color
    ''' only for columns whose inherited back color is not exactly opaque white; white columns get
    ''' bkColor itself. Example: bkColor (250, 200, 100) with value 10 gives (255, 210, 110).
    ''' </summary>
    Public Sub SetRowStyleBackColor(ByVal row As Integer, ByVal bkColor As Color, ByVal value As Integer)

        If row < 0 Then Exit Sub
        If row >= Me.Rows.Count Then Exit Sub

        '指定背景色の指定値(加算)後の色をセット
        Dim r As Integer = bkColor.R + value
        Dim g As Integer = bkColor.G + value
        Dim b As Integer = bkColor.B + value
        If r < 0 Then r = 0
        If r > 255 Then r = 255
        If g < 0 Then g = 0
        If g > 255 Then g = 255
        If b < 0 Then b = 0
        If b > 255 Then b = 255
        Dim cul As Color = Color.FromArgb(r, g, b)

        For col As Integer = 0 To Me.ColumnCount - 1
            Dim cel As DataGridViewCell = Me.Item(col, row)
            Dim colBk As Color = Me.Columns(col).InheritedStyle.BackColor
            If colBk.A = Color.White.A _
                AndAlso colBk.R = Color.White.R _
                AndAlso colBk.G = Color.White.G _
                AndAlso colBk.B = Color.White.B Then
                cel.Style.BackColor = bkColor
            Else
                cel.Style.BackColor = cul
            End If
        Next

    End Sub


    ''' <summary>
    ''' Asks for the target through ShowSaveDialog; cancelling the dialog returns False without
    ''' writing.
    ''' </summary>
    Public Function ExportDialogToCsv(ByVal isErrorEmptyRow As Boolean) As Boolean
        Return ExportToCsv(isErrorEmptyRow, Function() ShowSaveDialog(GridDataExportTypeList.Csv, Nothing))
    End Function

    ''' <summary>
    ''' Writes straight to fileName; a Nothing name returns False.
    ''' </summary>
    Public Function ExportDirectToCsv(ByVal isErrorEmptyRow As Boolean, ByVal fileName As String) As Boolean
        Return ExportToCsv(isErrorEmptyRow, Function() fileName)
    End Function

    ''' <summary>
    ''' Shared export path. The empty-grid check runs before the file name is requested, so no
    ''' dialog appears for an empty grid when isErrorEmptyRow is True. Only visible text box, combo
    ''' box and check box columns are written, with IsEncircle set and ',' as delimiter; hidden rows
    ''' and the add row are skipped, and a completion message reports the row count.
    ''' </summary>
    Public Function ExportToCsv(ByVal isErrorEmptyRow As Boolean, ByVal getFileName As Func(Of String)) As Boolean

        If ExportErrorEmptyRow(isErrorEmptyRow) = False Then Return False

        Dim filePath As String = getFileName.Invoke
        If filePath Is Nothing Then Return False

        Using csvWriter As New IO.ExportCsvWriter
            csvWriter.Open(filePath, False)
            Dim exportCount As Integer = 0

            csvWriter.IsEncircle = True
            csvWriter.Delimiter = ","
            If _isExportHeader Then
                For c As Integer = 0 To Me.ColumnCount - 1
                    If Me.Columns(c).Visible = False Then Continue For
                    If Not TypeOf (Me.Columns(c)) Is DataGridViewTextBoxColumn _
                        AndAlso Not TypeOf (Me.Columns(c)) Is DataGridViewComboBoxColumn _
                        AndAlso Not TypeOf (Me.Columns(c)) Is DataGridViewCheckBoxColumn _
                        Then Continue For
                    csvWriter.WriteFieldAppend(Me.Columns(c).HeaderText)
                Next
                csvWriter.WriteFieldEnd()
            End If
            For r As Integer = 0 To Me.Rows.Count - 1
                Dim row As DataGridViewRow = Me.Rows(r)
                If row.IsNewRow Then Continue For
                If row.Visible = False Then Continue For

                For c As Integer = 0 To Me.ColumnCount - 1
                    Dim clm As System.Windows.Forms.DataGridViewColumn = Me.Columns(c)
                    If clm.Visible = False Then Continue For
                    If Not TypeOf (clm) Is DataGridViewTextBoxColumn _
                        AndAlso Not TypeOf (clm) Is DataGridViewComboBoxColumn _
                        AndAlso Not TypeOf (clm) Is DataGridViewCheckBoxColumn _
                        Then Continue For

                    Dim val As String = ""
                    Dim objVal As Object = row.Cells(c).Value
                    ' Combo cells export their displayed text (FormattedValue) rather than the
                    ' stored value, check boxes export fixed Japanese ON/OFF labels, and other
                    ' columns their value as text; Nothing becomes an empty field.
                    If objVal Is Nothing = False AndAlso TypeOf (clm) Is DataGridViewComboBoxColumn Then
                        val = Convert.ToString(row.Cells(c).FormattedValue)
                    ElseIf TypeOf (clm) Is DataGridViewCheckBoxColumn Then
                        val = "チェックＯＦＦ"
                        Dim isChecked As Boolean = False
                        If objVal Is Nothing = False Then
                            ' A value whose text does not parse as a Boolean, such as an Integer 1
                            ' giving "1", is written with the OFF label.
                            If Boolean.TryParse(objVal.ToString, isChecked) Then
                                If isChecked Then
                                    val = "チェックＯＮ"
                                Else
                                    val = "チェックＯＦＦ"
                                End If
                            End If
                        End If
                    ElseIf objVal Is Nothing = False Then
                        val = Convert.ToString(objVal)
                    End If
                    csvWriter.WriteFieldAppend(val)
                Next
                csvWriter.WriteFieldEnd()
                exportCount += 1
            Next

            ' The count uses a thousands separator, so 1234 rows are reported as "1,234".
            MessageBoxExBase.ShowInformation(Core.EnumType.MsgEnumInformation.ExcuteComp, String.Format("出力件数：{0}件", exportCount.ToString("#,##0")))
        End Using

        Return True

    End Function

    ''' <summary>
    ''' Fails with an error message when isErrorEmptyRow is True and there are no data rows, the add
    ''' row not counting as one. Example: AllowUserToAddRows with Rows.Count 1 fails.
    ''' </summary>
    Private Function ExportErrorEmptyRow(ByVal isErrorEmptyRow As Boolean) As Boolean
        Dim allowRow As Integer = 0
        If Me.AllowUserToAddRows Then allowRow = 1
        If isErrorEmptyRow AndAlso Me.Rows.Count <= allowRow Then
            MessageBoxExBase.ShowError("出力対象のデータ(行)が存在しません。")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Prepares the shared dialog. A path stored earlier under GetSaveExportFilePathKey in the
    ''' form's ControlValueManagementPath XML file supplies folder and name; otherwise initDir and
    ''' ViewItemName are used, with a fixed Japanese name when ViewItemName is empty. After OK the
    ''' chosen path is written back under the same key; on cancel Nothing is returned.
    ''' </summary>
    Private Function ShowSaveDialog(ByVal exportType As GridDataExportTypeList, ByVal initDir As String) As String

        Dim diag As SaveFileDialog = _exportFileDialog.MySaveFileDialog
        diag.Title = "データ保存先を指定してください"
        Dim iniPath As String = Nothing
        If System.IO.File.Exists(Me.MyForm.SharedInfo.ControlValueManagementPath) Then
            iniPath = Utility.SharedIO.SimpleXmlDocumentRead(Me.MyForm.SharedInfo.ControlValueManagementPath, Me.GetSaveExportFilePathKey, Nothing)
        End If
        If iniPath Is Nothing Then
            ' Errors from setting the directory are swallowed so an unusable path still opens the
            ' dialog.
            Try
                If initDir <> "" Then
                    diag.InitialDirectory = initDir
                End If
            Catch ex As Exception
            End Try
            diag.FileName = Me.ViewItemName
            If diag.FileName = "" Then diag.FileName = "明細出力データ"
        Else
            ' Same here for a stored path that cannot be split into folder and name.
            Try
                diag.InitialDirectory = System.IO.Path.GetDirectoryName(iniPath)
                diag.FileName = System.IO.Path.GetFileName(iniPath)
            Catch ex As Exception
            End Try
        End If

        Select Case exportType
            Case Is = GridDataExportTypeList.Csv
                diag.DefaultExt = "csv"
                diag.Filter = "ＣＳＶファイル|*.csv"
            Case Is = GridDataExportTypeList.Xls
                diag.DefaultExt = "xls"
                diag.Filter = "エクセルファイル|*.xls"
        End Select

        If diag.ShowDialog <> DialogResult.OK Then Return Nothing

        Utility.SharedIO.SimpleXmlDocumentWrite(Me.MyForm.SharedInfo.ControlValueManagementPath, Me.GetSaveExportFilePathKey, diag.FileName, True, True)
        Return diag.FileName

    End Function

    ''' <summary>
    ''' The key is "&lt;form name&gt;.&lt;grid name&gt;.DataExport", e.g.
    ''' "OrderForm.Grid1.DataExport", so each grid on each form remembers its own export path.
    ''' </summary>
    Private Function GetSaveExportFilePathKey() As String
        Return String.Format("{0}.{1}.DataExport", MyForm.Name, Me.Name)
    End Function

#End Region

#Region " Override "

    ''' <summary>
    ''' These Protected Friend raisers let column classes in the same assembly raise the grid's
    ''' search events.
    ''' </summary>
    Protected Friend Sub OnColumnControlSearching(ByVal e As ColumnControlSearchingEventArgs)
        RaiseEvent ColumnControlSearching(Me, e)
    End Sub

    Protected Friend Sub OnColumnControlSearched(ByVal e As ColumnControlSearchedEventArgs)
        RaiseEvent ColumnControlSearched(Me, e)
    End Sub

    Protected Friend Sub OnColumnUserControlSearch(ByVal e As ColumnUserControlSearchEventArgs)
        RaiseEvent ColumnUserControlSearch(Me, e)
    End Sub

    ''' <summary>
    ''' Lets code in the assembly trigger DefaultValuesNeeded handlers for any existing row index.
    ''' </summary>
    Protected Friend Sub OnDefaultValuesNeededForce(ByVal rowIndex As Integer)
        Me.OnDefaultValuesNeeded(New DataGridViewRowEventArgs(Me.Rows(rowIndex)))
    End Sub

    ''' <summary>
    ''' Removes every visible, non-new row in which all columns implementing IDeleteEmptyRows report
    ''' their value empty. Only those columns are consulted, so with none of them every visible data
    ''' row counts as empty. Flags are gathered first and rows removed bottom-up so indexes stay
    ''' valid.
    ''' </summary>
    Public Sub ExcuteDeleteEmptyRows()
        If Me.DeleteEmptyRows = DeleteEmptyRowsType.None Then Exit Sub
        If Me.RowCount = 0 Then Exit Sub
        ' Nothing to do when only the add row exists.
        If Me.RowCount = 1 AndAlso Me.Rows(0).IsNewRow Then Exit Sub

        Dim deleteFlags As New List(Of Boolean)
        For r As Integer = 0 To Me.RowCount - 1
            deleteFlags.Add(False)
            If Me.Rows(r).IsNewRow Then Continue For
            If Me.Rows(r).Visible = False Then Continue For

            deleteFlags(r) = True
            For c As Integer = 0 To Me.ColumnCount - 1
                If Not TypeOf (Me.Columns(c)) Is Intfs.IDeleteEmptyRows Then Continue For
                Dim emptyColumn As Intfs.IDeleteEmptyRows = DirectCast(Me.Columns(c), Intfs.IDeleteEmptyRows)
                If emptyColumn.IsEmptyValue(Me.Item(c, r).Value) = False Then
                    deleteFlags(r) = False
                End If
            Next
        Next

        For r As Integer = deleteFlags.Count - 1 To 0 Step -1
            If deleteFlags(r) Then
                Me.Rows.RemoveAt(r)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes the snapshot UserModified compares against. The old snapshot is dropped first, so a
    ''' disabled, hidden or read-only grid, or one without tracked columns, ends with an empty
    ''' snapshot.
    ''' </summary>
    Public Sub UserModifiedReset() Implements Intfs.IUserModified.UserModifiedReset
        _modifiedValue = New List(Of Dictionary(Of String, Object))

        If Me.Enabled = False Then Exit Sub
        If Me.Visible = False Then Exit Sub
        If Me.ReadOnly Then Exit Sub

        Dim targetCellList As List(Of String) = Me.GetModifiedTargetColumn()
        If targetCellList.Count = 0 Then Exit Sub

        For r As Integer = 0 To Me.Rows.Count - 1
            If Me.Rows(r).IsNewRow Then Continue For

            Dim d As New Dictionary(Of String, Object)
            For Each colName As String In targetCellList
                d.Add(colName, Me.Item(colName, r).Value)
            Next
            _modifiedValue.Add(d)
        Next
    End Sub

    ''' <summary>
    ''' Lets code in the assembly raise CellUserEditError for a cell.
    ''' </summary>
    Protected Friend Sub OnCellUserEditError(ByVal e As CellUserEditErrorEventArgs)
        RaiseEvent CellUserEditError(Me, e)
    End Sub

#End Region

#Region " Declaration (Private) "

#Region " Declaration -> Private "

    ''' <summary>
    ''' Row and column of the cell whose edit last began, set in OnCellBeginEdit; ProcessDialogKey
    ''' uses the row to see whether the edit is on the add row.
    ''' </summary>
    Private _editRowIndex As Integer = 0
    Private _editColIndex As Integer = 0

    ''' <summary>
    ''' Last KeyDown key of the text and combo editors, stored because the KeyPress handlers see
    ''' only a character but must compare a key with the form's search key.
    ''' </summary>
    Private _editTextKeyDownChar As Keys = Keys.A
    Private _editComboKeyDownChar As Keys = Keys.A

#End Region

#End Region

#Region " Function (Private) "

#Region " Function -> Private Common "

    ''' <summary>
    ''' Signature of IndexInc and IndexDec: step val by one and return False when it wrapped past
    ''' the bound.
    ''' </summary>
    Private Delegate Function CellCounter(ByRef val As Integer, ByVal max As Integer) As Boolean

    ''' <summary>
    ''' Forward search used by SelectNextCell for the Enter modes.
    ''' </summary>
    Private Function MySelectNextCell(ByVal colStart As Integer, ByVal rowStart As Integer, ByVal move As CellMoveModeType) As Boolean
        Return MySelectMoveCell(colStart, rowStart, move, AddressOf IndexInc)
    End Function

    ''' <summary>
    ''' Backward search used by SelectBackCell, identical except that indexes step down.
    ''' </summary>
    Private Function MySelectBackCell(ByVal colStart As Integer, ByVal rowStart As Integer, ByVal move As CellMoveModeType) As Boolean
        Return MySelectMoveCell(colStart, rowStart, move, AddressOf IndexDec)
    End Function

    ''' <summary>
    ''' Walks from the start cell with counter until it finds an editable cell whose column is an
    ''' IInputGridColumn with CellTabStop, then makes it current. rMax holds the last column index
    ''' and cMax the last row index. Right modes step the column and step the row on wrap; Bottom
    ''' modes step the row first. Plain modes fail when both wrap, NextControl modes hand focus on,
    ''' More modes stop on returning to the start. The loops cap the search at ColumnCount ×
    ''' RowCount steps.
    ''' </summary>
    Private Function MySelectMoveCell(ByVal colStart As Integer, ByVal rowStart As Integer, ByVal move As CellMoveModeType, ByVal counter As CellCounter) As Boolean

        Dim c As Integer = colStart '移動列インデックス
        Dim rMax As Integer = Me.ColumnCount - 1
        Dim r As Integer = rowStart '移動行インデックス
        Dim cMax As Integer = Me.RowCount - 1
        Dim isSelect As Boolean = False

        For ic As Integer = 1 To Me.ColumnCount
            For ir As Integer = 1 To Me.RowCount

                Select Case move
                    ' Example for EnterRight in a 3-column, 2-row grid starting at (2, 0): c wraps
                    ' from 3 to 0 and r steps to 1, so (0, 1) is tried first.
                    Case Is = CellMoveModeType.EnterRight
                        '→方向のみEnter移動
                        If counter.Invoke(c, rMax) = False _
                            Then If counter.Invoke(r, cMax) = False _
                            Then Return False
                    Case Is = CellMoveModeType.EnterRightMore
                        '→方向のみEnter循環移動
                        If counter.Invoke(c, rMax) = False Then
                            counter.Invoke(r, cMax)
                            If c = colStart And r = rowStart Then
                                Return False
                            End If
                        End If
                    Case Is = CellMoveModeType.EnterRightNextControl
                        '→方向のみEnter移動優先で未入力セルがなければ、次コントロール移動
                        If counter.Invoke(c, rMax) = False _
                            Then If counter.Invoke(r, cMax) = False _
                            Then Return Me.FindForm.SelectNextControl(Me, True, True, True, True)
                    Case Is = CellMoveModeType.EnterBottom
                        '↓方向のみEnter移動
                        If counter.Invoke(r, cMax) = False _
                            Then Return False
                    ' EnterBottomMore only ever steps the row, so it stays in the start column and
                    ' gives up once it comes back to the start row.
                    Case Is = CellMoveModeType.EnterBottomMore
                        '↓方向のみEnter循環移動
                        counter.Invoke(r, cMax)
                        If c = colStart And r = rowStart Then
                            Return False
                        End If
                    Case Is = CellMoveModeType.EnterBottomNextControl
                        '↓方向のみEnter移動優先で未入力セルがなければ、次コントロール移動
                        If counter.Invoke(r, cMax) = False _
                            Then Return Me.FindForm.SelectNextControl(Me, True, True, True, True)
                    Case Is = CellMoveModeType.EnterBottomRight
                        '↓方向優先のEnter移動
                        If counter.Invoke(r, cMax) = False _
                            Then If counter.Invoke(c, rMax) = False _
                            Then Return False
                    Case Is = CellMoveModeType.EnterBottomRightMore
                        '↓方向優先のEnter循環移動
                        If counter.Invoke(r, cMax) = False Then
                            counter.Invoke(c, rMax)
                            If c = colStart And r = rowStart Then
                                Return False
                            End If
                        End If
                    Case Is = CellMoveModeType.EnterBottomRightNextControl
                        '↓方向優先のEnter移動優先で未入力セルがなければ、次コントロール移動
                        If counter.Invoke(r, cMax) = False _
                            Then If counter.Invoke(c, rMax) = False _
                            Then Return Me.FindForm.SelectNextControl(Me, True, True, True, True)
                End Select

                '限定カラムの場合初期化
                isSelect = False
                ' Columns that are not IInputGridColumn are never selected, because isSelect stays
                ' False for them.
                If TypeOf (Me.Columns(c)) Is Intfs.IInputGridColumn Then
                    isSelect = DirectCast(Me.Columns(c), Intfs.IInputGridColumn).CellTabStop
                End If

                If IsCellEdit(c, r) And isSelect Then
                    ' Any exception from setting CurrentCell ends the search with False.
                    Try
                        Me.CurrentCell = Me.Item(c, r)
                    Catch ex As Exception
                        Return False
                    End Try
                    Return True
                End If

            Next
        Next

        Return False

    End Function

    ''' <summary>
    ''' Example with max 2: val 1 becomes 2 and returns True; val 2 becomes 3, wraps to 0 and
    ''' returns False.
    ''' </summary>
    Private Function IndexInc(ByRef val As Integer, ByVal max As Integer) As Boolean
        val += 1
        If val > max Then
            val = 0
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Example with max 2: val 0 becomes -1, wraps to 2 and returns False.
    ''' </summary>
    Private Function IndexDec(ByRef val As Integer, ByVal max As Integer) As Boolean
        val -= 1
        If val < 0 Then
            val = max
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Casts the host form; a grid whose form is not a FormExBase makes every caller fail at this
    ''' cast.
    ''' </summary>
    Private Function MyForm() As FormExBase
        Return CType(Me.FindForm, FormExBase)
    End Function
    ''' <summary>
    ''' Removes the cell's dictionary entry and blanks its ErrorText.
    ''' </summary>
    Private Sub ClearCellErrorItem(ByVal cell As DataGridViewCell)
        If _cellErrorInfoList.ContainsKey(cell) Then
            _cellErrorInfoList.Remove(cell)
        End If
        cell.ErrorText = ""
    End Sub
    ''' <summary>
    ''' Removes the row's dictionary entry and blanks its ErrorText.
    ''' </summary>
    Private Sub ClearRowErrorItem(ByVal row As DataGridViewRow)
        If _rowErrorInfoList.ContainsKey(row) Then
            _rowErrorInfoList.Remove(row)
        End If
        row.ErrorText = ""
    End Sub
    ''' <summary>
    ''' Replaces all three error stores with new, empty ones and blanks the grid's error-provider
    ''' message plus the ErrorText of every non-new row and of its cells.
    ''' </summary>
    Private Sub ClearAllErrorItem()
        _cellErrorInfoList = New Dictionary(Of DataGridViewCell, Core.Errors.InputErrorInfo)
        _rowErrorInfoList = New Dictionary(Of DataGridViewRow, Core.Errors.InputErrorInfo)
        _gridErrorInfo = New Core.Errors.InputErrorInfo
        Me.MyForm.MyErrProvider.SetError(Me, "")

        For row As Integer = 0 To Me.RowCount - 1
            If Me.Rows(row).IsNewRow Then Continue For
            Me.Rows(row).ErrorText = ""
            For col As Integer = 0 To Me.Columns.Count - 1
                Me.Item(col, row).ErrorText = ""
            Next
        Next
    End Sub

    ''' <summary>
    ''' Attached by the DataSource setter to the BindingSource's DataSourceChanged, so swapping the
    ''' BindingSource's own source re-links columns and reselects the top cell just as
    ''' OnDataSourceChanged does for the grid.
    ''' </summary>
    Private Sub BindingSourceDataSourceChanged(sender As Object, e As EventArgs)
        '結合リストを再処理する
        Me.ExcuteCellLinkTextToComboRefresh()
        '編集可能セルを先頭から選択する
        Me.SelectTopCell()
    End Sub

    ''' <summary>
    ''' Enter counts only without Ctrl or Alt; Shift is allowed and read by the callers to move
    ''' backwards.
    ''' </summary>
    Private Function IsMustEnterKeyProcess(ByVal keyCode As Integer) As Boolean
        If My.Computer.Keyboard.CtrlKeyDown OrElse My.Computer.Keyboard.AltKeyDown Then Return False
        If keyCode <> Keys.Enter Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Tab counts only when StandardTab is False, IsAutomaticTabKey is True and neither Ctrl nor
    ''' Alt is held.
    ''' </summary>
    Private Function IsMustTabKeyProcess(ByVal keyCode As Integer) As Boolean
        If Me.StandardTab Then Return False
        If _isAutomaticTabKey = False Then Return False
        If My.Computer.Keyboard.CtrlKeyDown OrElse My.Computer.Keyboard.AltKeyDown Then Return False
        If keyCode <> Keys.Tab Then Return False

        Return True
    End Function

    '反応チェック
    Private Function IsMustControlSearch(ByVal iSearch As Intfs.IControlSearch, ByVal keyDownChar As Keys) As Boolean
        ' The search fires only if the column's mode is not None, the Ctrl, Alt and Shift states
        ' each equal the form's configured flags, and the key equals ControlSearchKey; e.g. with
        ' only ControlSearchUseCtrlKey True, Ctrl+key triggers but Ctrl+Shift+key does not.
        If iSearch.ControlSearchMode = EnumType.ControlSearchModeList.None Then Return False
        Dim frm As FormExBase = Me.MyForm
        If My.Computer.Keyboard.CtrlKeyDown <> frm.ControlSearchUseCtrlKey Then Return False
        If My.Computer.Keyboard.AltKeyDown <> frm.ControlSearchUseAltKey Then Return False
        If My.Computer.Keyboard.ShiftKeyDown <> frm.ControlSearchUseShiftKey Then Return False
        If keyDownChar <> frm.ControlSearchKey Then Return False
        Return True
    End Function

#Region " Function -> Private UserModifiedValue "
    ''' <summary>
    ''' Tracked columns are the visible, non-read-only extended text, combo and check box columns;
    ''' the list is rebuilt from the current column states on every call.
    ''' </summary>
    Private Function GetModifiedTargetColumn() As List(Of String)
        Dim reList As New List(Of String)
        For i As Integer = 0 To Me.Columns.Count - 1
            Dim clm As System.Windows.Forms.DataGridViewColumn = Me.Columns(i)
            If clm.ReadOnly Then Continue For
            If clm.Visible = False Then Continue For
            If Not TypeOf (clm) Is DataGridViewColumn.DataGridViewTextBoxColumnExBase Then
                If TypeOf (clm) Is DataGridViewColumn.DataGridViewComboBoxColumnExBase Then
                ElseIf TypeOf (clm) Is DataGridViewColumn.DataGridViewCheckBoxColumnExBase Then
                Else
                    Continue For
                End If
            End If

            reList.Add(clm.Name)
        Next
        Return reList
    End Function

    ''' <summary>
    ''' Skips the event when the grid is empty or has no current cell.
    ''' </summary>
    Private Sub RaiseUserRowSelectEvent(ByVal row As Integer)
        If Me.Rows.Count >= 1 AndAlso Me.CurrentCell Is Nothing = False Then
            Dim rowSelectArgs As New UserRowSelectEventArgs(Me.Rows(row))
            RaiseEvent UserRowSelect(Me, rowSelectArgs)
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when the message is enabled and the user answers No.
    ''' </summary>
    Private Function RowDeleteMsg() As Boolean
        If _isRowDeleteMsg Then
            If MessageBoxExBase.ShowQues("指定された行を削除してもよろしいですか？", _isRowDeleteMsgBtnYes = False) = Windows.Forms.DialogResult.No Then Return False
        End If
        Return True
    End Function

#End Region

#End Region

#End Region

#Region " Override "

    ''' <summary>
    ''' Handles Enter and Tab, per IsMustEnterKeyProcess and IsMustTabKeyProcess, when the grid has
    ''' rows and RunErrorCheck is not NoCheck. An empty editor on the add row ends the edit and
    ''' moves back with Shift or leaves the grid if IsNewRowNextControl. Otherwise the edit is
    ''' committed, the cell checked under AllCheck, and on success the current cell moves. Other
    ''' keys go to the base; the Finally restores the default cursor if none is set.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try

            If Me.RowCount > 0 Then
                If _runErrorCheck <> EnumType.ControlErrorCheckMode.NoCheck Then
                    If IsMustEnterKeyProcess(CInt(keyData) And Keys.KeyCode) _
                    OrElse IsMustTabKeyProcess(CInt(keyData) And Keys.KeyCode) Then
                        ' An empty editor text on the add row is treated as nothing entered, so no
                        ' cell check runs and the key is consumed.
                        If Me.Rows(_editRowIndex).IsNewRow AndAlso Me.EditingControl IsNot Nothing AndAlso EditingControl.Text = "" Then

                            If Core.Utility.SharedKeyboard.ShiftKeyDown() Then
                                'shift+key == backward
                                Try
                                    Me.EndEdit()
                                Catch ex As InvalidOperationException
                                End Try
                                Me.SelectBackCell()
                            ElseIf Me.IsNewRowNextControl Then
                                Try
                                    Me.EndEdit()
                                Catch ex As InvalidOperationException
                                End Try
                                Try
                                    Me.FindForm.SelectNextControl(Me, True, True, True, True)
                                Catch ex As InvalidOperationException
                                End Try
                            End If

                            Return True
                        End If

                        ' For an editable combo, the value of the selected item whose text matches
                        ' the typed text, or else the typed text, is taken before EndEdit, so
                        ' MyErrorCheckForComboBox can compare it with the committed value. A
                        ' difference means the text did not match a list item.
                        Dim iValue As Object = Me.CurrentCell.Value
                        If Me.EditingControl IsNot Nothing AndAlso TypeOf (Me.EditingControl) Is ComboBox Then
                            Dim cmb As ComboBox = DirectCast(Me.EditingControl, ComboBox)
                            If cmb.DropDownStyle <> ComboBoxStyle.DropDownList Then
                                iValue = cmb.Text
                                If cmb.SelectedIndex >= 0 AndAlso cmb.SelectedValue IsNot Nothing AndAlso cmb.GetItemText(cmb.SelectedItem) = cmb.Text Then iValue = cmb.SelectedValue
                            End If
                        End If

                        ' If EndEdit throws InvalidOperationException the key is consumed and the
                        ' current cell stays.
                        Try
                            Me.EndEdit()
                        Catch ex As System.InvalidOperationException
                            Return True
                        End Try

                        If _runErrorCheck = EnumType.ControlErrorCheckMode.AllCheck Then

                            ' Passes the value captured before the commit so
                            ' MyErrorCheckForComboBox can detect typed text that matched no item;
                            ' isUserInput True enables the unique-input test.
                            If Me.ErrorCheckCell(Me.CurrentCellAddress.X, Me.CurrentCellAddress.Y, iValue, True) = False Then

                                Dim args As New CellUserEditErrorEventArgs(Me.CurrentCell)
                                RaiseEvent CellUserEditError(Me, args)
                                Return True

                            End If

                        End If

                        ' Shift reverses the direction of the move after a successful check.
                        If Core.Utility.SharedKeyboard.ShiftKeyDown() Then
                            Me.SelectBackCell()
                        Else
                            Me.SelectNextCell()
                        End If

                        Return True
                    End If
                End If
            End If

            Return MyBase.ProcessDialogKey(keyData)

        Finally

            If System.Windows.Forms.Cursor.Current Is Nothing Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End Try
    End Function

    ''' <summary>
    ''' Handles Enter and Tab that reach the grid itself. Enter first raises UserRowSelect for the
    ''' current row. Past MaxEditRows the key leaves the grid, or moves back with Shift; Enter on an
    ''' editable extended text or combo cell starts editing when IsBeginEditKeyPressEnter; otherwise
    ''' the current cell moves, without running the cell check.
    ''' </summary>
    Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean

        'If Binding Use Then Row Select
        If IsMustEnterKeyProcess(CInt(e.KeyCode)) Then
            If Me.CurrentRow Is Nothing = False Then
                RaiseUserRowSelectEvent(Me.CurrentRow.Index)
            End If
        End If

        If IsMustEnterKeyProcess(CInt(e.KeyCode)) OrElse IsMustTabKeyProcess(CInt(e.KeyCode)) Then
            ' Nothing for an Integer is 0, so this applies only when MaxEditRows is set. Example
            ' with MaxEditRows 3: on row index 2, 3 > 3 is False and the move proceeds; on row
            ' index 3, 4 > 3 and the key leaves the grid.
            If Me.CurrentCellAddress.Y + 1 > Me.MaxEditRows And Me.MaxEditRows <> Nothing Then
                If Core.Utility.SharedKeyboard.ShiftKeyDown() Then
                    Me.SelectBackCell()
                ElseIf Me.IsNewRowNextControl Then
                    Try
                        Me.FindForm.SelectNextControl(Me, True, True, True, True)
                    Catch ex As InvalidOperationException
                    End Try

                End If
                Return True
            End If

            ' Keys.Return has the same value as Keys.Enter; Tab never starts editing here.
            If e.KeyCode = Keys.Return Then
                If _isBeginEditKeyPressEnter Then
                    If Me.IsCellEdit Then
                        If TypeOf (Me.Columns(Me.CurrentCellAddress.X)) Is Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase _
                            OrElse TypeOf (Me.Columns(Me.CurrentCellAddress.X)) Is Core.Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase Then
                            MyBase.BeginEdit(True)
                            Return True
                        End If
                    End If
                End If
            End If

            If Core.Utility.SharedKeyboard.ShiftKeyDown() Then
                Me.SelectBackCell()
            Else
                Me.SelectNextCell()
            End If

            Return True
        End If

        Return MyBase.ProcessDataGridViewKey(e)
    End Function

    ''' <summary>
    ''' Records the edit position, then cancels editing in the last row once the MaxEditRows limit
    ''' is reached. Extended text columns get their MaxInputLength set and the begin-edit auto
    ''' format applied; extended combo columns backed by a BindingSource have its Position reset to
    ''' 0. The base event is raised only when editing is not cancelled.
    ''' </summary>
    Protected Overrides Sub OnCellBeginEdit(ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs)
        _editRowIndex = e.RowIndex
        _editColIndex = e.ColumnIndex

        If Me.MaxEditRows >= 1 AndAlso Me.RowCount >= Me.MaxEditRows + 1 AndAlso e.RowIndex >= Me.RowCount - 1 Then
            e.Cancel = True
        Else

            If TypeOf (Me.Columns(e.ColumnIndex)) Is DataGridViewColumn.DataGridViewTextBoxColumnExBase Then
                Dim txt As DataGridViewColumn.DataGridViewTextBoxColumnExBase = DirectCast(Me.Columns(e.ColumnIndex), DataGridViewColumn.DataGridViewTextBoxColumnExBase)
                SetMaxLengthBeginEdit(txt, e.ColumnIndex, e.RowIndex)
                AutoFormatEnter(txt, e.ColumnIndex, e.RowIndex)
            ElseIf TypeOf (Me.Columns(e.ColumnIndex)) Is DataGridViewColumn.DataGridViewComboBoxColumnExBase Then
                Dim comboColumn As DataGridViewColumn.DataGridViewComboBoxColumnExBase = DirectCast(Me.Columns(e.ColumnIndex), DataGridViewColumn.DataGridViewComboBoxColumnExBase)
                If TypeOf (comboColumn.DataSource) Is BindingSource Then
                    Dim bind As BindingSource = DirectCast(comboColumn.DataSource, BindingSource)
                    bind.Position = 0
                End If
            End If

            MyBase.OnCellBeginEdit(e)

        End If

    End Sub

    ''' <summary>
    ''' For a non-empty extended text cell: Numeric columns get their limit raised again, text
    ''' longer than MaxInputLength in bytes is cut when IsMaxLengthSJis, the leave auto format runs
    ''' and the combo link is applied, all before the base CellEndEdit so handlers see the final
    ''' value. A dirty current row then makes the form validate.
    ''' </summary>
    Protected Overrides Sub OnCellEndEdit(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If TypeOf (Me.Columns(e.ColumnIndex)) Is DataGridViewColumn.DataGridViewTextBoxColumnExBase Then
            If Me.Item(e.ColumnIndex, e.RowIndex).Value Is Nothing Then
                MyBase.OnCellEndEdit(e)
            Else
                Dim txt As DataGridViewColumn.DataGridViewTextBoxColumnExBase = DirectCast(Me.Columns(e.ColumnIndex), DataGridViewColumn.DataGridViewTextBoxColumnExBase)
                ' Me(col, row) is the ItemStr default property, so the value is read as text with
                ' Nothing as "".
                Dim objOrg As String = Me(e.ColumnIndex, e.RowIndex)
                ' For Numeric columns this raises the limit to 32767 before the byte check below,
                ' so their values are not cut.
                SetMaxLengthEndEdit(txt, e.ColumnIndex, e.RowIndex)
                If txt.IsMaxLengthSJis Then
                    If Utility.SharedString.GetByteCount(objOrg) > txt.MaxInputLength Then
                        Me.Item(e.ColumnIndex, e.RowIndex).Value = Utility.SharedString.ByteSubString(objOrg, txt.MaxInputLength)
                    End If
                End If
                AutoFormatLeave(txt, e.ColumnIndex, e.RowIndex)
                Me.ExcuteCellLinkTextToCombo(e.ColumnIndex, e.RowIndex)
                MyBase.OnCellEndEdit(e)
            End If
        Else
            MyBase.OnCellEndEdit(e)
        End If

        If Me.IsCurrentRowDirty Then
            Me.FindForm.Validate()
        End If

    End Sub

    ''' <summary>
    ''' Wires handlers on the editing control. Each handler is removed before being added because
    ''' the grid reuses its editing controls, and repeated AddHandler calls would make a handler run
    ''' several times.
    ''' </summary>
    Protected Overrides Sub OnEditingControlShowing(ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)

        If TypeOf (e.Control) Is DataGridViewTextBoxEditingControl Then
            Dim txt As DataGridViewTextBoxEditingControl = DirectCast(e.Control, DataGridViewTextBoxEditingControl)
            RemoveHandler txt.KeyDown, AddressOf EditingControlKeyDownForTextBox
            AddHandler txt.KeyDown, AddressOf EditingControlKeyDownForTextBox
            RemoveHandler txt.KeyPress, AddressOf EditingControlKeyPressForTextBox
            AddHandler txt.KeyPress, AddressOf EditingControlKeyPressForTextBox
            RemoveHandler txt.TextChanged, AddressOf EditingControlTextChangedForTextBox
            AddHandler txt.TextChanged, AddressOf EditingControlTextChangedForTextBox

            If TypeOf (Me.Columns(Me.CurrentCellAddress.X)) Is DataGridViewColumn.DataGridViewTextBoxColumnExBase Then
                ' The editor takes the IME mode of the extended column.
                txt.ImeMode = DirectCast(Me.Columns(Me.CurrentCellAddress.X), DataGridViewColumn.DataGridViewTextBoxColumnExBase).ImeMode
            End If

        ElseIf TypeOf (e.Control) Is DataGridViewComboBoxEditingControl Then
            If TypeOf (Me.Columns(Me.CurrentCellAddress.X)) Is DataGridViewColumn.DataGridViewComboBoxColumnExBase Then
                Dim comboCol As DataGridViewColumn.DataGridViewComboBoxColumnExBase = DirectCast(Me.Columns(Me.CurrentCellAddress.X), DataGridViewColumn.DataGridViewComboBoxColumnExBase)
                Dim cmb As DataGridViewComboBoxEditingControl = DirectCast(e.Control, DataGridViewComboBoxEditingControl)

                ' Copies DropDownStyle from the column so combos can accept typed text.
                ' Multi-column combos switch to owner drawing, and the column's DropDownWidth
                ' becomes the sum of the four DisplayWidth values, e.g. 80 + 120 + 0 + 0 = 200.
                cmb.DropDownStyle = comboCol.DropDownStyle
                cmb.DrawMode = DrawMode.Normal

                If comboCol.IsMultiColumn Then
                    cmb.DrawMode = DrawMode.OwnerDrawFixed
                    Dim dropWidth As Integer = 0
                    For Each cmcs As ComboMultiColumnSetting In GetMultiColumnSettingList(comboCol)
                        dropWidth += cmcs.DisplayWidth
                    Next
                    comboCol.DropDownWidth = dropWidth
                End If

                If _isResetComboSelectIndex AndAlso Me.CurrentCell IsNot Nothing AndAlso Me.CurrentCell.Value Is Nothing Then
                    cmb.SelectedIndex = -1
                End If

                RemoveHandler cmb.DrawItem, AddressOf EditingControlDrawItemForComboBox
                AddHandler cmb.DrawItem, AddressOf EditingControlDrawItemForComboBox
                RemoveHandler cmb.KeyDown, AddressOf EditingControlKeyDownForComboBox
                AddHandler cmb.KeyDown, AddressOf EditingControlKeyDownForComboBox
                RemoveHandler cmb.KeyPress, AddressOf EditingControlKeyPressForComboBox
                AddHandler cmb.KeyPress, AddressOf EditingControlKeyPressForComboBox

                ' Typed-text combos must have AutoComplete off, otherwise an exception naming the
                ' column is thrown; they also get the handler that selects an item whose text
                ' matches exactly.
                If comboCol.DropDownStyle <> ComboBoxStyle.DropDownList Then
                    If comboCol.AutoComplete Then
                        Dim sb As New System.Text.StringBuilder
                        sb.Append("DropDownList以外が選択されたコンボボックス形式の列には、AutoComplete=Falseを指定してください。").AppendLine()
                        sb.Append("列名(物理)：" & comboCol.Name).AppendLine()
                        sb.Append("列名(論理)：" & comboCol.HeaderText)
                        Throw New Exception(sb.ToString)
                    End If
                    RemoveHandler cmb.TextChanged, AddressOf EditingControlTextChangedForComboBox
                    AddHandler cmb.TextChanged, AddressOf EditingControlTextChangedForComboBox
                End If
            End If
        End If

        MyBase.OnEditingControlShowing(e)
    End Sub

    ''' <summary>
    ''' Opens the editor as soon as a cell becomes current, but only when CellEnterForceNoEdit is
    ''' False, the grid is the form's active control (compared by Name) and the cell is editable.
    ''' Text cells also need IsBeginEditOnEnter; combo cells always begin editing and drop down when
    ''' IsEnterComboDropDown.
    ''' </summary>
    Protected Overrides Sub OnCellEnter(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If _cellEnterForceNoEdit = False _
            AndAlso Me.FindForm.ActiveControl IsNot Nothing _
            AndAlso Me.FindForm.ActiveControl.Name = Me.Name _
            AndAlso IsCellEdit(e.ColumnIndex, e.RowIndex) Then

            If TypeOf (Me.Columns(e.ColumnIndex)) Is DataGridViewTextBoxColumn AndAlso _isBeginEditOnEnter Then
                MyBase.BeginEdit(True)
            ElseIf TypeOf (Me.Columns(e.ColumnIndex)) Is DataGridViewComboBoxColumn Then
                MyBase.BeginEdit(True)
                If Me.EditingControl Is Nothing = False And TypeOf (Me.EditingControl) Is DataGridViewComboBoxEditingControl AndAlso Me.IsEnterComboDropDown Then
                    Dim cmb As DataGridViewComboBoxEditingControl = DirectCast(Me.EditingControl, DataGridViewComboBoxEditingControl)
                    cmb.DroppedDown = True
                End If
            End If

        End If
        MyBase.OnCellEnter(e)
    End Sub

    ''' <summary>
    ''' Data errors in extended combo columns, such as a value absent from the list, clear the cell
    ''' to Nothing and rerun only the built-in combo check instead of reaching the base handling;
    ''' other data errors go to the base.
    ''' </summary>
    Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 _
            AndAlso TypeOf (Me.Columns(e.ColumnIndex)) Is DataGridViewColumn.DataGridViewComboBoxColumnExBase Then
            Dim cell As DataGridViewCell = Me.Item(e.ColumnIndex, e.RowIndex)
            cell.Value = Nothing
            e.Cancel = False
            ' On the cleared cell this can record a must-select error when the column requires a
            ' value.
            MyErrorCheckCell(e.ColumnIndex, e.RowIndex, cell.Value, False)
            Exit Sub
        End If
        MyBase.OnDataError(displayErrorDialogIfNoHandler, e)
    End Sub

    ''' <summary>
    ''' Remembers the key so the KeyPress handler can compare it with the search key.
    ''' </summary>
    Private Sub EditingControlKeyDownForTextBox(ByVal sender As Object, ByVal e As KeyEventArgs)
        _editTextKeyDownChar = e.KeyCode
    End Sub

    ''' <summary>
    ''' Per keystroke in an extended text editor: the search key ends editing and runs the column
    ''' search; MaxLengthSJisKeyPress may take over the key for the byte limit;
    ''' ErrorCheckKeyPressForTextBox swallows disallowed characters; otherwise MaxLengthAutoMove may
    ''' complete the cell and move on.
    ''' </summary>
    Private Sub EditingControlKeyPressForTextBox(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If TypeOf (Me.Columns(Me.CurrentCell.ColumnIndex)) Is DataGridViewColumn.DataGridViewTextBoxColumnExBase Then
            Dim col As DataGridViewColumn.DataGridViewTextBoxColumnExBase = DirectCast(Me.Columns(Me.CurrentCell.ColumnIndex), DataGridViewColumn.DataGridViewTextBoxColumnExBase)
            Dim txt As TextBox = DirectCast(sender, TextBox)

            '検索実行キーチェック
            If TypeOf (col) Is Intfs.IControlSearch Then
                Dim iSearch As Intfs.IControlSearch = DirectCast(col, Intfs.IControlSearch)
                If IsMustControlSearch(iSearch, _editTextKeyDownChar) Then
                    Me.EndEdit()
                    iSearch.ControlSearchExcute()
                    e.Handled = True
                    Exit Sub
                End If
            End If

            ' A True result from MaxLengthSJisKeyPress ends processing of this key here, before
            ' the character check.
            If Utility.SharedControl.MaxLengthSJisKeyPress(txt.Text, col.MaxInputLength, txt.SelectedText, e, col.IsMaxLengthSJis) Then
                Exit Sub
            End If
            If ErrorCheckKeyPressForTextBox(e, col) Then
                'Control Input Error!
                e.Handled = True
                Exit Sub
            End If

            MaxLengthAutoMove(col, txt, e)
        End If
    End Sub

    ''' <summary>
    ''' When the typed character makes the text exactly MaxInputLength bytes, counting a replaced
    ''' selection, the key is inserted by hand, editing ends, the cell is checked under AllCheck and
    ''' the next cell selected. Example: max 5, text "ABCD", no selection, key "E" gives 4 + 1 - 0 =
    ''' 5, so the cell completes; with "AB" selected the sum is 3 and nothing happens.
    ''' </summary>
    Private Sub MaxLengthAutoMove(ByVal col As DataGridViewColumn.DataGridViewTextBoxColumnExBase, ByVal txt As TextBox, ByVal e As KeyPressEventArgs)
        If Core.Utility.SharedControl.IsKeyPressSystemKey(e) Then Exit Sub
        If col.IsMaxLengthAutoMove = False Then Exit Sub

        If Core.Utility.SharedString.GetByteCount(txt.Text) + Core.Utility.SharedString.GetByteCount(e.KeyChar) - Core.Utility.SharedString.GetByteCount(txt.SelectedText) <> col.MaxInputLength Then Exit Sub

        ' Handled stops the editor from inserting the key a second time.
        e.Handled = True

        ' Without a selection the key goes in at the caret; with one, the selection is replaced.
        ' Example: text "ABCD", selection start 1 length 2, key "X" gives "A" + "X" + "D".
        If txt.SelectedText.Length = 0 Then
            txt.Text = txt.Text.Insert(txt.SelectionStart, e.KeyChar)
        Else
            Dim sb As New System.Text.StringBuilder
            If txt.SelectionStart > 0 Then
                sb.Append(txt.Text.Substring(0, txt.SelectionStart))
            End If
            sb.Append(e.KeyChar)
            If txt.SelectionStart + txt.SelectionLength < txt.TextLength Then
                sb.Append(txt.Text.Substring(txt.SelectionStart + txt.SelectionLength))
            End If
            txt.Text = sb.ToString
        End If

        Try
            Me.EndEdit()
        Catch ex As InvalidOperationException
        End Try

        If _runErrorCheck = EnumType.ControlErrorCheckMode.AllCheck Then

            ' A failed check leaves the cell current instead of moving on.
            If Me.ErrorCheckCell(Me.CurrentCellAddress.X, Me.CurrentCellAddress.Y, Me.CurrentCell.Value, True) = False Then Exit Sub

        End If

        Me.SelectNextCell()

    End Sub

    ''' <summary>
    ''' On each text change the byte limit is enforced first, then the auto-cast conversion.
    ''' </summary>
    Private Sub EditingControlTextChangedForTextBox(ByVal sender As Object, ByVal e As EventArgs)

        If TypeOf (Me.Columns(Me.CurrentCell.ColumnIndex)) Is DataGridViewColumn.DataGridViewTextBoxColumnExBase Then
            Dim col As DataGridViewColumn.DataGridViewTextBoxColumnExBase = DirectCast(Me.Columns(Me.CurrentCell.ColumnIndex), DataGridViewColumn.DataGridViewTextBoxColumnExBase)
            Dim txt As TextBox = DirectCast(sender, TextBox)

            MaxLengthTextChangedForTextBox(col, txt)

            AutoCastTextChangedForTextBox(col, txt)
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the typed character must be rejected; control keys always pass. Number and
    ''' date types need a character that SharedCheck.IsNumeric accepts; Numeric accepts 0-9, '-'
    ''' when IsNumericMinus and '.' when MaxNumericSyosu &gt; 0; the narrow-character types may
    ''' rewrite e.KeyChar to the converted character when IsAutoCast.
    ''' </summary>
    Private Function ErrorCheckKeyPressForTextBox(ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal col As DataGridViewColumn.DataGridViewTextBoxColumnExBase) As Boolean

        If col.ErrorCheckType = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.None Then Return False
        If Core.Utility.SharedControl.IsKeyPressSystemKey(e) Then Return False

        Dim iChr As String = e.KeyChar.ToString

        Select Case col.ErrorCheckType
            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Number
                If Core.Utility.SharedCheck.IsNumeric(iChr) = False Then
                    Return True
                End If

            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Numeric
                If System.Text.RegularExpressions.Regex.IsMatch(iChr, "^[0-9]$") = False Then
                    If col.IsNumericMinus AndAlso iChr = "-" Then
                        '-文字はOK
                    ElseIf col.MaxNumericSyosu > 0 AndAlso iChr = "." Then
                        '.文字はOK
                    Else
                        Return True
                    End If
                End If

            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.NarrowChar
                Dim narrowChr As String = iChr
                ' With IsAutoCast the key is converted to its narrow form, and a single-character
                ' form replaces the typed character; a longer one is left to the text change handler.
                If col.IsAutoCast Then
                    narrowChr = StrConv(iChr, vbNarrow)
                End If
                If Core.Utility.SharedCheck.IsNarrowChar(narrowChr) = False Then
                    Return True
                Else
                    If iChr <> narrowChr AndAlso narrowChr.Length = 1 Then
                        e.KeyChar = Char.Parse(narrowChr)
                    End If
                End If

            ' The Lower and Upper variants also convert case under IsAutoCast and then require the
            ' result to be both narrow and in the right case.
            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.LowerNarrowChar
                Dim narrowChr As String = iChr
                If col.IsAutoCast Then
                    narrowChr = StrConv(StrConv(iChr, vbNarrow), vbLowerCase)
                End If
                If Core.Utility.SharedCheck.IsNarrowChar(narrowChr) = False Or _
                    Core.Utility.SharedCheck.IsLowerChar(narrowChr) = False Then
                    Return True
                Else
                    If iChr <> narrowChr Then
                        e.KeyChar = Char.Parse(narrowChr)
                    End If
                End If

            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.UpperNarrowChar
                Dim narrowChr As String = iChr
                If col.IsAutoCast Then
                    narrowChr = StrConv(StrConv(iChr, vbNarrow), vbUpperCase)
                End If
                If Core.Utility.SharedCheck.IsNarrowChar(narrowChr) = False Or _
                    Core.Utility.SharedCheck.IsUpperChar(narrowChr) = False Then
                    Return True
                Else
                    If iChr <> narrowChr Then
                        e.KeyChar = Char.Parse(narrowChr)
                    End If
                End If

            Case DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.DateYYYYMMDD, _
                DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.DateYYYYMM, _
                DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.DateYYMMDD, _
                DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.DateMMDD

                If Core.Utility.SharedCheck.IsNumeric(iChr) = False Then
                    Return True
                End If

        End Select

        Return False

    End Function

    ''' <summary>
    ''' Cuts the editor text to MaxInputLength bytes when IsMaxLengthSJis and restores the caret,
    ''' clamped to MaxInputLength; returns True only when it cut.
    ''' </summary>
    Private Function MaxLengthTextChangedForTextBox(ByVal col As DataGridViewColumn.DataGridViewTextBoxColumnExBase, ByVal src As TextBox) As Boolean

        If col.IsMaxLengthSJis = False Then Return False

        If Utility.SharedString.GetByteCount(src.Text) > col.MaxInputLength Then
            Dim selStart As Integer = src.SelectionStart
            src.Text = Core.Utility.SharedString.ByteSubString(src.Text, col.MaxInputLength)
            If (0 <= selStart) And (selStart <= col.MaxInputLength) Then
                src.SelectionStart = selStart
            Else
                src.SelectionStart = col.MaxInputLength
            End If
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' With IsAutoCast the whole editor text is converted to narrow form, and to lower or upper
    ''' case where the type asks; Number and Numeric are left as they are. The text is reassigned
    ''' only when it changed, which stops the TextChanged this raises from repeating, and the caret
    ''' is restored, clamped to MaxInputLength.
    ''' </summary>
    Private Sub AutoCastTextChangedForTextBox(ByVal col As DataGridViewColumn.DataGridViewTextBoxColumnExBase, ByVal src As TextBox)
        If col.IsAutoCast = False Then Exit Sub

        Dim iChr As String = src.Text
        Select Case col.ErrorCheckType
            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Number

            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Numeric

            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.NarrowChar
                iChr = StrConv(iChr, vbNarrow)

            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.LowerNarrowChar
                iChr = StrConv(StrConv(iChr, vbNarrow), vbLowerCase)

            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.UpperNarrowChar
                iChr = StrConv(StrConv(iChr, vbNarrow), vbUpperCase)
        End Select

        If src.Text = iChr Then Exit Sub

        Dim st As Integer = src.SelectionStart
        src.Text = iChr
        If (0 <= st) And (st <= col.MaxInputLength) Then
            src.SelectionStart = st
        Else
            src.SelectionStart = col.MaxInputLength
        End If
    End Sub

    ''' <summary>
    ''' Remembers the key for the combo KeyPress handler's search-key comparison.
    ''' </summary>
    Private Sub EditingControlKeyDownForComboBox(ByVal sender As Object, ByVal e As KeyEventArgs)
        _editComboKeyDownChar = e.KeyCode
    End Sub

    ''' <summary>
    ''' Runs the column search on its key. An Enter character typed in the combo editor is forwarded
    ''' to ProcessDialogKey so combo edits get the same commit, check and move; Asc of that
    ''' character is 13, the value of Keys.Enter.
    ''' </summary>
    Private Sub EditingControlKeyPressForComboBox(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        '検索実行キーチェック
        If TypeOf (Me.Columns(CurrentCellAddress.X)) Is Intfs.IControlSearch Then
            Dim iSearch As Intfs.IControlSearch = DirectCast(Me.Columns(CurrentCellAddress.X), Intfs.IControlSearch)
            If IsMustControlSearch(iSearch, _editComboKeyDownChar) Then
                Me.EndEdit()
                iSearch.ControlSearchExcute()
                e.Handled = True
            End If
        End If

        If Me.IsMustEnterKeyProcess(Asc(e.KeyChar)) Then
            Me.ProcessDialogKey(Keys.Enter)
        End If

    End Sub

    ''' <summary>
    ''' For typed-text combos, when the text exactly matches an item that is not already selected,
    ''' selects that item and puts the caret back, since changing SelectedIndex moves it.
    ''' </summary>
    Private Sub EditingControlTextChangedForComboBox(ByVal sender As Object, ByVal e As EventArgs)
        Dim cmb As ComboBox = DirectCast(sender, ComboBox)
        If cmb.DropDownStyle = ComboBoxStyle.DropDownList Then
            Exit Sub
        End If

        Dim sIndex As Integer = cmb.FindStringExact(cmb.Text)

        If sIndex = -1 Then
            Exit Sub
        End If

        If cmb.SelectedIndex = sIndex Then Exit Sub

        Dim sCursor As Integer = cmb.SelectionStart

        cmb.SelectedIndex = sIndex

        cmb.SelectionStart = sCursor

    End Sub

    ''' <summary>
    ''' Owner-draws a multi-column item: each setting with a DisplayMember draws that property of
    ''' the item, read by reflection as a String, at its running offset, with a dotted gray
    ''' separator 3 pixels left of the next column's start; drawing stops at the first setting with
    ''' an empty DisplayMember. Example: widths 80 and 120 put the second text at x + 80 and the
    ''' separator at x + 77.
    ''' </summary>
    Private Sub EditingControlDrawItemForComboBox(ByVal sender As Object, ByVal e As DrawItemEventArgs)

        Dim cmbColumn As Core.Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase = DirectCast(Me.Columns(Me.CurrentCellAddress.X), Core.Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase)
        Dim cmb As ComboBox = DirectCast(sender, ComboBox)

        If cmbColumn.IsMultiColumn = False Then Exit Sub

        Dim cmmcs As List(Of ComboMultiColumnSetting) = GetMultiColumnSettingList(cmbColumn)

        e.DrawBackground()

        ' The background is drawn before this test so an index of -1 still gets a cleared area.
        If e.Index = -1 Then Exit Sub

        '罫線色ペン設定
        Dim p As New Pen(Color.Gray)
        p.DashStyle = Drawing2D.DashStyle.Dot

        Dim lstWidth As Integer = 0
        Dim targetRect As Rectangle = e.Bounds
        For c As Integer = 0 To cmmcs.Count - 1
            lstWidth = lstWidth + cmmcs(c).DisplayWidth
        Next

        '---- 描画色設定 ----
        '文字色ブラシ設定
        Dim foreBrush As New SolidBrush(e.ForeColor)

        Dim nbLeft As Integer = targetRect.X

        For c As Integer = 0 To cmmcs.Count - 1
            Dim cmsting As ComboMultiColumnSetting = cmmcs(c)
            If cmsting.DisplayMember.Length = 0 Then Exit For

            Dim drawP As Reflection.PropertyInfo = cmb.Items(e.Index).GetType.GetProperty(cmsting.DisplayMember)
            Dim dispStr As String = DirectCast(drawP.GetValue(cmb.Items(e.Index), Nothing), String)

            e.Graphics.DrawString(dispStr, e.Font, foreBrush, nbLeft, targetRect.Y)
            nbLeft = nbLeft + cmsting.DisplayWidth

            If c < cmmcs.Count - 1 AndAlso cmmcs(c + 1).DisplayMember.Length > 0 Then
                e.Graphics.DrawLine(p, nbLeft - 3, targetRect.Y, nbLeft - 3, targetRect.Y + targetRect.Height)
            End If
        Next

        e.DrawFocusRectangle()

        foreBrush.Dispose()
        p.Dispose()

    End Sub
    ''' <summary>
    ''' Always returns the four settings in order, unused ones included.
    ''' </summary>
    Private Function GetMultiColumnSettingList(ByVal cmd As Core.Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase) As List(Of ComboMultiColumnSetting)
        Dim reList As New List(Of ComboMultiColumnSetting)
        reList.Add(cmd.MultiColumnSetting1)
        reList.Add(cmd.MultiColumnSetting2)
        reList.Add(cmd.MultiColumnSetting3)
        reList.Add(cmd.MultiColumnSetting4)
        Return reList
    End Function

    ''' <summary>
    ''' With IsMustLineInput, no rows or only the add row is an error; RowCount 1 with a data row
    ''' passes.
    ''' </summary>
    Private Function MyErrorCheckGridBegin() As Boolean
        If Me.IsMustLineInput Then
            If Me.RowCount <= 0 OrElse (Me.RowCount = 1 AndAlso Me.Rows(Me.RowCount - 1).IsNewRow) Then
                Me.SetGridErrorItem(Me.MyForm.MyErrMessage.ErrMsgMustLineInput)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs both checks even if the first fails so every grid message is collected in one pass.
    ''' </summary>
    Private Function MyErrorCheckGridEnd() As Boolean
        Dim reValue As Boolean = True

        If MyDupeCheck() = False Then reValue = False
        If MyMustCheckForCheckBox() = False Then reValue = False

        Return reValue
    End Function

    ''' <summary>
    ''' Dispatches by column type; every other column type, check boxes included, passes here.
    ''' </summary>
    Private Function MyErrorCheckCell(ByVal col As Integer, ByVal row As Integer, ByVal editValue As Object, ByVal isUserInput As Boolean) As Boolean
        If TypeOf (Me.Columns(col)) Is Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase Then
            Return MyErrorCheckForTextBox(col, row, isUserInput)
        ElseIf TypeOf (Me.Columns(col)) Is Core.Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase Then
            Return MyErrorCheckForComboBox(col, row, editValue, isUserInput)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Order of text checks, each stopping at the first failure: must-input, minimum length,
    ''' character type or date form, range, unique input (user input only), and the text-to-combo
    ''' link. An empty value passes everything after must-input.
    ''' </summary>
    Private Function MyErrorCheckForTextBox(ByVal col As Integer, ByVal row As Integer, ByVal isUserInput As Boolean) As Boolean

        Dim cellText As Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase = DirectCast(Me.Columns(col), Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase)
        Dim srcText As String = Nothing
        If Me.Item(col, row).Value Is Nothing Then
            srcText = ""
        Else
            srcText = Me.Item(col, row).Value.ToString
        End If

        If cellText.IsMustInput AndAlso srcText.Length = 0 Then
            Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgMustInput)
            Return False
        End If

        If srcText.Length = 0 Then Return True

        ' Length is compared in characters; the byte count only feeds the message. Equal
        ' MinInputLength and MaxInputLength use the single-value message, otherwise the range
        ' message. Example: min 3, max 5 with IsMaxLengthSJis fills $param1$ with "3 Byte" and
        ' $param2$ with "5 Byte".
        If srcText.Length < cellText.MinInputLength Then
            Dim lenErrMsg As String = ""
            Dim chkLength As Integer = srcText.Length
            Dim suffix As String = ""
            If cellText.IsMaxLengthSJis Then
                chkLength = Core.Utility.SharedString.GetByteCount(srcText)
                suffix = " Byte"
            End If

            If cellText.MaxInputLength = cellText.MinInputLength Then
                lenErrMsg = Me.MyForm.MyErrMessage.ErrMsgLengthRangeS
                lenErrMsg = lenErrMsg.ToString.Replace("$param1$", cellText.MinInputLength.ToString + suffix)
            Else
                lenErrMsg = Me.MyForm.MyErrMessage.ErrMsgLengthRangeW
                lenErrMsg = lenErrMsg.ToString.Replace("$param1$", cellText.MinInputLength.ToString + suffix)
                lenErrMsg = lenErrMsg.ToString.Replace("$param2$", cellText.MaxInputLength.ToString + suffix)
            End If
            Me.SetCellErrorItem(Me.Item(col, row), lenErrMsg)
            Return False
        End If

        Select Case cellText.ErrorCheckType
            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Number
                If Core.Utility.SharedCheck.IsNumber(srcText) = False Then
                    Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgNumberOnly)
                    Return False
                End If

            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Numeric
                ' The Numeric message gets the integer digits, the decimal digits and a Japanese
                ' allowed/not-allowed word for the minus sign in $param1$ to $param3$.
                If Core.Utility.SharedCheck.IsNumeric(srcText, cellText.IsNumericMinus, cellText.MaxNumericSeisu, cellText.MaxNumericSyosu) = False Then
                    Dim notNum As String = Me.MyForm.MyErrMessage.ErrMsgNumericOnly
                    notNum = notNum.Replace("$param1$", cellText.MaxNumericSeisu.ToString)
                    notNum = notNum.Replace("$param2$", cellText.MaxNumericSyosu.ToString)
                    If cellText.IsNumericMinus Then
                        notNum = notNum.Replace("$param3$", "入力可能")
                    Else
                        notNum = notNum.Replace("$param3$", "入力不可")
                    End If
                    Me.SetCellErrorItem(Me.Item(col, row), notNum)
                    Return False
                End If

            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.NarrowChar
                If Core.Utility.SharedCheck.IsNarrowChar(srcText) = False Then
                    Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgNarrowCharOnly)
                    Return False
                End If

            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.LowerNarrowChar
                If Core.Utility.SharedCheck.IsNarrowChar(srcText) = False Or Core.Utility.SharedCheck.IsLowerChar(srcText) = False Then
                    Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgLowerNarrowCharOnly)
                    Return False
                End If

            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.UpperNarrowChar
                If Core.Utility.SharedCheck.IsNarrowChar(srcText) = False Or Core.Utility.SharedCheck.IsUpperChar(srcText) = False Then
                    Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgUpperNarrowCharOnly)
                    Return False
                End If

            ' Date types drop '/' first, so both yyyy/MM/dd and yyyyMMdd entries are checked in
            ' digit form; the stripped text also feeds the range check below.
            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.DateYYYYMMDD
                srcText = srcText.Replace("/", "")
                If Core.Utility.SharedCheck.IsLongDateUf(srcText) = False Then

                    Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgNoDateYYYYMMDD)
                    Return False
                End If

            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.DateYYYYMM
                srcText = srcText.Replace("/", "")
                If Core.Utility.SharedCheck.IsShortDateUf(srcText.Replace("/", "")) = False Then

                    Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgNoDateYYYYMM)
                    Return False
                End If

            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.DateYYMMDD
                srcText = srcText.Replace("/", "")
                ' YYMMDD is checked by pattern alone: two year digits, month 01-12 and a day from
                ' 01 to 31, without matching the day against the month.
                If System.Text.RegularExpressions.Regex.IsMatch(srcText.Replace("/", ""), "^[0-9][0-9](0[1-9]|10|11|12)(31|[123]0|[012][1-9])$") = False Then

                    Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgNoDateYYMMDD)
                    Return False
                End If

            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.DateMMDD
                srcText = srcText.Replace("/", "")
                If Core.Utility.SharedCheck.IsMonthDateUf(srcText.Replace("/", "")) = False Then

                    Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgNoDateMMDD)
                    Return False
                End If

        End Select

        ' Builds the range message: upStr and downStr are chosen by RangeCheckType, then the
        ' two-bound or one-bound template is filled. With only a maximum the one-bound template
        ' gets the maximum and the upper-side word.
        If Me.RangeErrorCheck(cellText, srcText) = False Then

            Dim upStr As String = ""
            Dim downStr As String = ""
            Select Case cellText.RangeCheckType
                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToUnder
                    upStr = "以上"
                    downStr = "以下"
                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToDown
                    upStr = "以上"
                    downStr = "未満"
                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToUnder
                    upStr = "より上"
                    downStr = "以下"
                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToDown
                    upStr = "より上"
                    downStr = "未満"
            End Select

            Dim rangeMsg As String = ""
            If cellText.RangeMinValue.Length <> 0 AndAlso cellText.RangeMaxValue.Length <> 0 Then
                rangeMsg = Me.MyForm.MyErrMessage.ErrMsgRangeW
                rangeMsg = rangeMsg.Replace("$param1$", cellText.RangeMinValue)
                rangeMsg = rangeMsg.Replace("$param2$", upStr)
                rangeMsg = rangeMsg.Replace("$param3$", cellText.RangeMaxValue)
                rangeMsg = rangeMsg.Replace("$param4$", downStr)
            ElseIf cellText.RangeMinValue.Length <> 0 AndAlso cellText.RangeMaxValue.Length = 0 Then
                rangeMsg = Me.MyForm.MyErrMessage.ErrMsgRangeS
                rangeMsg = rangeMsg.Replace("$param1$", cellText.RangeMinValue)
                rangeMsg = rangeMsg.Replace("$param2$", upStr)
            ElseIf cellText.RangeMinValue.Length = 0 AndAlso cellText.RangeMaxValue.Length <> 0 Then
                rangeMsg = Me.MyForm.MyErrMessage.ErrMsgRangeS
                rangeMsg = rangeMsg.Replace("$param1$", cellText.RangeMaxValue)
                rangeMsg = rangeMsg.Replace("$param2$", downStr)
            End If

            Me.SetCellErrorItem(Me.Item(col, row), rangeMsg)
            Return False
        End If

        '一意チェック
        If cellText.IsUniqueInput Then
            'エラー(ユーザー操作の検証以外ではエラー発生なし)
            If isUserInput Then
                ' Compares the text with the same column's ItemStr in every other visible non-new
                ' row; the first equal value fails the cell.
                Dim chkWork As String = ""
                Dim chkDrvr As DataGridViewRow
                For rIndex As Integer = 0 To Me.Rows.Count - 1
                    chkDrvr = Me.Rows(rIndex)
                    If rIndex <> row Then
                        '新規行エラーは対象外
                        If chkDrvr.IsNewRow Then
                            Continue For
                        End If

                        '非表示項目はエラーとしない
                        If chkDrvr.Visible = False Then
                            Continue For
                        End If

                        chkWork = Me(col, rIndex)
                        If srcText = chkWork Then
                            Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgColumnDupe)
                            Return False
                        End If
                    End If
                Next
            End If
        End If

        ' A text column whose linked combo cannot take the value fails with the unmatched-database
        ' message.
        If Me.ExcuteCellLinkTextToCombo(col, row) = False Then
            '連動元でリンク先がない場合はエラー
            Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgUnMatchDatabase)
            Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' True when neither bound is set. Numeric columns compare as Decimal, all others as strings.
    ''' RangeCheckType picks the bounds: OverToUnder min ≤ v ≤ max, OverToDown min ≤ v &lt; max,
    ''' UpToUnder min &lt; v ≤ max, UpToDown min &lt; v &lt; max; a single bound uses the matching
    ''' side. Example, Numeric min 0 max 100 OverToDown: 100 fails, 0 passes.
    ''' </summary>
    Private Function RangeErrorCheck(ByVal dvc As Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase, ByVal src As String) As Boolean
        If dvc.RangeMinValue.Length = 0 AndAlso dvc.RangeMaxValue.Length = 0 Then Return True

        If dvc.ErrorCheckType = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Numeric Then
            Dim rangeMin As Decimal = 0
            If dvc.RangeMinValue.Length <> 0 Then rangeMin = Decimal.Parse(dvc.RangeMinValue)
            Dim rangeMax As Decimal = 0
            If dvc.RangeMaxValue.Length <> 0 Then rangeMax = Decimal.Parse(dvc.RangeMaxValue)
            ' Decimal.Parse relies on the value having passed the Numeric format check earlier in
            ' MyErrorCheckForTextBox.
            Dim srcDec As Decimal = Decimal.Parse(src)
            If dvc.RangeMinValue.Length <> 0 AndAlso dvc.RangeMaxValue.Length <> 0 Then
                Select Case dvc.RangeCheckType
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToUnder
                        If (rangeMin <= srcDec) And (srcDec <= rangeMax) Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToDown
                        If (rangeMin <= srcDec) And (srcDec < rangeMax) Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToUnder
                        If (rangeMin < srcDec) And (srcDec <= rangeMax) Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToDown
                        If (rangeMin < srcDec) And (srcDec < rangeMax) Then

                        Else
                            Return False
                        End If
                End Select
            ElseIf dvc.RangeMinValue.Length <> 0 AndAlso dvc.RangeMaxValue.Length = 0 Then
                Select Case dvc.RangeCheckType
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToUnder, _
                        Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToDown
                        If rangeMin <= srcDec Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToUnder, _
                        Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToDown
                        If rangeMin < srcDec Then

                        Else
                            Return False
                        End If
                End Select
            ElseIf dvc.RangeMinValue.Length = 0 AndAlso dvc.RangeMaxValue.Length <> 0 Then
                Select Case dvc.RangeCheckType
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToUnder, _
                        Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToUnder
                        If srcDec <= rangeMax Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToDown, _
                        Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToDown
                        If srcDec < rangeMax Then

                        Else
                            Return False
                        End If
                End Select
            End If

        Else

            ' String comparison follows Visual Basic's Option Compare setting; under binary
            ' compare "9" > "10", so text ranges order character by character, not by numeric
            ' size.
            Dim rangeMin As String = dvc.RangeMinValue
            Dim rangeMax As String = dvc.RangeMaxValue
            Dim srcStr As String = src
            If dvc.RangeMinValue.Length <> 0 AndAlso dvc.RangeMaxValue.Length <> 0 Then
                Select Case dvc.RangeCheckType
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToUnder
                        If (rangeMin <= srcStr) And (srcStr <= rangeMax) Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToDown
                        If (rangeMin <= srcStr) And (srcStr < rangeMax) Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToUnder
                        If (rangeMin < srcStr) And (srcStr <= rangeMax) Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToDown
                        If (rangeMin < srcStr) And (srcStr < rangeMax) Then

                        Else
                            Return False
                        End If
                End Select
            ElseIf dvc.RangeMinValue.Length <> 0 AndAlso dvc.RangeMaxValue.Length = 0 Then
                Select Case dvc.RangeCheckType
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToUnder, _
                        Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToDown
                        If rangeMin <= srcStr Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToUnder, _
                        Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToDown
                        If rangeMin < srcStr Then

                        Else
                            Return False
                        End If
                End Select
            ElseIf dvc.RangeMinValue.Length = 0 AndAlso dvc.RangeMaxValue.Length <> 0 Then
                Select Case dvc.RangeCheckType
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToUnder, _
                        Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToUnder
                        If srcStr <= rangeMax Then

                        Else
                            Return False
                        End If
                    Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.OverToDown, _
                        Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.RangeCheckTypeList.UpToDown
                        If srcStr < rangeMax Then

                        Else
                            Return False
                        End If
                End Select
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' For typed-text combos, editValue is the text or matched item value captured before commit.
    ''' If exactly one of the committed value and editValue is Nothing, or they differ by Equals,
    ''' the typed text matched no list item. IsMustSelect then requires a value; DropDownList combos
    ''' get only that must-select check.
    ''' </summary>
    Private Function MyErrorCheckForComboBox(ByVal col As Integer, ByVal row As Integer, ByVal editValue As Object, _
        ByVal isUserInput As Boolean) As Boolean
        Dim colInfo As Core.Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase = DirectCast(Me.Columns(col), Core.Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase)
        Dim srcText As Object = Me.Item(col, row).Value

        '編集不可のコンボボックスはチェックしない
        If colInfo.DropDownStyle <> ComboBoxStyle.DropDownList Then
            ' s1 and s2 flag the two one-sided Nothing cases; either one means the commit did not
            ' keep what was typed.
            Dim s1 As Integer = If(srcText Is Nothing AndAlso editValue IsNot Nothing, 1, 0)
            Dim s2 As Integer = If(srcText IsNot Nothing AndAlso editValue Is Nothing, 1, 0)
            If (s1 Or s2) <> 0 Then
                Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgUnMatchComboList)
                Return False
            End If
            If srcText IsNot Nothing AndAlso editValue IsNot Nothing Then
                If srcText.Equals(editValue) = False Then
                    Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgUnMatchComboList)
                    Return False
                End If
            End If
        End If

        '必須選択コンボは未選択エラーを出力
        If colInfo.IsMustSelect AndAlso srcText Is Nothing Then
            Me.SetCellErrorItem(Me.Item(col, row), Me.MyForm.MyErrMessage.ErrMsgMustSelect)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds one key per visible data row per group by appending each column's ItemStr followed by
    ''' a tab and '|', so "A"+"BC" and "AB"+"C" give different keys. The first row with a key is
    ''' stored; every later match adds a grid error naming the group's headers and both 1-based row
    ''' numbers, e.g. indexes 0 and 3 are reported as rows 1 and 4.
    ''' </summary>
    Private Function MyDupeCheck() As Boolean
        If Me.IsDupeInput.Length = 0 Then Return True

        Dim dupeClmCollList As New List(Of List(Of String))
        Dim spltPipes As String() = Me.IsDupeInput.Split("|"c)
        For p As Integer = 0 To spltPipes.Count - 1
            Dim addClList As New List(Of String)
            Dim spltKnmas As String() = spltPipes(p).Split(","c)
            For k As Integer = 0 To spltKnmas.Count - 1
                addClList.Add(spltKnmas(k))
            Next
            dupeClmCollList.Add(addClList)
        Next

        Dim dupeError As Boolean = False
        For Each clms As List(Of String) In dupeClmCollList
            Dim dupeChecker As New Dictionary(Of String, Integer)
            For i As Integer = 0 To Me.RowCount - 1
                If Me.Rows(i).IsNewRow Then Continue For
                If Me.Rows(i).Visible = False Then Continue For

                Dim bufKey As New System.Text.StringBuilder
                Dim bufEmp As Boolean = True
                For Each Str As String In clms
                    If Me(Str, i).Length > 0 Then bufEmp = False

                    bufKey.Append(Me(Str, i))
                    bufKey.Append(ControlChars.Tab).Append("|")
                Next
                If _isDupeInputNullError = False AndAlso bufEmp Then _
                    Continue For
                If dupeChecker.ContainsKey(bufKey.ToString) Then
                    dupeError = True
                    Dim bufStr As New System.Text.StringBuilder
                    For b As Integer = 0 To clms.Count - 1
                        bufStr.Append(Me.Columns(clms(b)).HeaderText)
                        If b < clms.Count - 1 Then
                            bufStr.Append("、")
                        End If
                    Next
                    Dim errmes As String = Me.MyForm.MyErrMessage.ErrMsgGridDupe

                    errmes = errmes.Replace("$param1$", bufStr.ToString)
                    errmes = errmes.Replace("$param2$", (dupeChecker(bufKey.ToString) + 1).ToString + "行目、" + (i + 1).ToString + "行目")
                    Me.SetGridErrorItem(errmes.ToString)
                Else
                    dupeChecker.Add(bufKey.ToString, i)
                End If
            Next
        Next

        Return Not dupeError
    End Function
    ''' <summary>
    ''' For each visible extended check box column with IsMustCheck, at least one non-new row must
    ''' have FormattedValue True; otherwise a fixed grid message is added. Every such column is
    ''' checked before returning.
    ''' </summary>
    Private Function MyMustCheckForCheckBox() As Boolean
        If Me.RowCount = 0 Then Return True
        Dim hasError As Boolean = False
        For col As Integer = 0 To Me.Columns.Count - 1
            If TypeOf (Me.Columns(col)) Is Core.Forms.DataGridViewColumn.DataGridViewCheckBoxColumnExBase Then
                If Me.Columns(col).Visible = False Then Continue For
                Dim chkCol As Core.Forms.DataGridViewColumn.DataGridViewCheckBoxColumnExBase = DirectCast(Me.Columns(col), Core.Forms.DataGridViewColumn.DataGridViewCheckBoxColumnExBase)
                If chkCol.IsMustCheck = False Then Continue For

                Dim isChecked As Boolean = False
                For row As Integer = 0 To Me.Rows.Count - 1
                    If Me.Rows(row).IsNewRow Then Continue For

                    Dim isCurChecked As Boolean = DirectCast(Me.Item(col, row).FormattedValue, Boolean)
                    If isCurChecked = True Then
                        isChecked = True
                        Exit For
                    End If
                Next

                If isChecked = False Then
                    hasError = True
                    Me.SetGridErrorItem("選択項目(チェックボックス)が１つも選択(チェック)されていません。項目を選択してください。")
                End If
            End If
        Next
        If hasError Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Prepares stored text for editing, for non-empty values only. PadZero strips leading zeros
    ''' but keeps the last digit, e.g. "00120" becomes "120" and "000" becomes "0"; date formats
    ''' drop '/'; the two pad types trim trailing spaces after the first character; UserFormat takes
    ''' its value from UserFormatCellBeginEdit.
    ''' </summary>
    Private Sub AutoFormatEnter(ByVal colText As DataGridViewColumn.DataGridViewTextBoxColumnExBase, ByVal col As Integer, ByVal row As Integer)
        If colText.IsAutoFormat = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.None Then Exit Sub
        If Me.Item(col, row).Value Is Nothing = False Then

            ' The cell value must be a String here, since it is read with DirectCast.
            If DirectCast(Me.Item(col, row).Value, String).Length = 0 Then Exit Sub
            Dim inStr As String = DirectCast(Me.Item(col, row).Value, String)
            Select Case colText.IsAutoFormat
                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.PadZero
                    If Core.Utility.SharedCheck.IsNumber(inStr) = False Then Exit Sub
                    If inStr.Length <= 1 Then Exit Sub
                    Me.Item(col, row).Value = inStr.Substring(0, inStr.Length - 1).TrimStart("0"c) + inStr.Substring(inStr.Length - 1)

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.DateYYYYMMDD
                    Me.Item(col, row).Value = inStr.Replace("/", "")

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.DateYYYYMM
                    Me.Item(col, row).Value = inStr.Replace("/", "")

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.DateYYMMDD
                    Me.Item(col, row).Value = inStr.Replace("/", "")

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.DateMMDD
                    Me.Item(col, row).Value = inStr.Replace("/", "")

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.PadRightSpace, _
                    Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.TrimStartPadRightSpace
                    If inStr.Length <= 1 Then Exit Sub
                    Me.Item(col, row).Value = inStr.Substring(0, 1) + inStr.Substring(1).TrimEnd(" "c)

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.UserFormat
                    Dim fcbea As New UserFormatCellBeginEditEventArgs(Me.Item(col, row), inStr)
                    RaiseEvent UserFormatCellBeginEdit(Me, fcbea)
                    Me.Item(col, row).Value = fcbea.CellValue

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reverse step at end of edit. PadZero left-pads to MaxInputLength with '0'; date formats
    ''' accept a 2- or 4-digit shortcut when IsShortCutInput, prefixed from today's date, before
    ''' SharedFormat formats them; the pad types right-pad with spaces to MaxInputLength; UserFormat
    ''' uses UserFormatCellEndEdit.
    ''' </summary>
    Private Sub AutoFormatLeave(ByVal colText As DataGridViewColumn.DataGridViewTextBoxColumnExBase, ByVal col As Integer, ByVal row As Integer)
        If colText.IsAutoFormat = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.None Then Exit Sub
        If Me.Item(col, row).Value Is Nothing = False Then

            If DirectCast(Me.Item(col, row).Value, String).Length = 0 Then Exit Sub
            Dim inStr As String = DirectCast(Me.Item(col, row).Value, String)
            Select Case colText.IsAutoFormat
                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.PadZero
                    If Core.Utility.SharedCheck.IsNumber(inStr) = False Then Exit Sub
                    Me.Item(col, row).Value = inStr.PadLeft(colText.MaxInputLength, "0"c)

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.DateYYYYMMDD
                    ' For YYYYMMDD, a 2-digit entry gets the first six characters of today's
                    ' yyyyMMdd (year and month) in front, and a 4-digit entry gets the first four
                    ' (the year), giving eight digits either way.
                    If inStr.Length = 2 OrElse inStr.Length = 4 Then
                        If colText.IsShortCutInput Then
                            inStr = Now.ToString("yyyyMMdd").Substring(0, 8 - inStr.Length) + inStr
                        End If
                    End If

                    Me.Item(col, row).Value = Core.Utility.SharedFormat.DateYmdF(inStr)

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.DateYYYYMM
                    If inStr.Length = 2 AndAlso colText.IsShortCutInput Then
                        inStr = Now.ToString("yyyy") + inStr
                    End If

                    Me.Item(col, row).Value = Core.Utility.SharedFormat.DateYmF(inStr)

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.DateYYMMDD
                    ' YYMMDD works the same way on today's yyMMdd, giving six digits.
                    If inStr.Length = 2 OrElse inStr.Length = 4 Then
                        If colText.IsShortCutInput Then
                            inStr = Now.ToString("yyMMdd").Substring(0, 6 - inStr.Length) + inStr
                        End If
                    End If

                    Me.Item(col, row).Value = Core.Utility.SharedFormat.DateSYmdF(inStr)

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.DateMMDD
                    If inStr.Length = 2 AndAlso colText.IsShortCutInput Then
                        inStr = Now.ToString("MM") + inStr
                    End If

                    Me.Item(col, row).Value = Core.Utility.SharedFormat.DateMdF(inStr)

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.PadRightSpace
                    If inStr.Length = 0 Then Exit Sub
                    Me.Item(col, row).Value = inStr.PadRight(colText.MaxInputLength, " "c)

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.TrimStartPadRightSpace
                    If inStr.Length = 0 Then Exit Sub
                    Me.Item(col, row).Value = inStr.TrimStart(" "c).PadRight(colText.MaxInputLength, " "c)

                Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.UserFormat
                    Dim fcbea As New UserFormatCellEndEditEventArgs(Me.Item(col, row), inStr)
                    RaiseEvent UserFormatCellEndEdit(Me, fcbea)
                    Me.Item(col, row).Value = fcbea.CellValue

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Numeric columns get MaxInputLength = integer digits + decimal digits, plus 1 for a minus
    ''' sign and 1 for a decimal point, but never less than the current text length. Example:
    ''' MaxNumericSeisu 5, MaxNumericSyosu 2, minus allowed gives 5 + 2 + 1 + 1 = 9.
    ''' </summary>
    Private Sub SetMaxLengthBeginEdit(ByVal clmText As DataGridViewColumn.DataGridViewTextBoxColumnExBase, ByVal col As Integer, ByVal row As Integer)

        Dim tmpLen As Integer = 0

        Select Case clmText.ErrorCheckType

            Case Is = DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Numeric
                If clmText.IsNumericMinus Then tmpLen += 1
                If clmText.MaxNumericSyosu > 0 Then tmpLen += 1
                tmpLen += clmText.MaxNumericSeisu
                tmpLen += clmText.MaxNumericSyosu

                ' Read through ItemStr, so Nothing counts as length 0.
                Dim srcVal As String = Me(col, row)
                If srcVal.Length > tmpLen Then
                    clmText.MaxInputLength = srcVal.Length
                Else
                    clmText.MaxInputLength = tmpLen
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Numeric columns are set back to 32767 after editing, so the tight limit from
    ''' SetMaxLengthBeginEdit applies only while the editor is open.
    ''' </summary>
    Private Sub SetMaxLengthEndEdit(ByVal clmText As DataGridViewColumn.DataGridViewTextBoxColumnExBase, ByVal col As Integer, ByVal row As Integer)
        Dim tmpLen As Integer = clmText.MaxInputLength
        Select Case clmText.ErrorCheckType
            Case Is = Core.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Numeric
                tmpLen = 32767
                clmText.MaxInputLength = tmpLen
        End Select
    End Sub

#End Region

#Region " Ovader "

    ''' <summary>
    ''' After the base handles the new source, linked columns are refreshed and the first editable
    ''' cell is selected.
    ''' </summary>
    Protected Overrides Sub OnDataSourceChanged(ByVal e As System.EventArgs)
        MyBase.OnDataSourceChanged(e)

        Me.ExcuteCellLinkTextToComboRefresh()

        Me.SelectTopCell()

    End Sub

    ''' <summary>
    ''' Shadows DataSource so the grid can follow a BindingSource's own DataSourceChanged: the
    ''' handler is detached from the old BindingSource before the change and attached to the new
    ''' one, so it never runs twice. Code holding a DataGridView-typed reference calls the base
    ''' property and bypasses this.
    ''' </summary>
    Public Overloads Property DataSource As Object
        Get
            Return MyBase.DataSource
        End Get
        Set(value As Object)
            If (TypeOf MyBase.DataSource Is BindingSource) Then
                RemoveHandler CType(MyBase.DataSource, BindingSource).DataSourceChanged, AddressOf BindingSourceDataSourceChanged
            End If
            MyBase.DataSource = value
            If value Is Nothing = False AndAlso TypeOf (MyBase.DataSource) Is BindingSource Then
                AddHandler CType(MyBase.DataSource, BindingSource).DataSourceChanged, AddressOf BindingSourceDataSourceChanged
            End If
        End Set
    End Property

    ''' <summary>
    ''' Double-clicking a data cell raises UserRowSelect; header clicks carry a negative index and
    ''' are skipped.
    ''' </summary>
    Protected Overrides Sub OnCellDoubleClick(e As DataGridViewCellEventArgs)
        If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 Then
            RaiseUserRowSelectEvent(e.RowIndex)
        End If
        MyBase.OnCellDoubleClick(e)
    End Sub

    ''' <summary>
    ''' A left click on the search icon in the header of the current cell's column runs that
    ''' column's search, provided the current cell is visible and not read-only, the column
    ''' implements IControlSearch with a mode other than None, and the MaxEditRows limit does not
    ''' block the current row.
    ''' </summary>
    Private Sub DataGridViewExBase_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Me.ColumnHeaderMouseClick

        If e.Button <> MouseButtons.Left Then Exit Sub

        If Me.CurrentCell Is Nothing Then Exit Sub
        Dim curCell As DataGridViewCell = Me.CurrentCell

        If e.RowIndex < 0 Then
            If e.ColumnIndex < 0 Then Exit Sub

            If curCell.ColumnIndex <> e.ColumnIndex Then Exit Sub
            If curCell.ReadOnly = False Then
                If curCell.Visible = False Then Exit Sub

                If Not TypeOf (Me.Columns(e.ColumnIndex)) Is Intfs.IControlSearch Then Exit Sub

                Dim iSearch As Intfs.IControlSearch = DirectCast(Me.Columns(e.ColumnIndex), Intfs.IControlSearch)
                If iSearch.ControlSearchMode = EnumType.ControlSearchModeList.None Then Exit Sub

                ' Same limit test as OnCellBeginEdit, so a search cannot fill a row that could not
                ' be edited.
                If Me.MaxEditRows >= 1 AndAlso Me.RowCount >= Me.MaxEditRows + 1 AndAlso Me.CurrentCell.RowIndex >= Me.RowCount - 1 Then Exit Sub

                If Me.IsClickSearchIcon(e) = False Then Exit Sub

                iSearch.ControlSearchExcute()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Commits a pending edit before the base selects the row.
    ''' </summary>
    Protected Overrides Sub OnRowHeaderMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        If Me.CurrentCell Is Nothing = False Then
            If Me.CurrentCell.IsInEditMode Then
                Me.EndEdit()
            End If
        End If
        MyBase.OnRowHeaderMouseClick(e)
    End Sub

    ''' <summary>
    ''' User deletions go through the same pre-delete event and confirmation as RowRemoveAt, then
    ''' the base event. When not cancelled, CellEnterForceNoEdit is raised until OnUserDeletedRow
    ''' clears it, except when exactly two rows remain with an add row.
    ''' </summary>
    Protected Overrides Sub OnUserDeletingRow(ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs)
        Dim userDeletingArgs As New UserPreDeletingRowEventArgs(e.Row)
        RaiseEvent UserPreDeletingRow(Me, userDeletingArgs)
        e.Cancel = userDeletingArgs.Cancel

        If e.Cancel = False AndAlso RowDeleteMsg() = False Then
            e.Cancel = True
        End If

        MyBase.OnUserDeletingRow(e)

        If e.Cancel Then Exit Sub

        If Me.Rows.Count = 2 AndAlso Me.AllowUserToAddRows Then

        Else
            _cellEnterForceNoEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Selects the row that became current unless it is the add row, and always clears
    ''' CellEnterForceNoEdit.
    ''' </summary>
    Protected Overrides Sub OnUserDeletedRow(ByVal e As System.Windows.Forms.DataGridViewRowEventArgs)

        Try
            If Me.CurrentRow Is Nothing = False Then
                If Me.CurrentRow.IsNewRow = False Then
                    Me.CurrentRow.Selected = True
                End If
            End If
        Finally
            _cellEnterForceNoEdit = False
        End Try

        MyBase.OnUserDeletedRow(e)
    End Sub

#End Region

#Region "Draw"

#Region "Search Icon"
    ''' <summary>
    ''' Callers wrap the returned image in Using and dispose it.
    ''' </summary>
    Private Function GetSearchIcon() As Image
        Return My.Resources.search16
    End Function

    Private Function GetDrawSearchIconPoint(ByVal rect As Rectangle) As Point
        Dim reImg As Point
        Using img As Image = GetSearchIcon()
            reImg = GetDrawSearchIconPoint(img, rect)
        End Using
        Return reImg
    End Function
    ''' <summary>
    ''' Places the icon 2 pixels from the right edge, centred vertically. Example: a 100×24
    ''' rectangle at (0, 0) and a 16×16 icon give (82, 4).
    ''' </summary>
    Private Function GetDrawSearchIconPoint(ByVal img As Image, ByVal rect As Rectangle) As Point
        Return New Point(rect.X + rect.Width - img.Width - 2, rect.Y + (rect.Height - img.Height) \ 2)
    End Function

    ''' <summary>
    ''' Rebuilds the icon rectangle in header-cell coordinates from the column width and header
    ''' height and hit-tests e.X and e.Y, which are relative to the clicked cell; the edges count as
    ''' inside.
    ''' </summary>
    Private Function IsClickSearchIcon(ByVal e As DataGridViewCellMouseEventArgs) As Boolean
        Dim CellHeaderRect As New Rectangle(0, 0, Me.Columns(e.ColumnIndex).Width, Me.ColumnHeadersHeight)
        Dim iconRect As Rectangle = Nothing
        Dim iconPoint As Point = GetDrawSearchIconPoint(CellHeaderRect)
        Using iconImage As Image = GetSearchIcon()
            iconRect = New Rectangle(iconPoint.X, iconPoint.Y, iconImage.Width, iconImage.Height)
        End Using

        If iconRect.X <= e.X AndAlso e.X <= iconRect.X + iconRect.Width _
            AndAlso iconRect.Y <= e.Y AndAlso e.Y <= iconRect.Y + iconRect.Height Then
            Return True
        End If
        Return False
    End Function
#End Region

    ''' <summary>
    ''' For extended text columns with the Numeric auto format, the cell being edited shows its text
    ''' without commas, and other cells show the value parsed as Decimal with thousands separators.
    ''' MaxNumericSyosu &gt; 0 forces that many decimals and allows up to ten more; otherwise
    ''' decimals show only if the text has a point. Example: "1234.5" with MaxNumericSyosu 2 shows
    ''' "1,234.50".
    ''' </summary>
    Protected Overrides Sub OnCellFormatting(ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        If e.ColumnIndex >= 0 Then
            If TypeOf (Me.Columns(e.ColumnIndex)) Is Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase Then
                Dim txt As DataGridViewColumn.DataGridViewTextBoxColumnExBase = DirectCast(Me.Columns(e.ColumnIndex), DataGridViewColumn.DataGridViewTextBoxColumnExBase)
                Select Case txt.IsAutoFormat
                    Case Is = Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.AutoFormatList.Numeric
                        If e.Value IsNot Nothing Then

                            If Me.CurrentCell IsNot Nothing AndAlso Me.IsCurrentCellInEditMode AndAlso Me.CurrentCell.Equals(Me.Item(e.ColumnIndex, e.RowIndex)) Then
                                e.Value = DirectCast(e.Value, String).Replace(",", "")
                                e.FormattingApplied = True
                            Else
                                Dim srcDec As Decimal = 0
                                If Decimal.TryParse(Convert.ToString(e.Value), srcDec) Then

                                    Dim formatBuf As New System.Text.StringBuilder
                                    formatBuf.Append("#,##0")

                                    If txt.MaxNumericSyosu > 0 Then
                                        formatBuf.Append(".").Append("".PadRight(txt.MaxNumericSyosu, "0"c)).Append("##########")
                                    ElseIf Convert.ToString(e.Value).IndexOf(".") > -1 Then
                                        formatBuf.Append(".0##########")
                                    End If

                                    e.Value = srcDec.ToString(formatBuf.ToString)
                                    e.FormattingApplied = True
                                End If
                            End If

                        End If
                End Select

            End If
        End If
        MyBase.OnCellFormatting(e)
    End Sub

    ''' <summary>
    ''' Custom painting: without DrawFocusLine every cell is painted without its focus rectangle;
    ''' row headers get row numbers when DrawHeaderSeq is set; column headers of extended text and
    ''' combo columns get the must-input tint and a search icon. Whenever this method paints, it
    ''' sets Handled so the base painting does not run over it.
    ''' </summary>
    Protected Overrides Sub OnCellPainting(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        Dim isPainting As Boolean = False

        If _drawFocusLine = False Then
            e.Paint(e.ClipBounds, e.PaintParts And Not DataGridViewPaintParts.Focus)
            isPainting = True
        End If

        '行番号セル描画
        If Me.DrawHeaderSeq <> DrawHeaderSeqList.None AndAlso e.ColumnIndex < 0 AndAlso e.RowIndex >= 0 Then
            If isPainting = False Then
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
                isPainting = True
            End If

            Dim seqText As String = "( {0} )"
            Dim seqRect As Rectangle = e.CellBounds
            ' The number is inset 7 pixels horizontally and 2 vertically and drawn right-aligned.
            seqRect.Inflate(-7, -2)

            If _drawHeaderSeqFormatString.IndexOf("{0}") >= 0 Then
                seqText = _drawHeaderSeqFormatString
            End If

            Select Case Me.DrawHeaderSeq

                Case Is = DrawHeaderSeqList.RowNumber
                    ' With the default format, row index 8 shows "( 0009 )" under RowNumber and "(
                    ' 9 )" under RowNumberUnFormat.
                    seqText = String.Format(seqText, (e.RowIndex + 1).ToString.PadLeft(4, "0"c))

                Case Is = DrawHeaderSeqList.RowNumberUnFormat
                    seqText = String.Format(seqText, (e.RowIndex + 1).ToString)

            End Select

            TextRenderer.DrawText(e.Graphics, seqText, e.CellStyle.Font, seqRect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

        End If

        '列ヘッダセル背景色
        If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 Then

            If isPainting = False Then
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
                isPainting = True
            End If

            Dim drawMustIcon As Boolean = False
            Dim drawSearchIcon As Boolean = False
            Dim targetColumn As System.Windows.Forms.DataGridViewColumn = Me.Columns(e.ColumnIndex)

            Select Case True
                Case TypeOf (targetColumn) Is Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase
                    Dim comboCol As Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase = DirectCast(targetColumn, Forms.DataGridViewColumn.DataGridViewComboBoxColumnExBase)
                    '必須項目チェック
                    If comboCol.IsMustSelect Then drawMustIcon = True
                    '検索アイコン
                    Select Case comboCol.ShowSearchIcon
                        Case Is = EnumType.DataGridViewColumnShowSearchIcon.Show
                            drawSearchIcon = True
                        Case Is = EnumType.DataGridViewColumnShowSearchIcon.Auto
                            '検索モードが[無し][以外]場合
                            If comboCol.ControlSearchMode <> EnumType.ControlSearchModeList.None Then
                                drawSearchIcon = True
                            End If
                    End Select

                Case TypeOf (targetColumn) Is Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase
                    Dim txtCol As Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase = DirectCast(targetColumn, Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase)
                    '必須項目チェック
                    If txtCol.IsMustInput Then drawMustIcon = True
                    '検索アイコン
                    Select Case txtCol.ShowSearchIcon
                        Case Is = EnumType.DataGridViewColumnShowSearchIcon.Show
                            drawSearchIcon = True
                        Case Is = EnumType.DataGridViewColumnShowSearchIcon.Auto
                            If txtCol.ControlSearchMode <> EnumType.ControlSearchModeList.None Then
                                drawSearchIcon = True
                            End If
                    End Select

            End Select

            'ヘッダセル背景色塗り
            If _drawMustInputHeader = True AndAlso drawMustIcon = True Then
                ' Alpha 30 lays a light tint over the header that was already painted.
                Using mustSlb As New System.Drawing.SolidBrush(Color.FromArgb(30, _drawMustInputHeaderColor))
                    e.Graphics.FillRectangle(mustSlb, e.CellBounds)
                End Using
            End If

            '検索アイコン描画
            If drawSearchIcon Then
                Using searchImage As Image = GetSearchIcon()
                    Dim iconPoint As Point = GetDrawSearchIconPoint(e.CellBounds)
                    ' The icon is drawn greyed when the grid is disabled or the column is
                    ' read-only.
                    If Me.Enabled AndAlso Me.Columns(e.ColumnIndex).ReadOnly = False Then
                        e.Graphics.DrawImage(searchImage, iconPoint)
                    Else
                        ControlPaint.DrawImageDisabled(e.Graphics, searchImage, iconPoint.X, iconPoint.Y, Color.Silver)
                    End If
                End Using
            End If

        End If

        If isPainting Then e.Handled = True

        MyBase.OnCellPainting(e)
    End Sub

#End Region


End Class
End Namespace

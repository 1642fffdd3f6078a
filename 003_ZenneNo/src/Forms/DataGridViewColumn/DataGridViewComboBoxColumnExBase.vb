' A DataGridView combo box column that keeps designer-visible settings for Enter-key tab stops, a
' linked text column, empty-row deletion, required selection, multi-column display, drop-down
' style, the search icon and the search mode, and carries them across Clone. Its main routine runs
' a search for the current cell. It commits any pending edit, then either shows the easy search
' dialog or lets a handler on the owning grid supply a value. It writes the result into the bound
' item by reflection, re-validates the cell and returns it to edit mode. The column must sit in a
' DataGridViewExBase on a FormExBase whose DataSource is a BindingSource, and two suppression
' flags stay raised until a Finally block clears them.
Imports ZenneNo.Intfs
Imports ZenneNo.Utility
Imports ZenneNo.Exceptions
Imports ZenneNo.EnumType

Namespace Forms.DataGridViewColumn
''' <summary>
''' The designer toolbox shows the stock DataGridViewComboBoxColumn bitmap for this column.
''' </summary>
<ToolboxBitmap(GetType(DataGridViewComboBoxColumn))>
Public Class DataGridViewComboBoxColumnExBase
    Inherits DataGridViewComboBoxColumn
    Implements IInputGridColumn, IGridItemLink, IDeleteEmptyRows, IControlSearch

#Region "IControlSearch の実装 各クラスで ControlSearchExcute を処理すれば動作します"

    ''' <summary>
    ''' 検索ボタンが押された時に実行する事ができます。
    ''' </summary>
    Private Event ControlSearching As IControlSearch.ControlSearchingEventHandler Implements IControlSearch.ControlSearching

    ''' <summary>
    ''' 検索が正しく行われた時に発生します。
    ''' </summary>
    Private Event ControlSearched As IControlSearch.ControlSearchedEventHandler Implements IControlSearch.ControlSearched

    ''' <summary>
    ''' ControlSearchModeにUserSearchが設定されている時に発生するイベント
    ''' </summary>
    Private Event UserControlSearch As IControlSearch.UserControlSearchEventHandler Implements IControlSearch.UserControlSearch

    Protected Friend Sub SearchIconClickAddHandler(ByVal ctl As LabelExBase)

    End Sub

    ''' <summary>
    ''' The interface member only forwards to the Protected Friend method, so callers holding the
    ''' column as IControlSearch reach the same body as code in this assembly or in derived classes.
    ''' </summary>
    Private Sub IControlSearch_SearchIconClickAddHandler(ByVal ctl As LabelExBase) Implements IControlSearch.SearchIconClickAddHandler
        SearchIconClickAddHandler(ctl)
    End Sub

#End Region


#Region "変数の定義"

    ''' <summary>
    ''' Defaults to True, which matches the DefaultValue attribute on CellTabStop; the designer
    ''' therefore writes the property to code only when it is set to False.
    ''' </summary>
    Private _cellTabStop As Boolean = True

#End Region

#Region "プロパティの定義"

    ''' <summary>
    ''' Enterキー押下時のセルTabStop情報を取得／設定します。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("Enterキー押下時のセルTabStop情報を設定します。")> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Extend - 動作")> _
    Public Property CellTabStop As Boolean Implements IInputGridColumn.CellTabStop
        Get
            Return _cellTabStop
        End Get
        Set(value As Boolean)
            _cellTabStop = value
        End Set
    End Property

    ''' <summary>
    ''' An empty string means no linked column; IsMustLinkExcute reads this field directly to decide
    ''' whether linking is required.
    ''' </summary>
    Private _linkTextColumnName As String = ""

    ''' <summary>
    ''' このセルに入力された内容に連動するテキストスタイルが設定されている列の名前を取得／設定します。
    ''' </summary>
    ''' <value>連動する列名 文字列で入力してください</value>
    ''' <returns>連動する列名</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("このセルに入力された内容に連動するテキストスタイルが設定されている列の名前を取得／設定します。")> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Category("Extend - 動作")> _
    Public Property LinkTextColumnName() As String
        Get
            Return _linkTextColumnName
        End Get
        Set(ByVal value As String)
            _linkTextColumnName = value
        End Set
    End Property

    ''' <summary>
    ''' Stored only; IsAutoLink is exposed through IGridItemLink and nothing in this class reads it.
    ''' </summary>
    Private _isAutoLink As Boolean = False
    ''' <summary>
    ''' データソースの変更時なども自動的に連動処理を実行するかを取得／設定します。
    ''' </summary>
    ''' <value>自動的に実行する場合は、True</value>
    ''' <returns>自動実行情報</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("データソースの変更時なども自動的に連動処理を実行するかを取得／設定します。")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Extend - 動作")> _
    Public Property IsAutoLink() As Boolean Implements IGridItemLink.IsAutoLink
        Get
            Return _isAutoLink
        End Get
        Set(ByVal value As Boolean)
            _isAutoLink = value
        End Set
    End Property

    ''' <summary>
    ''' When False, IsEmptyValue reports every value as empty, whatever the cell holds.
    ''' </summary>
    Private _isJudgeDeleteEmptyRows As Boolean = True
    ''' <summary>
    ''' 取得／設定を行います。自動行削除を実行する場合は、Trueに設定してください
    ''' </summary>
    ''' <value>Trueの場合自動行削除を実行する</value>
    ''' <returns>自動行削除実行情報（TRUE=実行する）</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Extend - 動作")> _
    <System.ComponentModel.Description("自動行削除の判定値とする場合はTrueを設定してください。")> _
    Public Property IsJudgeDeleteEmptyRows() As Boolean Implements IDeleteEmptyRows.IsJudgeDeleteEmptyRows
        Get
            Return _isJudgeDeleteEmptyRows
        End Get
        Set(ByVal value As Boolean)
            _isJudgeDeleteEmptyRows = value
        End Set
    End Property

    ''' <summary>
    ''' Compared against the cell value's ToString text in IsEmptyValue; with the default empty
    ''' string, both Nothing and "" count as empty.
    ''' </summary>
    Private _isJudgeDeleteEmptyValue As String = ""

    ''' <summary>
    ''' 自動行削除で未入力と判断される値を取得／設定します。
    ''' </summary>
    ''' <value>未入力として扱う値</value>
    ''' <returns>未入力の値</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Extend - 動作")> _
    <System.ComponentModel.Description("自動行削除で未入力と判断される値を設定してください。")> _
    Public Property IsJudgeDeleteEmptyValue() As String Implements IDeleteEmptyRows.IsJudgeDeleteEmptyValue
        Get
            Return _isJudgeDeleteEmptyValue
        End Get
        Set(ByVal value As String)
            _isJudgeDeleteEmptyValue = value
        End Set
    End Property

    ''' <summary>
    ''' Stored only here and copied by Clone; no check in this class reads it.
    ''' </summary>
    Private _isMustSelect As Boolean = True

    ''' <summary>
    ''' 必須選択チェックを行うかを設定します。必須チェックを行う場合はTrueに設定してください。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - エラーチェック")> _
    <System.ComponentModel.Description("必須選択チェックを行うかを設定します。必須チェックを行う場合はTrueに設定してください。")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property IsMustSelect() As Boolean
        Get
            Return _isMustSelect
        End Get
        Set(ByVal value As Boolean)
            _isMustSelect = value
        End Set
    End Property

    ''' <summary>
    ''' Stored only here; per its description it assumes the owner-drawn fixed draw mode, but
    ''' nothing in this class enforces that.
    ''' </summary>
    Private _isMultiColumn As Boolean = False
    ''' <summary>
    ''' マルチカラムを利用するかどうかの情報を取得／設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - マルチカラム")> _
    <System.ComponentModel.Description("マルチカラムを使用する場合はTrueを指定します。このプロパティを使用する場合は、[ DrawMode = OwnerDrawFixed ]に設定してください")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property IsMultiColumn() As Boolean
        Get
            Return _isMultiColumn
        End Get
        Set(ByVal value As Boolean)
            _isMultiColumn = value
        End Set
    End Property

    ''' <summary>
    ''' Content serialization makes the designer write the members of this settings object instead
    ''' of replacing the object, so the instance created here is the one that gets filled in; the
    ''' four settings are meant to be filled starting with number 1.
    ''' </summary>
    Private _multiColumnSetting1 As New ComboMultiColumnSetting()
    ''' <summary>
    ''' マルチカラムを利用する場合の表示情報を取得／設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - マルチカラム")> _
    <System.ComponentModel.Description("マルチカラムを使用する場合の設定情報(１)です。１から順に設定してください")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property MultiColumnSetting1() As ComboMultiColumnSetting
        Get
            Return _multiColumnSetting1
        End Get
        Set(ByVal value As ComboMultiColumnSetting)
            _multiColumnSetting1 = value
        End Set
    End Property

    ''' <summary>
    ''' Second multi-column setting, serialized and copied in the same way as MultiColumnSetting1.
    ''' </summary>
    Private _multiColumnSetting2 As New ComboMultiColumnSetting()
    ''' <summary>
    ''' マルチカラムを利用する場合の表示情報を取得／設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - マルチカラム")> _
    <System.ComponentModel.Description("マルチカラムを使用する場合の設定情報(２)です。１から順に設定してください")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property MultiColumnSetting2() As ComboMultiColumnSetting
        Get
            Return _multiColumnSetting2
        End Get
        Set(ByVal value As ComboMultiColumnSetting)
            _multiColumnSetting2 = value
        End Set
    End Property

    ''' <summary>
    ''' Third multi-column setting, serialized and copied in the same way as MultiColumnSetting1.
    ''' </summary>
    Private _multiColumnSetting3 As New ComboMultiColumnSetting()
    ''' <summary>
    ''' マルチカラムを利用する場合の表示情報を取得／設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - マルチカラム")> _
    <System.ComponentModel.Description("マルチカラムを使用する場合の設定情報(３)です。１から順に設定してください")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property MultiColumnSetting3() As ComboMultiColumnSetting
        Get
            Return _multiColumnSetting3
        End Get
        Set(ByVal value As ComboMultiColumnSetting)
            _multiColumnSetting3 = value
        End Set
    End Property

    ''' <summary>
    ''' Fourth multi-column setting, serialized and copied in the same way as MultiColumnSetting1.
    ''' </summary>
    Private _multiColumnSetting4 As New ComboMultiColumnSetting()
    ''' <summary>
    ''' マルチカラムを利用する場合の表示情報を取得／設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - マルチカラム")> _
    <System.ComponentModel.Description("マルチカラムを使用する場合の設定情報(４)です。１から順に設定してください")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property MultiColumnSetting4() As ComboMultiColumnSetting
        Get
            Return _multiColumnSetting4
        End Get
        Set(ByVal value As ComboMultiColumnSetting)
            _multiColumnSetting4 = value
        End Set
    End Property

    ''' <summary>
    ''' Held on the column rather than on its cells and copied by Clone; the DefaultValue attribute
    ''' names DropDownList as a string so the designer can compare it.
    ''' </summary>
    Private _dropDownStyle As ComboBoxStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    ''' <summary>
    ''' コンボボックスのスタイルを取得／設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - 表示")> _
    <System.ComponentModel.Description("コンボボックスのスタイルを設定します。")> _
    <System.ComponentModel.DefaultValue(GetType(ComboBoxStyle), "DropDownList")> _
    Public Property DropDownStyle() As System.Windows.Forms.ComboBoxStyle
        Get
            Return _dropDownStyle
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBoxStyle)
            _dropDownStyle = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults to Auto; this class only stores and clones the value.
    ''' </summary>
    Private _showSearchIcon As DataGridViewColumnShowSearchIcon = DataGridViewColumnShowSearchIcon.Auto
    ''' <summary>
    ''' 検索アイコンの表示方法に関する情報を取得／設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - 表示")> _
    <System.ComponentModel.Description("検索アイコンの表示方法を設定します。")> _
    <System.ComponentModel.DefaultValue(GetType(DataGridViewColumnShowSearchIcon), "Auto")> _
    Public Property ShowSearchIcon As DataGridViewColumnShowSearchIcon
        Get
            Return _showSearchIcon
        End Get
        Set(value As DataGridViewColumnShowSearchIcon)
            _showSearchIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to None, and ControlSearchExcute throws for None, so a mode must be chosen before a
    ''' search runs.
    ''' </summary>
    Private _controlSearchMode As ControlSearchModeList = ControlSearchModeList.None
    ''' <summary>
    ''' 検索動作モードを取得／設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - 検索")> _
    <System.ComponentModel.Description("検索動作モードを取得／設定します。")> _
    <System.ComponentModel.DefaultValue(GetType(ControlSearchModeList), "None")> _
    Public Property ControlSearchMode As ControlSearchModeList Implements IControlSearch.ControlSearchMode
        Get
            Return _controlSearchMode
        End Get
        Set(ByVal value As ControlSearchModeList)
            _controlSearchMode = value
        End Set
    End Property


    ''' <summary>
    ''' The same instance is handed to the easy search dialog as its parameters, and the dialog's
    ''' results (cancel flag and selected value) are read back from it after the dialog closes.
    ''' </summary>
    Private _easySearchParams As New EasySearchWindowParams()

    ''' <summary>
    ''' 簡易検索を使用している場合に検索ボックスとのやり取りに使用するパラメータ情報を取得／設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Extend - 検索")> _
    <System.ComponentModel.Description("検索画面とのやり取りに使用するパラメータを設定してください。")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property EasySearchParams() As EasySearchWindowParams Implements IControlSearch.EasySearchParams
        Get
            ' Read-only so the designer fills the existing object via Content serialization rather
            ' than assigning a new one.
            Return _easySearchParams
        End Get
    End Property

    ''' <summary>
    ''' 別スレッドでセットできるように用意しておきます。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Protected WriteOnly Property SetEasySearchParams() As EasySearchWindowParams
        Set(value As EasySearchWindowParams)
            ' The only way to replace the parameters object; Clone uses it because
            ' EasySearchParams has no setter.
            _easySearchParams = value
        End Set
    End Property

#End Region

#Region "メソッドの実装"

    ''' <summary>
    ''' 必須の連動処理を実行するかを判断します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsMustLinkExcute() As Boolean Implements IGridItemLink.IsMustLinkExcute
        ' In Visual Basic, a Nothing string also equals "", so a name set to Nothing also returns
        ' False here.
        If _linkTextColumnName = "" Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' 自動行削除の判定を実装します
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsEmptyValue(ByVal value As Object) As Boolean Implements IDeleteEmptyRows.IsEmptyValue
        ' Returning True when judging is off makes this column report empty for any value.
        If Not (IsJudgeDeleteEmptyRows) Then
            Return True
        End If

        Dim ret As String = ""
        ' A Nothing value stays as "", so with the default IsJudgeDeleteEmptyValue of "" an
        ' unbound or cleared cell counts as empty.
        If Not value Is Nothing Then
            ret = value.ToString()
        End If

        ' Text match against the configured value: if IsJudgeDeleteEmptyValue is "0", a value of
        ' integer 0 gives "0" and returns True, while 10 gives "10" and returns False.
        If ret = IsJudgeDeleteEmptyValue Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' The casts below throw if the column sits in a plain DataGridView or the grid is hosted on a
    ''' form that is not a FormExBase.
    ''' </summary>
    Public Sub ControlSearchExcute() Implements IControlSearch.ControlSearchExcute
        Dim dgv As DataGridViewExBase = CType(DataGridView, DataGridViewExBase)
        Dim fm As FormExBase = CType(dgv.FindForm(), FormExBase)
        Dim bind As BindingSource

        ' Commits the cell being edited so the bound item holds the typed value before the search
        ' reads or overwrites it.
        If (Not dgv.CurrentCell Is Nothing) AndAlso dgv.CurrentCell.IsInEditMode = True Then
            dgv.EndEdit()
        End If

        ' The wait cursor and both suppression flags are set inside the Try so the Finally resets
        ' them even when a branch throws.
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            dgv.CellEnterForceNoEdit = True
            fm.SuspendEnterErrorToolTip = True

            Select Case _controlSearchMode
                Case ControlSearchModeList.EasySearch
                    ' Raising the searching event through the grid lets a handler supply
                    ' UseSearchDataSource; if it leaves that Nothing, the column's own DataSource
                    ' is searched.
                    Dim args As New ColumnControlSearchingEventArgs(Me)
                    dgv.OnColumnControlSearching(args)

                    Using form As New EasySearchWindow

                        If args.UseSearchDataSource Is Nothing Then
                            _easySearchParams.SearchDataSource = DataSource
                        Else
                            _easySearchParams.SearchDataSource = args.UseSearchDataSource
                        End If
                        form.EsParams = _easySearchParams
                        fm.ErrorPopupHide()
                        ' Shown modally with the grid's form as owner; code continues only after
                        ' the dialog closes and has set IsSearchCancel and ResultSelectValue on
                        ' the shared parameters.
                        form.ShowDialog(Me.DataGridView.FindForm())

                        If _easySearchParams.IsSearchCancel = False Then
                            Dim ca As System.Drawing.Point = dgv.CurrentCellAddress
                            ' The target property comes from the current cell's column, found by
                            ' CurrentCellAddress.X, not from this column object.
                            Dim col As System.Windows.Forms.DataGridViewColumn = dgv.Columns(ca.X)

                            ' Checked only after the dialog returns, so a non-BindingSource grid
                            ' fails after the user has made a choice, and the Finally still resets
                            ' the flags.
                            If Not (TypeOf (dgv.DataSource) Is BindingSource) Then
                                Throw New BaseException("簡易検索ではDataGridView.DataSourceにBindingSourceを設定する必要があります", False)
                            End If
                            bind = CType(dgv.DataSource, BindingSource)

                            ' On the new-row placeholder the value cannot be written to
                            ' bind.Current in place, so the last binding item is removed and a
                            ' fresh item is created, filled, and committed.
                            If dgv.CurrentRow.IsNewRow AndAlso dgv.AllowUserToAddRows Then
                                Try
                                    ' Turning off user row adding while the item is replaced stops
                                    ' the grid from adding another placeholder row; the Finally
                                    ' sets it back to True, which is the state this branch
                                    ' required on entry.
                                    dgv.AllowUserToAddRows = False
                                    fm.SuspendEnterErrorToolTip = True
                                    bind.RemoveAt(bind.Count - 1)
                                    Dim newget As Object = bind.AddNew()
                                    SharedReflection.SetProperty(newget, col.DataPropertyName, _easySearchParams.ResultSelectValue)
                                    bind.EndEdit()
                                    dgv.EndEdit()
                                    ' Lets the grid fill default values for the rebuilt row at the
                                    ' original row index, then selects the original cell address
                                    ' again, because replacing the item can move the current cell.
                                    dgv.OnDefaultValuesNeededForce(ca.Y)

                                    dgv.CurrentCell = dgv.Item(ca.X, ca.Y)
                                Finally
                                    dgv.AllowUserToAddRows = True
                                End Try
                            Else
                                ' For an existing row the selected value is written by reflection
                                ' onto the property named by DataPropertyName of the current item,
                                ' then both the binding source and the grid commit it.
                                SharedReflection.SetProperty(bind.Current, col.DataPropertyName, _easySearchParams.ResultSelectValue)
                                bind.EndEdit()
                                dgv.EndEdit()
                            End If

                            ' The error tooltip is enabled again before validation so that an
                            ' error raised by ErrorCheckCell can be shown; the Finally sets it to
                            ' False again anyway.
                            fm.SuspendEnterErrorToolTip = False
                            fm.ErrorPopupHide()
                            dgv.ErrorClearCell(dgv.CurrentCell)

                            ' Stale errors on the cell are cleared and the cell is checked again
                            ' with the new value; a failure is reported through the grid's
                            ' user-edit-error event.
                            If dgv.ErrorCheckCell(dgv.CurrentCellAddress.X, dgv.CurrentCellAddress.Y, True) = False Then
                                Dim cea As New CellUserEditErrorEventArgs(dgv.CurrentCell)
                                dgv.OnCellUserEditError(cea)
                            End If

                            ' The searched event receives the parameters object, so handlers can
                            ' read the selected value and other results from it.
                            Dim args2 As New ColumnControlSearchedEventArgs(Me, _easySearchParams)
                            dgv.OnColumnControlSearched(args2)
                            ' 検索が正しく終了した場合、編集モードに戻す
                            dgv.BeginEdit(True)
                        End If
                    End Using

                ' In this mode a handler on the grid chooses the value; the column only reads
                ' Cancel and SearchValue from the event arguments.
                Case ControlSearchModeList.UserSearch
                    fm.ErrorPopupHide()
                    Dim args As New ColumnUserControlSearchEventArgs(Me)
                    dgv.OnColumnUserControlSearch(args)

                    ' Same write-back, re-validation and return to edit mode as the easy search
                    ' branch, except that no searched event is raised afterwards.
                    If args.Cancel = False Then
                        Dim ca As System.Drawing.Point = dgv.CurrentCellAddress
                        Dim col As System.Windows.Forms.DataGridViewColumn = dgv.Columns(ca.X)

                        ' Unlike the easy search branch, the BindingSource check happens only when
                        ' the handler did not cancel.
                        If Not (TypeOf (dgv.DataSource) Is BindingSource) Then
                            Throw New BaseException("プロジェクト独自の検索ではDataGridView.DataSourceにBindingSourceを設定する必要があります", False)
                        End If
                        bind = CType(dgv.DataSource, BindingSource)

                        ' Same remove-and-add replacement of the placeholder row as in the easy
                        ' search branch, here writing args.SearchValue.
                        If dgv.CurrentRow.IsNewRow AndAlso dgv.AllowUserToAddRows Then
                            Try
                                dgv.AllowUserToAddRows = False
                                fm.SuspendEnterErrorToolTip = True
                                bind.RemoveAt(bind.Count - 1)
                                Dim newget As Object = bind.AddNew()
                                SharedReflection.SetProperty(newget, col.DataPropertyName, args.SearchValue)
                                bind.EndEdit()
                                dgv.EndEdit()
                                dgv.OnDefaultValuesNeededForce(ca.Y)

                                dgv.CurrentCell = dgv.Item(ca.X, ca.Y)
                            Finally
                                dgv.AllowUserToAddRows = True
                            End Try
                        Else
                            SharedReflection.SetProperty(bind.Current, col.DataPropertyName, args.SearchValue)
                            bind.EndEdit()
                            dgv.EndEdit()
                        End If

                        fm.SuspendEnterErrorToolTip = False
                        fm.ErrorPopupHide()
                        dgv.ErrorClearCell(dgv.CurrentCell)

                        If dgv.ErrorCheckCell(dgv.CurrentCellAddress.X, dgv.CurrentCellAddress.Y, True) = False Then
                            Dim cea As New CellUserEditErrorEventArgs(dgv.CurrentCell)
                            dgv.OnCellUserEditError(cea)
                        End If
                        ' 検索が正しく終了した場合、編集モードに戻す
                        dgv.BeginEdit(True)
                    End If

                Case Else
                    ' Reached for None and for any mode other than the two above, so a column left
                    ' at its default mode always throws here.
                    Throw New BaseException("DataGridViewComboBoxColumnExBase.ControlSearchModeには[ " & _controlSearchMode.ToString() & "] は使用できません。", False)
            End Select

        Finally
            ' Runs on both success and exception, so the grid resumes entering edit mode on cell
            ' enter and the form resumes error tooltips.
            dgv.CellEnterForceNoEdit = False
            fm.SuspendEnterErrorToolTip = False

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

#End Region

#Region "要オーバーライド実装"

    ''' <summary>
    ''' 要オーバーライド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' The base Clone copies only the base combo box column settings, so every property added
        ' by this class is copied onto the clone explicitly below; a new property has to be added
        ' here too, or copied columns lose it.
        Dim dataGridViewColumn As DataGridViewComboBoxColumnExBase = CType(MyBase.Clone(), DataGridViewComboBoxColumnExBase)

        dataGridViewColumn.CellTabStop = Me.CellTabStop
        dataGridViewColumn.LinkTextColumnName = Me.LinkTextColumnName
        dataGridViewColumn.IsAutoLink = Me.IsAutoLink
        dataGridViewColumn.IsJudgeDeleteEmptyRows = Me.IsJudgeDeleteEmptyRows
        dataGridViewColumn.IsJudgeDeleteEmptyValue = Me.IsJudgeDeleteEmptyValue
        dataGridViewColumn.IsMustSelect = Me.IsMustSelect
        dataGridViewColumn.IsMultiColumn = Me.IsMultiColumn
        ' The clone receives whatever the property getter returns; no new settings objects are
        ' built here.
        dataGridViewColumn.MultiColumnSetting1 = Me.MultiColumnSetting1
        dataGridViewColumn.MultiColumnSetting2 = Me.MultiColumnSetting2
        dataGridViewColumn.MultiColumnSetting3 = Me.MultiColumnSetting3
        dataGridViewColumn.MultiColumnSetting4 = Me.MultiColumnSetting4
        dataGridViewColumn.DropDownStyle = Me.DropDownStyle
        dataGridViewColumn.ShowSearchIcon = Me.ShowSearchIcon
        dataGridViewColumn.ControlSearchMode = Me.ControlSearchMode
        ' The write-only setter is needed because EasySearchParams is read-only, and the clone
        ' receives the object the getter returns.
        dataGridViewColumn.SetEasySearchParams = Me.EasySearchParams

        Return dataGridViewColumn
    End Function
#End Region

End Class
End Namespace

' A search dialog that receives a parameter object, builds one keyword text box per keyword item
' and one grid column per display item, then narrows the bound list as the user types. Setting
' EsParams runs InitSetting, which resolves the list from a BindingSource or IList, can load item
' definitions from the first row, and builds the fields and columns. Each text change runs
' DoDataSourceFilter. Choosing a row writes the value and bound item back to the parameter object,
' clears IsSearchCancel and closes; any other close leaves IsSearchCancel True as InitSetting set
' it.
Imports System.Windows.Forms
Imports System.Collections
Imports System.Threading
Imports ZenneNo.Forms
Public Class EasySearchWindow
	Inherits FormExBase

	' デリゲート定義
	Public Delegate Sub AutoCompThreadDelegate()
	Public Delegate Sub AutoCompFilterDelegate(ByVal jobNumber As Decimal)

#Region "プライベートメンバ定義"

	''' <summary>
	''' Every search item gets an entry, but KeyWordTextBox stays Nothing for items that are not
	''' keyword members.
	''' </summary>
	Private Class KeyWordItems
		Public KeyWordTextBox As TextBoxExBase = Nothing
		Public ParamItem As EasySearchWindowParamItems = Nothing
		Public Sub New()
		End Sub
	End Class

	Private _esParams As EasySearchWindowParams = Nothing

	Private _paramDataSource As IList = Nothing
    ''' <summary>
    ''' DoDataSourceFilter compares its argument with this value on entry and again before binding
    ''' results, and returns without changing the grid on a mismatch.
    ''' </summary>
    Private _jobNumber As Decimal = 0
    Private _keyWordItemList As New List(Of KeyWordItems)

#End Region

#Region "プロパティー"

	' 簡易検索呼び出し用のパラメータを受け取る
	Public Property EsParams() As EasySearchWindowParams
		Set(ByVal value As EasySearchWindowParams)
			' The field must be assigned first because InitSetting reads _esParams throughout.
			_esParams = value
			InitSetting()
		End Set
		Get
			Return _esParams
		End Get
	End Property

#End Region

#Region "サーチ実行前処理"

	Private Sub KeyWordTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        DoDataSourceFilter(_jobNumber)
	End Sub

	Private Sub AutoCompThreadStart()
		Thread.Sleep(100)
	End Sub

	''' <summary>
	''' Marshals the filter onto the UI thread; AsyncState must hold a boxed Decimal job number or
	''' DirectCast throws.
	''' </summary>
	Private Sub AutoCompThreadCallback(ByVal ar As IAsyncResult)
		Me.Invoke(New AutoCompFilterDelegate(AddressOf DoDataSourceFilter), DirectCast(ar.AsyncState, Decimal))
	End Sub

    Private Sub DoDataSourceFilter(ByVal jobNumber As Decimal)
        If _jobNumber <> jobNumber Then
            Return
        End If
        dgvResult.ErrorClearAll()
        ' Boxes that are Nothing are skipped here, so a form whose keyword boxes are all empty
        ' shows the full list.
        Dim filterList = From item As KeyWordItems In _keyWordItemList Where item.KeyWordTextBox IsNot Nothing AndAlso item.KeyWordTextBox.Text <> ""
        If filterList.ToList.Count = 0 Then
            dgvResult.DataSource = _paramDataSource
            ' Clearing the current cell while focus is in a keyword box keeps a grid row from
            ' looking selected as the user types.
            If Not Me.ActiveControl.Equals(dgvResult) Then
                dgvResult.CurrentCell = Nothing
            End If
            Return
        End If
        ' Keyed by DataPropertyName, so two keyword items with the same property name make Add
        ' throw.
        Dim filterTextDic As New Dictionary(Of String, String) '    /* 「項目名称」、「絞込みキーワードテキスト」 */
        For Each item As KeyWordItems In _keyWordItemList
            If item.ParamItem.IsKeyWordMember Then
                filterTextDic.Add(item.ParamItem.DataPropertyName, Utility.SharedFormat.SearchFormatString(item.KeyWordTextBox.Text))
            End If
        Next
        Dim filterResultValueList As New List(Of Object)
        For Each obj As Object In _paramDataSource
            Dim searchFlag As Boolean = True
            'キーワードのTextBoxに入力のある項目すべてを比較してみる
            For Each item As KeyWordItems In _keyWordItemList
                If item.ParamItem.IsKeyWordMember Then
                    Dim ret As String = Convert.ToString(Utility.SharedReflection.GetProperty(obj, item.ParamItem.DataPropertyName))
                    ret = Utility.SharedFormat.SearchFormatString(ret)
                    ' Matching is a substring test through Like; typing "abc" gives the pattern
                    ' "*abc*", which matches "xxabcyy". Characters such as ?, # or [ in the input
                    ' are read as Like pattern syntax.
                    If Not ret Like "*" & filterTextDic(item.ParamItem.DataPropertyName) & "*" Then
                        ' キーワードのTextBoxに入力のある項目に一つでも該当ない場合検討外
                        searchFlag = False
                        Exit For
                    End If
                End If
            Next
            ' キーワードのTextBoxに入力のある項目で比較し条件に該当した場合
            If searchFlag = True Then
                filterResultValueList.Add(obj)
            End If
        Next
        ' ユーザーの操作によりesParamDataSourceが変わって居る場合処理をキャンセル
        If _jobNumber <> jobNumber Then
            Return
        End If
        ' An empty result binds Nothing rather than an empty list.
        If _paramDataSource.Count = 0 OrElse filterResultValueList.Count = 0 Then
            dgvResult.DataSource = Nothing
        Else
            dgvResult.DataSource = filterResultValueList
        End If
        If Not Me.ActiveControl.Equals(dgvResult) Then
            dgvResult.CurrentCell = Nothing
        End If
    End Sub
#End Region

#Region "コントロールイベント"
	''' <summary>
	''' Only this path marks the search as not cancelled before closing.
	''' </summary>
	Private Sub dgvResult_UserRowSelect(ByVal sender As Object, ByVal e As Forms.UserRowSelectEventArgs) Handles dgvResult.UserRowSelect
		_esParams.IsSearchCancel = False
		_esParams.ResultSelectValue = Utility.SharedReflection.GetProperty(e.selectedRow.DataBoundItem, _esParams.ResultMember)
		_esParams.ResultSelectDataBoundItem = e.selectedRow.DataBoundItem
		Me.Close()
	End Sub

    ''' <summary>
    ''' Entering the grid reselects the current row, and leaving clears the selection, so
    ''' highlighting shows only while the grid has focus.
    ''' </summary>
    Private Sub dgvResult_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles dgvResult.Enter
        If dgvResult.CurrentCell IsNot Nothing Then
            dgvResult.Rows(dgvResult.CurrentCell.RowIndex).Selected = True
        End If
    End Sub

    Private Sub dgvResult_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles dgvResult.Leave
        dgvResult.ClearSelection()
    End Sub


    Private Sub EasySearchWindow_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Closing from Load stops a dialog with nothing to search from staying open.
        If _paramDataSource Is Nothing OrElse _paramDataSource.Count = 0 Then
            MessageBox.Show("検索対象データが存在しません。" & vbCrLf & "簡易検索の実行を取消しました。", "情報", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub

    Private Sub EasySearchWindow_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' The current cell is cleared after focus moves, unless focus landed on the grid.
        FocusControlTop(Me)
        If Not Me.ActiveControl.Equals(dgvResult) Then
            dgvResult.CurrentCell = Nothing
        End If
    End Sub

    Private Sub KeyWordKeyPressEnter(ByVal sender As Object, ByVal e As KeyPressEnterEventArgs)
        ' The handler is attached only to created boxes, so this list always has at least one
        ' entry and First and Last do not throw.
        Dim item = From _item As KeyWordItems In _keyWordItemList Where _item.KeyWordTextBox IsNot Nothing Order By _item.KeyWordTextBox.TabIndex
        Dim CharacterTop As TextBoxExBase = item.First.KeyWordTextBox        ' キーワードの先頭項目
        Dim CharacterEnd As TextBoxExBase = item.Last.KeyWordTextBox         ' キーワードの最終項目
        ' Enter in the last box with no matching rows wraps focus back to the first box instead of
        ' moving on.
        If dgvResult.RowCount = 0 AndAlso sender.Equals(CharacterEnd) Then          ' 最終項目で検索条件表示行数が 0 行の場合、最先頭のコントロールへ飛ばす
            e.MoveCancel = True
            CharacterTop.Focus()
        End If
    End Sub

    ''' <summary>
    ''' addText is a ByRef counter shared across calls; it sets each box's name, TabIndex and row,
    ''' and rises only for keyword items, so other items leave no gap.
    ''' </summary>
    Private Sub AddKeyWordInputField(ByVal item As EasySearchWindowParamItems, ByRef addText As Integer)
        Dim setItem As New KeyWordItems
        setItem.ParamItem = item
        setItem.KeyWordTextBox = Nothing
        _keyWordItemList.Add(setItem)
        If item.IsKeyWordMember Then
            Dim inputText As New TextBoxExBase()
            Me.Controls.Add(inputText)
            inputText.Name = "txtAutoCreate" & addText.ToString()
            inputText.TabIndex = addText
            inputText.Width = 559
            inputText.ControlSetting.ViewItemName = item.Text
            inputText.ImeMode = item.ImeMode
            ' The row top is 46 plus (box height + 4) per earlier keyword field; with addText 2,
            ' the box sits two rows below the first.
            inputText.Location = New Point(208, 46 + (inputText.Height + 4) * addText)
            inputText.Visible = True
            inputText.ControlSetting.ViewItemName = item.Text
            setItem.KeyWordTextBox = inputText
            AddHandler inputText.TextChanged, AddressOf KeyWordTextChanged
            AddHandler inputText.KeyPressEnter, AddressOf KeyWordKeyPressEnter

            ' The label is named after this increment, so its suffix is one more than its text
            ' box's.
            addText += 1
            Dim inputLabel As New LabelExBase()
            Me.Controls.Add(inputLabel)
            inputLabel.Name = "lblAutoCreate" & addText.ToString()
            inputLabel.AutoSize = False
            inputLabel.TextAlign = ContentAlignment.MiddleLeft
            inputLabel.Size = New Size(200, inputText.Height)
            inputLabel.Location = New Point(6, inputText.Top)
            inputLabel.Visible = True
            inputLabel.Text = item.Text
            inputLabel.BackColor = Color.Transparent
            inputLabel.Font = New Font("ＭＳ Ｐゴシック", 9, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
            inputLabel.LabelStyle = LabelExBase.LabelStyleList.CircleRectWithMark
            inputLabel.PatternBackColorA = Color.LightBlue
            inputLabel.PatternBackColorB = Color.SteelBlue
            inputLabel.PatternBorderColorA = Color.SteelBlue
            inputLabel.PatternBorderSizeA = 2
            inputLabel.PatternForeColorA = Color.SteelBlue
            ' The form grows by one row per keyword field.
            Me.Height += inputText.Height + 4
            ' After the increment, 1 means this is the first keyword field, which adds 2 extra
            ' pixels.
            If addText <= 1 Then
                Me.Height += 2
            End If
        End If
    End Sub

    Private Sub AddDataGridViewColumn(ByVal item As EasySearchWindowParamItems)
        If item.IsDisplayMember Then
            Dim tbColumn = New Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase()
            tbColumn.HeaderText = item.Text
            tbColumn.Width = item.Width
            tbColumn.MinimumWidth = item.Width
            tbColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            ' Column names come from the current column count, so they stay unique while columns
            ' are only added.
            tbColumn.Name = "AutoCreateColumn" + dgvResult.Columns.Count.ToString()
            tbColumn.DataPropertyName = item.DataPropertyName
            tbColumn.DefaultCellStyle.Padding = New Padding(2, 0, 2, 0)
            dgvResult.Columns.Add(tbColumn)
        End If
    End Sub

    Private Sub InitSetting()
        If TypeOf _esParams.SearchDataSource Is BindingSource Then
            ' TryCast yields Nothing when the BindingSource wraps something other than an IList;
            ' any other source type leaves _paramDataSource unchanged.
            _paramDataSource = TryCast(CType(_esParams.SearchDataSource, BindingSource).DataSource, IList)
        ElseIf TypeOf _esParams.SearchDataSource Is IList Then
            _paramDataSource = DirectCast(_esParams.SearchDataSource, IList)
        End If

        ' In DataSource bind mode, the first row can supply ResultMember and the search items
        ' through the reader interface.
        If _esParams.SearchBindMode = EasySearchWindowParams.SearchBindModeList.DataSource AndAlso _paramDataSource IsNot Nothing AndAlso _paramDataSource.Count > 0 AndAlso TypeOf _paramDataSource(0) Is Intfs.IEasySearchWindowParamsReader Then
            SetEasySearchWindowParams(DirectCast(_paramDataSource(0), Intfs.IEasySearchWindowParamsReader))
        End If

        ' 初期表示状態
        ' 項目が設定されていれば検索実行を行う
        If dgvResult.Columns.Count = 0 Then
            ' Fields and columns are built only while the grid has no columns, so assigning
            ' EsParams again rebinds data without duplicating inputs.
            dgvResult.AutoGenerateColumns = False
            Dim addText As Integer = 0
            For i As Integer = 0 To _esParams.SearchItems.Count - 1
                Dim item As EasySearchWindowParamItems = EsParams.SearchItems(i)
                AddKeyWordInputField(item, addText)
                AddDataGridViewColumn(item)
            Next
            ' Text boxes take TabIndex values below the item count, so this places the grid after
            ' every box.
            dgvResult.TabIndex = _esParams.SearchItems.Count
            If dgvResult.Columns.Count > 0 Then
                ' The last column fills the remaining grid width.
                dgvResult.Columns(dgvResult.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
        End If

        dgvResult.DataSource = _paramDataSource
        dgvResult.CurrentCell = Nothing

        ' 降りて来た時の初期化
        _esParams.IsSearchCancel = True
        _esParams.ResultSelectValue = Nothing
    End Sub

    Private Sub SetEasySearchWindowParams(ByVal iParam As Intfs.IEasySearchWindowParamsReader)
        Dim setParam As EasySearchWindowCallParams = iParam.ReadEasySearchWindowParams()
        With _esParams
            ' An explicitly set ResultMember takes precedence over the reader's default.
            If _esParams.ResultMember = "" Then
                _esParams.ResultMember = setParam.DefaultResultMember
            End If
            .SetSearchItems(setParam.SearchItems)
        End With
    End Sub

#End Region

End Class

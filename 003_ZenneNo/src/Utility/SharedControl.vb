Namespace Utility

    ''' <summary>
    ''' コントロールを処理するプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedControl

        ''' <summary>
        ''' Each filter is a description|pattern pair; the CSV and text filters add the all-files
        ''' pair second, so their dialogs open on the specific type.
        ''' </summary>
        Private Const FILTER_ALL As String = "すべてのファイル(*.*)|*.*"
        Private Const FILTER_CSV As String = "CSVファイル(*.csv)|*.csv|" & FILTER_ALL
        Private Const FILTER_TXT As String = "テキストファイル(*.txt)|*.txt|" & FILTER_ALL

#Region "キー入力"

        ''' <summary>修飾キーなしでEnterキーが押されたか</summary>
        ''' <param name="e">KeyPressイベントデータ</param>
        Public Shared Function IsKeyPressEnterOnly(ByVal e As KeyPressEventArgs) As Boolean
            ' Keys.Enter is 13, the carriage-return char that KeyPress gives for Enter;
            ' ModifierKeys is read at call time, so Shift+Enter gives False.
            Return e.KeyChar = ChrW(Keys.Enter) AndAlso Control.ModifierKeys = Keys.None
        End Function

        ''' <summary>BackSpace、Enter、Ctrl+Vなどの制御文字のキーか</summary>
        ''' <param name="e">KeyPressイベントデータ</param>
        Public Shared Function IsKeyPressSystemKey(ByVal e As KeyPressEventArgs) As Boolean
            ' True for codes below 32 and for DEL, which covers BackSpace (8), Enter (13) and
            ' Ctrl+V (22).
            Return Char.IsControl(e.KeyChar)
        End Function

        ''' <summary>
        ''' 入力後のShift_JISバイト数がmaxLengthを超えるキーを取り消します。
        ''' </summary>
        ''' <param name="text">現在の文字列</param>
        ''' <param name="maxLength">最大バイト数</param>
        ''' <param name="selectedText">選択中の文字列(入力で置き換えられる)</param>
        ''' <param name="e">KeyPressイベントデータ(取り消し時はHandled=True)</param>
        ''' <param name="isSJis">バイト数で制限する場合True</param>
        ''' <returns>キーを取り消した場合True</returns>
        Public Shared Function MaxLengthSJisKeyPress(ByVal text As String, ByVal maxLength As Integer, ByVal selectedText As String, _
                                                     ByVal e As KeyPressEventArgs, ByVal isSJis As Boolean) As Boolean
            ' Control keys, including a Ctrl+V paste, are never measured here. Otherwise typing
            ' replaces the selection, so the new size is current bytes minus selected bytes plus
            ' the key's bytes: with MaxLength 10 and 10 bytes of text of which 2 are selected, a
            ' 2-byte char gives 10 and passes.
            If Not isSJis OrElse IsKeyPressSystemKey(e) Then Return False

            ' Example: MaxLength 10, text of 9 bytes, nothing selected: "A" passes and "あ" is
            ' refused.
            If SharedString.GetByteCount(text) - SharedString.GetByteCount(selectedText) + SharedString.GetByteCount(e.KeyChar) <= maxLength Then Return False

            ' Handled = True makes the text box drop the char, and True tells the caller the key
            ' was refused.
            e.Handled = True
            Return True
        End Function

        ''' <summary>
        ''' Enterキーで移動した先がIsEnterKeyMoveClick=TrueのボタンならClickさせます。
        ''' </summary>
        ''' <param name="frm">対象フォーム</param>
        Public Shared Sub EnterKeyMoveClick(ByVal frm As Form)
            ' TryCast yields Nothing for any other control type, so nothing happens; when focus is
            ' inside a nested container control, Form.ActiveControl returns that container instead
            ' of the button.
            Dim btn As Forms.ButtonExBase = TryCast(frm.ActiveControl, Forms.ButtonExBase)
            ' PerformClick raises Click only when the button can be selected, so a disabled or
            ' hidden button is skipped.
            If btn IsNot Nothing AndAlso btn.IsEnterKeyMoveClick Then btn.PerformClick()
        End Sub

#End Region

#Region "コントロール走査"

        ''' <summary>子孫のコントロールをすべて返します(親が先、子がその後)。</summary>
        ''' <param name="ctl">親コントロール</param>
        Public Shared Function GetChildControls(ByVal ctl As Control) As IEnumerable(Of Control)
            ' Depth-first: each child comes before its whole subtree, then the next sibling
            ' follows, in Controls order; unlike GetTabOrderControls this enters UserControls, and
            ' the walk runs lazily as the result is enumerated.
            Return ctl.Controls.Cast(Of Control)().SelectMany(Function(c) (New Control() {c}).Concat(GetChildControls(c)))
        End Function

        ''' <summary>
        ''' 子孫のコントロールをタブオーダー順に並べて返します。
        ''' </summary>
        ''' <param name="grp">コントロールコレクションを内包するコントロール(通常はフォーム)</param>
        ''' <remarks>UserControlの中は、UserControl自身がチェックするため含めません。</remarks>
        Public Shared Function GetTabOrderControls(ByVal grp As Control) As SortedDictionary(Of String, Control)
            ' Zero-padded fields compared ordinally sort numerically, and a parent's key prefixes
            ' its children's keys, so each parent precedes its subtree; a TabIndex above 99999
            ' widens its field and sorts out of order.
            Dim list As New SortedDictionary(Of String, Control)(StringComparer.Ordinal)
            AddTabOrderControls(grp, "", list)
            ' Enumerating the dictionary yields the controls in that key order.
            Return list
        End Function

        ''' <summary>
        ''' Recurses with the key just built as the next prefix, so nesting depth shows as extra
        ''' segments.
        ''' </summary>
        Private Shared Sub AddTabOrderControls(ByVal grp As Control, ByVal parentKey As String, ByVal list As SortedDictionary(Of String, Control))
            For i As Integer = 0 To grp.Controls.Count - 1
                Dim ctl As Control = grp.Controls(i)
                ' The key is the TabIndex path from the top, e.g. "00002.00000/00001.00003/" for the
                ' TabIndex 1 child of the TabIndex 2 panel. The collection index keeps equal
                ' TabIndex values apart.
                Dim key As String = String.Format("{0}{1:D5}.{2:D5}/", parentKey, ctl.TabIndex, i)
                ' Add throws on a duplicate key; the position i separates siblings and the prefix
                ' separates levels.
                list.Add(key, ctl)
                ' The UserControl itself is still listed; only its children are skipped, and
                ' TypeOf also stops at classes derived from UserControl.
                If Not TypeOf ctl Is UserControl Then AddTabOrderControls(ctl, key, list)
            Next
        End Sub

#End Region

#Region "エラーチェック・連携"

        ''' <summary>コントロールの自動エラーチェックを行う必要があるか</summary>
        ''' <param name="ctl">対象コントロール</param>
        ''' <param name="setting">エラーチェック設定</param>
        ''' <param name="isReadOnly">コントロールが読取専用の場合True</param>
        Public Shared Function IsNeedControlAutoCheck(ByVal ctl As Control, ByVal setting As Errors.InputErrorSetting, _
                                                      Optional ByVal isReadOnly As Boolean = False) As Boolean
            ' Same order as DataGridViewExBase.ErrorCheckAll uses for the grid itself.
            If setting.RunErrorCheck = EnumType.ControlErrorCheckMode.NoCheck Then Return False
            ' Control.Visible reads False under any hidden parent, so a control on a hidden panel
            ' or on an unselected tab page counts as hidden.
            If Not ctl.Visible AndAlso Not setting.IsErrorCheckForHide Then Return False
            ' Enabled likewise reads False under a disabled parent.
            If Not ctl.Enabled AndAlso Not setting.IsErrorCheckForDisabled Then Return False
            ' ReadOnly is not a Control member, so the caller passes it; the default False skips
            ' this test.
            If isReadOnly AndAlso Not setting.IsErrorCheckForReadOnly Then Return False
            Return True
        End Function

        ''' <summary>連携コントロールのEnabledを対象コントロールに合わせます。</summary>
        ''' <param name="ctl">対象コントロール</param>
        ''' <param name="links">連携コントロールの設定</param>
        Public Shared Sub LinkEnabledExcute(ByVal ctl As Control, ByVal links As List(Of Forms.LinkControlSetteing))
            ' ctl.Enabled is read at the time of the call, so call this after ctl changes; links
            ' with no control or with LinkEnabled False are skipped, and a ctl disabled only
            ' through its parent still passes False on.
            For Each link As Forms.LinkControlSetteing In links
                If link.LinkControl IsNot Nothing AndAlso link.LinkEnabled Then link.LinkControl.Enabled = ctl.Enabled
            Next
        End Sub

        ''' <summary>連携コントロールのVisibleを対象コントロールに合わせます。</summary>
        ''' <param name="ctl">対象コントロール</param>
        ''' <param name="links">連携コントロールの設定</param>
        Public Shared Sub LinkEnabledVisible(ByVal ctl As Control, ByVal links As List(Of Forms.LinkControlSetteing))
            ' Same for Visible, gated by LinkVisible; ctl.Visible reads False before its form is
            ' shown or under a hidden parent, and that False is copied.
            For Each link As Forms.LinkControlSetteing In links
                If link.LinkControl IsNot Nothing AndAlso link.LinkVisible Then link.LinkControl.Visible = ctl.Visible
            Next
        End Sub

#End Region

#Region "ダイアログ"

        ''' <summary>指定のファイルダイアログを表示します。</summary>
        ''' <param name="dlg">使用するダイアログ</param>
        ''' <param name="path">初期表示するパス</param>
        ''' <returns>選択したパス(キャンセル時は空文字)</returns>
        Public Shared Function ShowOpenFileDialog(ByVal dlg As Forms.OpenFileDialogExBase, ByVal path As String) As String
            ' The component's dialog keeps its own filter and is not disposed here, unlike the
            ' variants that create one per call.
            Return ShowFileDialog(dlg.MyOpenFileDialog, path)
        End Function

        ''' <summary>すべてのファイルを対象に開くファイルを選択します。</summary>
        ''' <param name="path">初期表示するパス</param>
        ''' <returns>選択したパス(キャンセル時は空文字)</returns>
        Public Shared Function ShowOpenFileDialogAll(ByVal path As String) As String
            Return ShowNewFileDialog(New OpenFileDialog, FILTER_ALL, path)
        End Function

        ''' <summary>CSVファイルを対象に開くファイルを選択します。</summary>
        ''' <param name="path">初期表示するパス</param>
        ''' <returns>選択したパス(キャンセル時は空文字)</returns>
        Public Shared Function ShowOpenFileDialogCsv(ByVal path As String) As String
            ' The CSV pair comes first, so the dialog lists only .csv files until the user
            ' switches.
            Return ShowNewFileDialog(New OpenFileDialog, FILTER_CSV, path)
        End Function

        ''' <summary>テキストファイルを対象に開くファイルを選択します。</summary>
        ''' <param name="path">初期表示するパス</param>
        ''' <returns>選択したパス(キャンセル時は空文字)</returns>
        Public Shared Function ShowOpenFileDialogTxt(ByVal path As String) As String
            Return ShowNewFileDialog(New OpenFileDialog, FILTER_TXT, path)
        End Function

        ''' <summary>指定の保存ファイルダイアログを表示します。</summary>
        ''' <param name="dlg">使用するダイアログ</param>
        ''' <param name="path">初期表示するパス</param>
        ''' <returns>選択したパス(キャンセル時は空文字)</returns>
        Public Shared Function ShowSaveFileDialog(ByVal dlg As Forms.SaveFileDialogExBase, ByVal path As String) As String
            ' Like ShowOpenFileDialog: the component's dialog keeps its settings and is not
            ' disposed.
            Return ShowFileDialog(dlg.MySaveFileDialog, path)
        End Function

        ''' <summary>すべてのファイルを対象に保存先ファイルを選択します。</summary>
        ''' <param name="path">初期表示するパス</param>
        ''' <returns>選択したパス(キャンセル時は空文字)</returns>
        Public Shared Function ShowSaveFileDialogAll(ByVal path As String) As String
            Return ShowNewFileDialog(New SaveFileDialog, FILTER_ALL, path)
        End Function

        ''' <summary>CSVファイルを対象に保存先ファイルを選択します。</summary>
        ''' <param name="path">初期表示するパス</param>
        ''' <returns>選択したパス(キャンセル時は空文字)</returns>
        Public Shared Function ShowSaveFileDialogCsv(ByVal path As String) As String
            ' A new save dialog for each call, opening on the CSV filter.
            Return ShowNewFileDialog(New SaveFileDialog, FILTER_CSV, path)
        End Function

        ''' <summary>テキストファイルを対象に保存先ファイルを選択します。</summary>
        ''' <param name="path">初期表示するパス</param>
        ''' <returns>選択したパス(キャンセル時は空文字)</returns>
        Public Shared Function ShowSaveFileDialogTxt(ByVal path As String) As String
            Return ShowNewFileDialog(New SaveFileDialog, FILTER_TXT, path)
        End Function

        ''' <summary>指定のフォルダ選択ダイアログを表示します。</summary>
        ''' <param name="dlg">使用するダイアログ</param>
        ''' <param name="path">初期表示するフォルダ</param>
        ''' <returns>選択したフォルダ(キャンセル時は空文字)</returns>
        Public Shared Function ShowFolderBrowserDialog(ByVal dlg As Forms.FolderBrowserDialogExBase, ByVal path As String) As String
            ' The component's dialog keeps its settings, such as ShowNewFolderButton, and is not
            ' disposed.
            Return ShowFolderDialog(dlg.MyFolderBrowserDialog, path)
        End Function

        ''' <summary>読込元フォルダを選択します(新しいフォルダは作成できません)。</summary>
        ''' <param name="path">初期表示するフォルダ</param>
        ''' <returns>選択したフォルダ(キャンセル時は空文字)</returns>
        Public Shared Function ShowFolderBrowserDialogRead(ByVal path As String) As String
            ' Using disposes the dialog even though Return leaves from inside the block.
            Using dlg As New FolderBrowserDialog With {.ShowNewFolderButton = False}
                Return ShowFolderDialog(dlg, path)
            End Using
        End Function

        ''' <summary>書込先フォルダを選択します(新しいフォルダを作成できます)。</summary>
        ''' <param name="path">初期表示するフォルダ</param>
        ''' <returns>選択したフォルダ(キャンセル時は空文字)</returns>
        Public Shared Function ShowFolderBrowserDialogWrite(ByVal path As String) As String
            ' Differs from the read variant only by showing the new-folder button.
            Using dlg As New FolderBrowserDialog With {.ShowNewFolderButton = True}
                Return ShowFolderDialog(dlg, path)
            End Using
        End Function

        ''' <summary>作成したファイルダイアログにフィルタを設定して表示し、破棄します。</summary>
        Private Shared Function ShowNewFileDialog(ByVal dlg As FileDialog, ByVal filter As String, ByVal path As String) As String
            ' Disposes the dialog it is given, so that dialog must not be reused; all callers are
            ' in this class, as the method is private, and each passes New.
            Using dlg
                dlg.Filter = filter
                Return ShowFileDialog(dlg, path)
            End Using
        End Function

        ''' <summary>パスのフォルダとファイル名を初期表示してファイルダイアログを表示します。</summary>
        Private Shared Function ShowFileDialog(ByVal dlg As FileDialog, ByVal path As String) As String
            ' A Nothing path throws on Length; "" leaves InitialDirectory and FileName as they
            ' are.
            If path.Length <> 0 Then
                ' Text that is not a valid path is ignored, as in OpenFileDialogExBase.ShowDialog,
                ' and the dialog opens with its own settings.
                Try
                    ' "C:\work\in.csv" gives folder C:\work and name in.csv; a path ending in a
                    ' separator gives an empty name.
                    dlg.InitialDirectory = System.IO.Path.GetDirectoryName(path)
                    dlg.FileName = System.IO.Path.GetFileName(path)
                Catch ex As ArgumentException
                End Try
            End If

            ' Cancel and closing the window both return "", so callers test for an empty result.
            If dlg.ShowDialog() <> DialogResult.OK Then Return ""
            Return dlg.FileName
        End Function

        ''' <summary>フォルダを初期選択してフォルダ選択ダイアログを表示します。</summary>
        Private Shared Function ShowFolderDialog(ByVal dlg As FolderBrowserDialog, ByVal path As String) As String
            ' There is no empty check here, unlike in ShowFileDialog: any string, "" included,
            ' becomes the start folder.
            dlg.SelectedPath = path
            If dlg.ShowDialog() <> DialogResult.OK Then Return ""
            ' After OK this is the user's choice, not the path passed in.
            Return dlg.SelectedPath
        End Function

#End Region

    End Class

End Namespace

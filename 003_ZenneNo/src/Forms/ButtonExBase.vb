' Extends Button with a keyboard shortcut that fires a click, exit and clear shortcuts, and ways
' of running the click handlers behind a wait window. Through ILinkControl it also raises change
' events whenever Enabled or Visible is set. OnClick is the hub of the class: it blocks re-entry
' with _isClickNow, optionally shows a wait cursor, and handles the exit and clear cases without
' ever raising Click. Otherwise it raises ClickBefore and then runs the base click in one of three
' ways: directly, inside a BackgroundWorkerWaitWindow (whose WaitWindowDoWork event raises
' ClickForWaitThreadRun), or from the Shown handler of a modal WaitWindow. The WaitWindow* members
' act on the wait-window field that OnClick assigns for the current mode, so they only work while
' a click is running.
Option Strict On


Imports System.ComponentModel
Imports ZenneNo.Exceptions
Imports ZenneNo.Intfs
Imports System.Windows.Forms
Imports System.Drawing


Namespace Forms

    <ToolboxBitmap(GetType(Button))>
    Public Class ButtonExBase
        Inherits Button
        Implements ILinkControl

        '*******************************************************************************
        'リンクコントロールと関連機能(★ILinkControlをImplementsすること)
        '
        Public Event EnabledAnyChanged(sender As Object, e As EventArgs) Implements ILinkControl.EnabledAnyChanged
        Public Event VisibleAnyChanged(sender As Object, e As EventArgs) Implements ILinkControl.VisibleAnyChanged

        ''' <summary>
        ''' 「Enabled」プロパティの変更通知を任意のタイミングで行います
        ''' </summary>
        ''' <param name="e"></param>
        Protected Friend Sub OnEnabledAnyChanged(e As EventArgs) Implements ILinkControl.OnEnabledAnyChanged
            ' In the designer no notification is raised, so linked controls are not changed while
            ' a form is being edited.
            If Me.DesignMode Then Exit Sub
            RaiseEvent EnabledAnyChanged(Me, e)
        End Sub

        ''' <summary>
        ''' 「Visible」プロパティの変更通知を任意のタイミングで行います
        ''' </summary>
        ''' <param name="e"></param>
        Protected Friend Sub OnVisibleAnyChanged(e As EventArgs) Implements ILinkControl.OnVisibleAnyChanged
            If Me.DesignMode Then Exit Sub
            RaiseEvent VisibleAnyChanged(Me, e)
        End Sub

        ''' <summary>
        ''' リンクコントロール連動情報設定
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True)>
        <Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。")>
        <Category("Extend - 動作")>
        <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property LinkControl() As List(Of LinkControlSetteing) Implements ILinkControl.LinkControl
            Get
                ' The list is created together with the field and never replaced, which is what
                ' Content serialization needs: the designer writes its items rather than a new
                ' list.
                Return _linkControl
            End Get
        End Property


        '*******************************************************************************
        'Enabled,Visibleプロパティ時に▲ならば連動処理(★linkControlをC/Rすること)
        '転記：ButtonExBase,LabelExBase,TextBoxExBaseの３クラスにも同じものがあるため同期すること
        '
        Public Shadows Property Enabled As Boolean Implements ILinkControl.Enabled
            Get
                Return MyBase.Enabled
            End Get
            Set(value As Boolean)
                ' Because the property uses Shadows, the notification only fires when it is set
                ' through a ButtonExBase or ILinkControl reference. Setting it through a Control
                ' reference goes straight to the base property and raises nothing. The event fires
                ' on every set, even when the value is unchanged.
                MyBase.Enabled = value
                OnEnabledAnyChanged(New EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' The same rules as Enabled apply here: the notification is raised on every set, and only
        ''' through a ButtonExBase or ILinkControl reference.
        ''' </summary>
        Public Shadows Property Visible As Boolean Implements ILinkControl.Visible
            Get
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
                OnVisibleAnyChanged(New EventArgs)
            End Set
        End Property


        '******************************************************************************
        ''' <summary>
        ''' クリック時動作(待ち処理)イベントデリゲート
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Delegate Sub ClickForWaitThreadRunEventHandler(ByVal sender As Object, e As ClickForWaitThreadRunEventArgs)

        ''' <summary>
        ''' クリック時動作(待ち処理)イベント呼び出し
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ClickForWaitThreadRun As ClickForWaitThreadRunEventHandler


        '******************************************************************************
        ''' <summary>
        ''' クリック時，待ち処理前に動作させるためのデリゲート定義
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Delegate Sub ClickBeforeEventHandler(ByVal sender As Object, e As ButtonClickBeforeEventArgs)

        ''' <summary>
        ''' クリック時，待ち処理前に動作させるイベント呼び出し
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ClickBefore As ClickBeforeEventHandler


        '******************************************************************************
        'WaitWindowThread用変数と関連処理
        '
        Private WithEvents _waitWindowNewThread As BackgroundWorkerWaitWindow
        ''' <summary>
        ''' These fields are assigned only in OnClick, for the mode in use. Because they are
        ''' declared WithEvents, that assignment is what connects
        ''' waitWindowNewThread_WaitWindowDoWork and waitWindowMainThread_Shown.
        ''' </summary>
        Private WithEvents _waitWindowMainThread As WaitWindow

        '*** END ********************************************************************


        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The values match the System.Windows.Forms.Keys codes (F1 is 112, Escape 27, Return 13),
        ''' so FormKeyDown can cast e.KeyCode straight to this enum; escKey is an alias of Esc.
        ''' </summary>
        Public Enum OnClickKeys
            None = 0
            F1 = 112
            F2 = 113
            F3 = 114
            F4 = 115
            F5 = 116
            F6 = 117
            F7 = 118
            F8 = 119
            F9 = 120
            F10 = 121
            F11 = 122
            F12 = 123
            Esc = 27
            escKey = Esc
            Enter = 13
        End Enum

        ''' <summary>
        ''' Mode 1 runs the click inside a BackgroundWorkerWaitWindow. Mode 2 runs it on the UI
        ''' thread from the Shown handler of a modal WaitWindow.
        ''' </summary>
        Public Enum ShowWaitWindowList
            None = 0                '表示なし
            DispForNewJobIsMain = 1 '非同期呼出し、ClickイベントがメインJOB
            DispForMainJobIsMain = 2 '同一スレッド更新、ClickイベントがメインJOB
        End Enum

        Public Enum ClickWaitActions
            None = 0
            WaitCursor = 1
        End Enum


        '***********************************************************************
        Dim _onClickKey As OnClickKeys = OnClickKeys.None
        Dim _isOnClickCtrlKey As Boolean = False    '補助：Ctrlキーが押されていなければならない
        Dim _isOnClickShiftKey As Boolean = False   '補助：Shiftキーが押されていなければならない
        Dim _onClickKeyWithFocus As Boolean = True
        Dim _isExitButton As Boolean = False
        Dim _isClearButton As Boolean = False
        Dim _InputAreaSetting As New List(Of ButtonInputAreaSetting)
        Dim _linkControl As New List(Of LinkControlSetteing)
        Dim _showWaitWindow As ShowWaitWindowList = ShowWaitWindowList.None
        Dim _isEnterKeyMoveClick As Boolean = False 'Trueならば直前タブオーダーからEnterキーでエラーチェックOK時にClick処理を生成する
        Dim _clickWaitAction As ClickWaitActions = ClickWaitActions.None
        Dim _isClickNow As Boolean = False 'クリック中：ボタンON複数になった場合などエラーとするためのフラグ

        ''' <summary>
        ''' 押された場合Clickイベントを発生させるキー(キーデフォルト:None)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作")>
        <DefaultValue(GetType(OnClickKeys), "None")>
        <Browsable(True)>
        <Description("指定されたキーが押された場合にClickイベントを生成します。この機能を使用するには、フォームのKeyPreviewをTrueに設定してください。また、Ctrl・Shiftキーも別プロパティで設定することが可能です")>
        Public Property OnClickKey() As OnClickKeys
            Get
                Return _onClickKey
            End Get
            Set(ByVal value As OnClickKeys)
                ' Changing the key does not attach or detach the form's KeyDown handler; only
                ' AddHandlerFormKeyDown does that.
                _onClickKey = value

            End Set
        End Property

        ''' <summary>
        ''' OnClickCtrlKeyプロパティもTrueならばCtrlキーが押されたときのみClickイベントは発生します(デフォルト:False)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作")>
        <DefaultValue(False)>
        <Browsable(True)>
        <Description("OnClickKeyプロパティの補助項目です。Trueに設定することでCtrlキーが押された場合にだけClickイベントを生成します。")>
        Public Property OnClickCtrlKey() As Boolean
            Get
                Return _isOnClickCtrlKey
            End Get
            Set(ByVal value As Boolean)
                _isOnClickCtrlKey = value

            End Set
        End Property

        ''' <summary>
        ''' OnClickShiftKeyプロパティもTrueならばShiftキーが押されたときのみClickイベントは発生します(デフォルト:False)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作")>
        <DefaultValue(False)>
        <Browsable(True)>
        <Description("OnClickKeyプロパティの補助項目です。Trueに設定することでShiftキーが押された場合にだけClickイベントを生成します。")>
        Public Property OnClickShiftKey() As Boolean
            Get
                Return _isOnClickShiftKey
            End Get
            Set(ByVal value As Boolean)
                _isOnClickShiftKey = value

            End Set
        End Property


        ''' <summary>
        ''' OnClickKeyプロパティを設定している場合，指定キーが押された時「フォーカスを強制Focus設定する」場合True(デフォルト:True)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作")>
        <DefaultValue(True)>
        <Browsable(True)>
        <Description("[ OnClickKey ]プロパティを設定している場合に指定キーが押されたらフォーカスをボタンに設定する場合はTrueを設定します。")>
        Public Property OnClickKeyWithFocus() As Boolean
            Get
                Return _onClickKeyWithFocus
            End Get
            Set(value As Boolean)
                _onClickKeyWithFocus = value
            End Set
        End Property


        ''' <summary>
        ''' ボタンクリックで画面終了(デフォルト:False)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作")>
        <DefaultValue(False)>
        <Browsable(True)>
        <Description("ボタンをクリックした時に画面を終了させる場合はTrueを設定してください。")>
        Public Property IsExitButton() As Boolean
            Get
                Return _isExitButton
            End Get
            Set(value As Boolean)
                _isExitButton = value
            End Set
        End Property


        ''' <summary>
        ''' ボタンクリックで画面クリア(デフォルト:False)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作")>
        <DefaultValue(False)>
        <Browsable(True)>
        <Description("ボタンをクリックした時に画面をクリアさせる場合はTrueを設定してください。")>
        Public Property IsClearButton() As Boolean
            Get
                Return _isClearButton
            End Get
            Set(value As Boolean)
                _isClearButton = value
            End Set
        End Property

        ''' <summary>
        ''' 入力エリア更新時の設定(一括）
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作")>
        <Browsable(True)>
        <Description("入力エリア変更時のプロパティ変更などの連携情報を設定します。主な設定イメージは、対象となるパネルを設定してそのパネルが有効になった場合にTextプロパティなど変更するか設定します。")>
        <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property InputAreaSetting() As List(Of ButtonInputAreaSetting)
            Get
                Return _InputAreaSetting
            End Get
        End Property


        ''' <summary>
        ''' 押された場合に待ち画面を表示するならばプロパティ通り，None以外で待ち画面を表示(デフォルト:None)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作")>
        <DefaultValue(GetType(ShowWaitWindowList), "None")>
        <Browsable(True)>
        <Description("ボタンをクリックした時に待ち画面を表示する場合はNone以外を設定してください。")>
        Public Property ShowWaitWindow() As ShowWaitWindowList
            Get
                Return _showWaitWindow
            End Get
            Set(ByVal value As ShowWaitWindowList)
                _showWaitWindow = value
            End Set
        End Property


        ''' <summary>
        ''' EnterキーをTrueにしてもこのコントロールにはEnterキーは送信されない。直前の入力コントロールにフォーカスを移してそのコントロールが許可するEnterキーのタイミングでクリックイベントを生成する(デフォルト:False)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Extend - 動作")>
        <DefaultValue(False)>
        <Browsable(True)>
        <Description("このコントロールの直前タブオーダーの入力可能なコントロールでEnterキーでエラーチェック後にＯＫとなれば自動的にClickイベントを生成する場合はTrueを設定してください。")>
        Public Property IsEnterKeyMoveClick() As Boolean
            Get
                Return _isEnterKeyMoveClick
            End Get
            Set(value As Boolean)
                _isEnterKeyMoveClick = value
            End Set
        End Property

        ''' <summary>
        ''' クリックイベント開始時に、マウスポインタを砂時計にする(デフォルトNONE)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("ボタンをクリックした時に行う待ち合わせ動作を設定します。" & vbCrLf &
                     "WaitCursor：マウスポインタを砂時計に変更")>
        <DefaultValue(GetType(ClickWaitActions), "None")>
        <Browsable(True)>
        <Category("Extend - 表示")>
        Public Property ClickWaitAction() As ClickWaitActions
            Get
                Return _clickWaitAction
            End Get
            Set(value As ClickWaitActions)
                _clickWaitAction = value
            End Set
        End Property


        ''' <summary>
        ''' ボタンが押されて、クリック処理中の時に処理中止する場合は、このメソッドを経由させるブール値をTrueにする
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(False)>
        <Browsable(False)>
        Public Property WaitWindowCancel() As Boolean
            Get
                ' Outside a click the getter returns False whatever the mode. During a click with
                ' mode None it throws.
                If _isClickNow = False Then Return False 'クリック中でないならばなにもすることなし（エラー）

                Select Case _showWaitWindow
                    Case ShowWaitWindowList.DispForNewJobIsMain
                        ' Mode 1 reaches the flag through accessor methods; mode 2 reaches it
                        ' through the window's JobCancel property.
                        Return Me._waitWindowNewThread.GetCancel()
                    Case ShowWaitWindowList.DispForMainJobIsMain
                        Return Me._waitWindowMainThread.JobCancel
                    Case Else
                        Throw New Exception("WaitWindowCancelは、待ち画面を表示する場合しか操作できません。")
                End Select
            End Get
            Set(value As Boolean)
                ' Outside a click the setter silently ignores the value, unlike the getter's throw
                ' for mode None during a click.
                If _isClickNow = False Then Exit Property 'クリック中でないならばなにもすることなし（エラー）

                Select Case _showWaitWindow
                    Case ShowWaitWindowList.DispForNewJobIsMain
                        Me._waitWindowNewThread.SetCancel(value)
                    Case ShowWaitWindowList.DispForMainJobIsMain
                        Me._waitWindowMainThread.JobCancel = value
                    Case Else
                        Throw New Exception("WaitWindowCancelは、待ち画面を表示する場合しか操作できません。")
                End Select
            End Set
        End Property


        ''' <summary>
        ''' クリック中に表示される待ち処理用のメッセージを動的に変更する場合に使用できます
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue("")>
        <Browsable(False)>
        Public Property WaitWindowMessage() As String
            Get
                ' Outside a click the getter returns an empty string; during a click with mode
                ' None it throws.
                If _isClickNow = False Then Return "" 'クリック中でないならばなにもすることなし（エラー）

                Select Case _showWaitWindow
                    Case ShowWaitWindowList.DispForNewJobIsMain
                        Return Me._waitWindowNewThread.GetMessage
                    Case ShowWaitWindowList.DispForMainJobIsMain
                        Return Me._waitWindowMainThread.Message
                    Case Else
                        Throw New Exception("WaitWindowMessageは、待ち画面を表示する場合しか操作できません。")
                End Select
            End Get
            Set(value As String)
                If _isClickNow = False Then Exit Property 'クリック中でないならばなにもすることなし（エラー）

                Select Case _showWaitWindow
                    Case ShowWaitWindowList.DispForNewJobIsMain
                        Me._waitWindowNewThread.SetMessage(value)
                    Case ShowWaitWindowList.DispForMainJobIsMain
                        Me._waitWindowMainThread.Message = value
                        ' In mode 2 the click is running on the UI thread inside the Shown
                        ' handler, so the new text is painted only because of this explicit
                        ' Refresh.
                        Me._waitWindowMainThread.Refresh()
                    Case Else
                        Throw New Exception("WaitWindowMessageは、待ち画面を表示する場合しか操作できません。")
                End Select
            End Set
        End Property


        '********************************************************************************
        'クリック中の原則非同期処理実行中の待ち画面制御メソッド
        '
        Public Sub WaitWindowLoad()
            Dim _normalType As ShowWaitWindowList

            _normalType = Me.ShowWaitWindow
            ' Only mode 1 is accepted. The call also needs a running click, because
            ' _waitWindowNewThread is assigned only in OnClick, and it needs the owning form to be
            ' a FormExBase for the CType.
            If _normalType = ShowWaitWindowList.DispForNewJobIsMain Then
                Me._waitWindowNewThread.ShowJobIsMainThread(CType(Me.FindForm, FormExBase))
            Else
                Throw New BaseException("WaitWindowLoadメソッドは、[ ShowWaitWindow = DispForNewJobIsMain ]の場合のみ使用可能です", False)
            End If
        End Sub


        Public Sub WaitWindowClose()
            ' Mode None does nothing. Mode 2 only hides the window; the Shown handler's Finally is
            ' what closes it and ends ShowDialog.
            Select Case ShowWaitWindow
                Case ShowWaitWindowList.DispForNewJobIsMain
                    If Me._waitWindowNewThread IsNot Nothing Then
                        Me._waitWindowNewThread.CloseWindow()
                    End If
                Case ShowWaitWindowList.DispForMainJobIsMain
                    If Me._waitWindowMainThread IsNot Nothing Then
                        Me._waitWindowMainThread.Hide()
                    End If
            End Select
        End Sub

        Public Sub WaitWindowHide()
            Select Case ShowWaitWindow
                Case ShowWaitWindowList.DispForNewJobIsMain
                    If Me._waitWindowNewThread IsNot Nothing Then
                        Me._waitWindowNewThread.HideWindow()
                    End If
                Case ShowWaitWindowList.DispForMainJobIsMain
                    If Me._waitWindowMainThread IsNot Nothing Then
                        Me._waitWindowMainThread.Hide()
                    End If
            End Select

            ' Once the wait window is hidden, the owning form is activated again so it regains
            ' focus.
            Me.FindForm.Activate()
        End Sub

        Public Sub WaitWindowShow()
            Select Case ShowWaitWindow
                Case ShowWaitWindowList.DispForNewJobIsMain
                    If Me._waitWindowNewThread IsNot Nothing Then
                        Me._waitWindowNewThread.ShowWindow()
                    End If
                Case ShowWaitWindowList.DispForMainJobIsMain
                    If Me._waitWindowMainThread IsNot Nothing Then
                        ' Makes a hidden mode-2 window visible again.
                        Me._waitWindowMainThread.Visible = True
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' プログレスバーの最大時と現在の進捗を設定する事が出来る
        ''' </summary>
        ''' <param name="max"></param>
        ''' <remarks></remarks>
        Public Sub WaitWindowSetPgBarMaximum(max As Integer)
            ' Sets the progress bar maximum in whichever wait window the current mode uses; with
            ' mode None nothing happens.
            Select Case ShowWaitWindow
                Case ShowWaitWindowList.DispForNewJobIsMain
                    If Me._waitWindowNewThread IsNot Nothing Then
                        Me._waitWindowNewThread.SetPgBarMaximum(max)
                    End If
                Case ShowWaitWindowList.DispForMainJobIsMain
                    If Me._waitWindowMainThread IsNot Nothing Then
                        Me._waitWindowMainThread.MyProgressBar.Maximum = max
                    End If
            End Select
        End Sub

        Public Sub WaitWindowSetPgBarMaximum()
            ' This parameterless overload advances progress by one step rather than setting a
            ' maximum. In mode 2 it stops at Maximum: with Maximum 10 and Value 10 nothing
            ' changes.
            Select Case ShowWaitWindow
                Case ShowWaitWindowList.DispForNewJobIsMain
                    If Me._waitWindowNewThread IsNot Nothing Then
                        Me._waitWindowNewThread.SetPgBarNext()
                    End If
                Case ShowWaitWindowList.DispForMainJobIsMain
                    If Me._waitWindowMainThread IsNot Nothing Then
                        If Me._waitWindowMainThread.MyProgressBar.Maximum > Me._waitWindowMainThread.MyProgressBar.Value Then
                            Me._waitWindowMainThread.MyProgressBar.Value += 1
                        End If
                    End If
            End Select
        End Sub

        '*******************************************************************************
        'クリック
        '
        Protected Overrides Sub OnClick(e As EventArgs)
            Dim formex As FormExBase
            Dim target As InputAreaPanelsSetting
            Dim beforeArgs As ButtonClickBeforeEventArgs

            ' This blocks re-entry while a click is running, for example a second click or key
            ' press reaching OnClick while a mode-2 ShowDialog is pumping messages.
            If Me._isClickNow = True Then Exit Sub 'クリック中ならばすぐに返る

            Try
                '**********************************************************************
                'マウスのクリック動作中にクリックイベントが発生した時のエラーとする設定
                'TryCatchFinallyで挟んでクリック中動作を設定
                '
                _isClickNow = True 'ボタン連打でしている場合の対処（Trueならば即時戻る）

                Select Case _clickWaitAction
                    Case ClickWaitActions.WaitCursor
                        ' The cursor is set on the top-level form, not the button, so it shows
                        ' over the whole window.
                        Me.TopLevelControl.Cursor = Cursors.WaitCursor
                End Select

                '**********************************************************************
                '実施確認のため，IsExitButton/IsClearButtonならば強制的に動作する(ビジネスルール外動作)
                'Closeならばこれ以降は動作しないが，Firstコントロールへ移動するならば動作継続する
                '
                If _isExitButton = True Then
                    ' An exit button closes the form and never raises Click or ClickBefore; the
                    ' Finally still runs and restores the cursor.
                    Me.FindForm.Close()
                    Exit Sub
                End If
                If _isClearButton = True Then
                    ' A clear button needs the form to be a FormExBase. When the form is tracking
                    ' user modifications and the active input area is marked as a target, a True
                    ' result from MyControlUserModified stops the clear. Otherwise the form steps
                    ' back with InputAreaMoveBack. Click is never raised.
                    formex = CType(Me.FindForm, FormExBase)
                    If formex.UserModifiedMode <> FormExBase.UserModifiedModeList.None Then
                        target = formex.GetActiveInputAreaSetting()
                        If target IsNot Nothing Then
                            If target.IsUserModifiedTarget = True Then
                                If formex.MyControlUserModified(target.InputPanel, FormExBase.UserModifiedMsgList.ClearMsg) = True Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If

                    formex.InputAreaMoveBack()
                    Exit Sub
                End If


                '**********************************************************************
                '全ての画面有効化よりも前に「絶対に実行したい前処理があるならば，ここに記述する
                '無効化している画面で使用することはまずないであろう
                ' Only a clear button needs a FormExBase: on a plain Form (MsgBoxForm) formex is
                ' Nothing and ClickBefore gets no wait setting.
                formex = TryCast(Me.FindForm, FormExBase)
                beforeArgs = New ButtonClickBeforeEventArgs(formex?.WaitWinSetting)
                ' ClickBefore is raised in every mode, including None, before any wait window
                ' exists, so its handlers can still adjust WaitWinSetting.
                RaiseEvent ClickBefore(Me, beforeArgs)

                '*****************************************************************
                '実行スレッド(WaitWindow操作,ClickEvent実施)とメインスレッド制御を上手く
                '実現する方法
                '
                With Me
                    Select Case _showWaitWindow
                        ' Mode 1 raises the Click event inside the Using block. Any exception
                        ' closes the wait window first and is then rethrown wrapped in a
                        ' BaseException.
                        Case ShowWaitWindowList.DispForNewJobIsMain
                            'WaitWindowで実行しており，ClickEvent処理後の次の処理は
                            'メインスレッドでの画面処理再開のため，次の処理画面を表示するくらいのもの
                            'そのため，Exceptionさえ発生しなければ，WaitWindowClose,フォーカス設定のみ
                            '
                            '非同期中にエラーはメインバークラスでコントロール
                            '
                            Using waitWindowNewThread As New BackgroundWorkerWaitWindow
                                ' The field is assigned first so that its WithEvents DoWork
                                ' handler is connected before the click can trigger any work.
                                _waitWindowNewThread = waitWindowNewThread
                                Try
                                    MyBase.OnClick(e)
                                Catch ex As Exception
                                    .WaitWindowClose()
                                    Throw New BaseException(ex, True)
                                Finally
                                    'CallBackが発動していない場合，Closeを入れる必要あり
                                    'Focus設定では動作しないが，以後の設定処理はすべて実施
                                    ' The click may already have closed the form (SSS does on every
                                    ' path), leaving the button without one.
                                    Me.FindForm()?.Activate()
                                End Try
                            End Using

                        ' Mode 2 needs the form to be a FormExBase, because formex.WaitWinSetting
                        ' is dereferenced. The order matters: assign the field so Shown is
                        ' connected, initialise the window, then ShowDialog, which blocks until
                        ' the Shown handler closes the window.
                        Case ShowWaitWindowList.DispForMainJobIsMain
                            'clickBeforeEvent実行後なので，待ち画面起動を開始する
                            'ShowEventの中でclickイベントしているため，下記の順序で設定必須
                            '
                            Using waitWindowMainThread As New WaitWindow
                                _waitWindowMainThread = waitWindowMainThread

                                formex.WaitWinSetting.InitForm(waitWindowMainThread) 'プロパティ利用可能とする
                                waitWindowMainThread.ShowDialog(formex)
                            End Using

                        Case Else
                            ' Mode None raises Click directly, with no wait window.
                            MyBase.OnClick(e)
                    End Select
                End With

            Finally
                ' Reset before the cursor is restored, so a new click is accepted as soon as this
                ' one unwinds, even after an exception.
                _isClickNow = False '一度クリック中ならば即時戻り

                '*************************************************************************
                'マウスのクリック動作中にクリックイベントが発生した時のエラーとする設定
                'TryCatchFinallyで挟んでのクリック中動作を設定
                '
                Select Case _clickWaitAction
                    Case ClickWaitActions.WaitCursor
                        ' The button may have left its form during the click, in which case
                        ' TopLevelControl is Nothing and the cursor is left alone.
                        If Me.TopLevelControl IsNot Nothing Then
                            Me.TopLevelControl.Cursor = Cursors.Default
                        End If
                End Select
            End Try
        End Sub

        ''' <summary>
        ''' クリックメインスレッド実行中のスレッドでのWaitWindow操作イベントをセットする
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub waitWindowNewThread_WaitWindowDoWork(sender As Object, e As WaitWindowDoWorkEventArgs) Handles _waitWindowNewThread.WaitWindowDoWork
            Dim clickWaitArgs As ClickForWaitThreadRunEventArgs

            'クリックメインスレッド実行中のスレッドでのWaitWindow操作イベントをセットする
            clickWaitArgs = New ClickForWaitThreadRunEventArgs
            ' Each raise gets a fresh args object; the work to run behind the wait window belongs
            ' to subscribers of ClickForWaitThreadRun.
            RaiseEvent ClickForWaitThreadRun(Me, clickWaitArgs)
        End Sub

        ''' <summary>
        ''' メインスレッドでClick実行(Task等を使用していない)
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub waitWindowMainThread_Shown(sender As Object, e As EventArgs) Handles _waitWindowMainThread.Shown
            Try
                '****************************************************************************
                'WaitWindowはフォームを参照しないため，同一ウィンドウでは表示されない,そのため
                'リフレッシュを行うことで画面表示を行う．
                '
                _waitWindowMainThread.Refresh() '表示のため必須


                '****************************************************************************
                'メインスレッドでのクリックイベントに組み込まれたコントロール処理を実行する
                '
                MyBase.OnClick(e)

            Finally
                '*********************************************************************************
                '待ち画面を消す
                '
                If _waitWindowMainThread IsNot Nothing Then
                    ' Closing the window ends the ShowDialog in OnClick so control returns there.
                    ' Because it sits in Finally, this happens even when a click handler throws,
                    ' and the exception then propagates out of ShowDialog.
                    _waitWindowMainThread.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' 設定によりフォームのKeyDownイベントを設定
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Sub AddHandlerFormKeyDown()
            ' A button not yet placed on a form has nothing to hook.
            If Me.FindForm Is Nothing Then Exit Sub
            If OnClickKey = OnClickKeys.None Then
                ' Detaching when no handler is attached is harmless. Each call with a key set adds
                ' another subscription, though, and FormKeyDown runs once for each.
                RemoveHandler Me.FindForm.KeyDown, AddressOf FormKeyDown
            Else
                AddHandler Me.FindForm.KeyDown, AddressOf FormKeyDown
            End If
        End Sub


        ''' <summary>
        ''' フォームKeyDownイベント発生時にOnClickKeyなら自分にフォーカスを移して
        ''' クリックイベントさせる
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Sub FormKeyDown(sender As Object, e As KeyEventArgs)
            ' KeyCode carries no modifier bits, so F5 arrives as 116 and matches OnClickKeys.F5
            ' whether or not Ctrl or Shift is held.
            If CType(e.KeyCode, OnClickKeys) <> _onClickKey Then Exit Sub
            ' The modifier flags must match exactly: with OnClickCtrlKey False, Ctrl+F5 does not
            ' fire the click.
            If My.Computer.Keyboard.CtrlKeyDown <> _isOnClickCtrlKey Then Exit Sub  'Ctrlキーの条件が異なる
            If My.Computer.Keyboard.ShiftKeyDown <> _isOnClickShiftKey Then Exit Sub  'Shiftキーの条件が異なる
            If My.Computer.Keyboard.AltKeyDown = True Then Exit Sub  'Altキーは無条件で抽出対象外:ほかのキーボードショートカットが動作するため

            'Keyが設定している[_onClickKey]ならばクリックイベントを発生する
            If OnClickKeyWithFocus = True Then
                Me.Focus()
            End If
            ' PerformClick goes through OnClick, so every mode and guard applies. A button that
            ' cannot be selected, such as a disabled or hidden one, produces no click.
            Me.PerformClick()
        End Sub

    End Class
End Namespace

Imports System.Threading

Namespace Forms

    ''' <summary>
    ''' 待ち画面を専用のスレッドで表示し、処理は呼出し元（UIスレッド）で続けるためのクラスです。
    ''' 待ち画面の操作はすべて待ち画面のスレッドへInvokeするため、どのスレッドからでも呼び出せます。
    ''' </summary>
    Public Class BackgroundWorkerWaitWindow
        Implements IDisposable

        ''' <summary>待ち画面が表示された直後に、待ち画面のスレッドで発生します</summary>
        Public Event WaitWindowDoWork(ByVal sender As Object, ByVal e As WaitWindowDoWorkEventArgs)

        ''' <summary>表示中の待ち画面（表示前と閉じた後はNothing）</summary>
        Private _window As WaitWindow
        ''' <summary>
        ''' Runs the wait window's message loop; CloseWindow joins it, and it is always started
        ''' before _window can be set.
        ''' </summary>
        Private _thread As Thread

        ''' <summary>
        ''' 待ち画面を専用スレッドで表示し、表示されてから戻ります。処理（JOB）は呼出し元のスレッドで行います
        ''' </summary>
        ''' <param name="owner">待ち画面の設定(WaitWinSetting)を持つフォーム</param>
        Public Sub ShowJobIsMainThread(ByVal owner As FormExBase)
            ' The setting is read on the caller's thread before the new thread starts, and the
            ' lambda captures it.
            Dim setting As WaitWindowSetting = owner.WaitWinSetting
            ' Blocks the caller until the Shown handler has stored _window, so each later Post or
            ' Ask sees the window; the event is disposed only after WaitOne returns.
            Using shown As New ManualResetEvent(False)
                _thread = New Thread(Sub()
                                         Dim frm As New WaitWindow
                                         setting.InitForm(frm)
                                         ' The window has no owner on its own thread, so TopMost keeps it above the form.
                                         frm.StartPosition = FormStartPosition.CenterScreen
                                         frm.TopMost = True
                                         ' _window is set only once the form is shown, so Invoke
                                         ' never targets a form whose handle doesn't exist yet.
                                         AddHandler frm.Shown, Sub()
                                                                   _window = frm
                                                                   shown.Set()
                                                                   ' shown.Set comes first, so WaitWindowDoWork
                                                                   ' handlers run on the window thread while the
                                                                   ' caller's job is already running.
                                                                   RaiseEvent WaitWindowDoWork(Me, New WaitWindowDoWorkEventArgs)
                                                               End Sub
                                         ' Application.Run gives the form its own message loop and
                                         ' returns when the form closes, which ends the thread.
                                         Application.Run(frm)
                                     End Sub)
                ' A background thread doesn't keep the process alive if the window is never
                ' closed.
                _thread.IsBackground = True
                ' Windows Forms needs a single-threaded apartment on the thread that creates the
                ' form, and it must be set before Start.
                _thread.SetApartmentState(ApartmentState.STA)
                _thread.Start()
                shown.WaitOne()
            End Using
        End Sub

        ''' <summary>待ち画面のスレッドで処理を実行します（待ち画面がなければ何もしません）</summary>
        Private Sub Post(ByVal job As Action)
            ' Calls before ShowJobIsMainThread or after CloseWindow are dropped without error.
            If _window Is Nothing Then Exit Sub
            ' Invoke is synchronous: the caller waits until the job has run on the window thread.
            _window.Invoke(job)
        End Sub

        ''' <summary>待ち画面のスレッドで値を取得します（待ち画面がなければNothing）</summary>
        Private Function Ask(ByVal job As Func(Of Object)) As Object
            If _window Is Nothing Then Return Nothing
            Return _window.Invoke(job)
        End Function

        Public Function GetCancel() As Boolean
            ' With no window, Ask returns Nothing and CBool turns it into False.
            Return CBool(Ask(Function() _window.JobCancel))
        End Function

        Public Sub SetCancel(ByVal value As Boolean)
            Post(Sub() _window.JobCancel = value)
        End Sub

        Public Function GetMessage() As String
            ' With no window, Ask returns Nothing and CStr passes it through as Nothing.
            Return CStr(Ask(Function() _window.Message))
        End Function

        Public Sub SetMessage(ByVal value As String)
            Post(Sub() _window.Message = value)
        End Sub

        ''' <summary>待ち画面を閉じ、待ち画面のスレッドが終わるまで待ちます</summary>
        Public Sub CloseWindow()
            ' Returns at once when no window is shown, so a second call, or Dispose after an
            ' explicit close, does nothing.
            If _window Is Nothing Then Exit Sub
            ' Closing ends Application.Run on the window thread; Join waits for that thread to
            ' finish before _window is cleared.
            Post(Sub() _window.Close())
            _thread.Join()
            _window = Nothing
        End Sub

        Public Sub HideWindow()
            Post(Sub() _window.Hide())
        End Sub

        Public Sub ShowWindow()
            Post(Sub() _window.Show())
        End Sub

        Public Sub SetPgBarMaximum(ByVal max As Integer)
            Post(Sub() _window.MyProgressBar.Maximum = max)
        End Sub

        ''' <summary>プログレスバーを1つ進めます（Maximumで止まります）</summary>
        Public Sub SetPgBarNext()
            Post(Sub() _window.MyProgressBar.Increment(1))
        End Sub

        ''' <summary>
        ''' Dispose closes the window, so a Using block ends the wait screen even when the job
        ''' throws.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            CloseWindow()
        End Sub

    End Class
End Namespace

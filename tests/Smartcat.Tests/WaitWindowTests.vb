Imports Xunit
Imports ZenneNo
Imports ZenneNo.Forms
Imports Smartcat.Tests.FormExBaseInput

''' <summary>
''' Drives FormExBase and ButtonExBase through each ShowWaitWindow mode and checks what the wait
''' window shows, counts and reports while a click runs.
''' </summary>
Public Class WaitWindowTests

    Private Shared Function OpenWaitWindows() As List(Of WaitWindow)
        ' Application.OpenForms is filtered to wait windows, so a test can assert that exactly one
        ' is open during a click and none remain afterwards.
        Return Application.OpenForms.OfType(Of WaitWindow)().ToList()
    End Function

    ''' <summary>Runs f on the wait window's own thread.</summary>
    Private Shared Function OnWindow(Of T)(w As WaitWindow, f As Func(Of T)) As T
        ' Control.Invoke returns Object, so the result is cast back to T; a window made on another
        ' thread must have its properties read on that thread.
        Return DirectCast(w.Invoke(f), T)
    End Function

    <Fact>
    Public Sub NewThreadWindowShowsProgressTakesCancelAndCloses()
        Using f As New FormExBase With {.Name = "FormWait"}
            f.WaitWinSetting.Title = "処理中"
            f.WaitWinSetting.ShowCancelButton = True
            ' DispForNewJobIsMain is the mode where the Click handler itself calls WaitWindowLoad
            ' and the window lives on a thread of its own.
            Dim btn As New ButtonExBase With {.Name = "btnExec", .ShowWaitWindow = ButtonExBase.ShowWaitWindowList.DispForNewJobIsMain}
            f.Controls.Add(btn)
            Dim seen As New List(Of String)
            Dim threadRuns = 0
            ' ClickForWaitThreadRun is counted so the test can check that the click fires it
            ' exactly once.
            AddHandler btn.ClickForWaitThreadRun, Sub() threadRuns += 1
            AddHandler btn.Click, Sub()
                                      btn.WaitWindowLoad()
                                      Dim w = OpenWaitWindows().Single()
                                      seen.Add(OnWindow(w, Function() w.Text & " " & w.Visible))
                                      btn.WaitWindowSetPgBarMaximum(3)
                                      ' Each call without an argument steps the bar by one, so
                                      ' after a maximum of 3 and two steps the expected text is
                                      ' "2/3".
                                      btn.WaitWindowSetPgBarMaximum()
                                      btn.WaitWindowSetPgBarMaximum()
                                      seen.Add(OnWindow(w, Function() w.MyProgressBar.Value & "/" & w.MyProgressBar.Maximum))
                                      btn.WaitWindowMessage = "集計中"
                                      seen.Add(btn.WaitWindowMessage)
                                      seen.Add(btn.WaitWindowCancel.ToString())
                                      OnWindow(w, Function() w.Controls("btnCancel").Visible AndAlso Click(w.Controls("btnCancel")))
                                      seen.Add(btn.WaitWindowCancel.ToString())
                                      btn.WaitWindowClose()
                                      seen.Add(OpenWaitWindows().Count.ToString())
                                  End Sub
            f.Show()
            Application.DoEvents()
            btn.PerformClick()
            Assert.Equal({"処理中 True", "2/3", "集計中", "False", "True", "0"}, seen)
            Assert.Equal(1, threadRuns)
            ' WaitWindowCancel was True inside the click, so this False shows the flag no longer
            ' reports the cancel once the click is over.
            Assert.False(btn.WaitWindowCancel)
        End Using
    End Sub

    Private Shared Function Click(b As Control) As Boolean
        DirectCast(b, Button).PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub NewThreadWindowIsClosedWhenTheJobFails()
        Using f As New FormExBase With {.Name = "FormWaitFail"}
            Dim btn As New ButtonExBase With {.Name = "btnExec", .ShowWaitWindow = ButtonExBase.ShowWaitWindowList.DispForNewJobIsMain}
            f.Controls.Add(btn)
            AddHandler btn.Click, Sub()
                                      btn.WaitWindowLoad()
                                      Throw New InvalidOperationException("集計失敗")
                                  End Sub
            f.Show()
            Application.DoEvents()
            ' An exception raised in the click comes back wrapped as a BaseException that keeps
            ' the original message and carries the original as its inner exception.
            Dim ex = Assert.Throws(Of Exceptions.BaseException)(Sub() btn.PerformClick())
            Assert.Equal("集計失敗", ex.Message)
            Assert.IsType(Of InvalidOperationException)(ex.InnerException)
            Assert.Empty(OpenWaitWindows())
        End Using
    End Sub

    <Fact>
    Public Sub MainThreadWindowIsShownWhileTheClickRunsAndClosedAfter()
        Using f As New FormExBase With {.Name = "FormWaitMain"}
            Dim btn As New ButtonExBase With {.Name = "btnExec", .ShowWaitWindow = ButtonExBase.ShowWaitWindowList.DispForMainJobIsMain}
            f.Controls.Add(btn)
            ' In DispForMainJobIsMain the title and cancel button are set through the ClickBefore
            ' event arguments, and the window is already open, modal, when Click runs, with no
            ' WaitWindowLoad call.
            AddHandler btn.ClickBefore, Sub(s, e)
                                            e.WaitWinSetting.Title = "更新中"
                                            e.WaitWinSetting.ShowCancelButton = True
                                        End Sub
            Dim seen As New List(Of String)
            AddHandler btn.Click, Sub()
                                      Dim w = OpenWaitWindows().Single()
                                      seen.Add(w.Text & " " & w.Visible & " " & w.Modal)
                                      btn.WaitWindowSetPgBarMaximum(2)
                                      btn.WaitWindowSetPgBarMaximum()
                                      btn.WaitWindowSetPgBarMaximum()
                                      ' Three steps against a maximum of 2 still read "2/2", so
                                      ' the bar value stops at its maximum.
                                      btn.WaitWindowSetPgBarMaximum()
                                      ' The window here shares the test's thread, so it is read
                                      ' directly, without OnWindow.
                                      seen.Add(w.MyProgressBar.Value & "/" & w.MyProgressBar.Maximum)
                                      DirectCast(w.Controls("btnCancel"), Button).PerformClick()
                                      seen.Add(btn.WaitWindowCancel.ToString())
                                  End Sub
            f.Show()
            Application.DoEvents()
            btn.PerformClick()
            Assert.Equal({"更新中 True True", "2/2", "True"}, seen)
            Assert.Empty(OpenWaitWindows())
        End Using
    End Sub

    <Fact>
    Public Sub WithoutWaitWindowTheClickRunsDirectlyAndWaitCallsAreRefused()
        Using f As New FormExBase With {.Name = "FormNoWait"}
            Dim btn As New ButtonExBase With {.Name = "btnExec"}
            f.Controls.Add(btn)
            Dim errors As New List(Of String)
            AddHandler btn.Click, Sub()
                                      ' Without a ShowWaitWindow mode, WaitWindowLoad is refused
                                      ' with a BaseException whose message names
                                      ' DispForNewJobIsMain, and reading WaitWindowCancel throws
                                      ' as well.
                                      errors.Add(Assert.Throws(Of Exceptions.BaseException)(Sub() btn.WaitWindowLoad()).Message)
                                      errors.Add(Assert.ThrowsAny(Of Exception)(Function() btn.WaitWindowCancel).Message)
                                      Assert.Empty(OpenWaitWindows())
                                  End Sub
            f.Show()
            btn.PerformClick()
            Assert.Equal(2, errors.Count)
            Assert.Contains("DispForNewJobIsMain", errors(0))
        End Using
    End Sub
End Class

Imports System.IO
Imports System.Runtime.InteropServices
Imports Xunit
Imports ZenneNo.Forms
Imports Smartcat.Tests.FormExBaseInput

''' <summary>
''' Typing into a shown form as a user does. Xvfb runs no window manager, so the form is given the
''' X input focus first; Mono's SendKeys then delivers the keys to the focused control.
''' </summary>
Friend NotInheritable Class FormExBaseInput
    ''' <summary>
    ''' Xlib calls used only by GiveKeyboard to set the X input focus directly.
    ''' </summary>
    <DllImport("libX11")> Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11")> Private Shared Function XSetInputFocus(d As IntPtr, w As IntPtr, revertTo As Integer, time As IntPtr) As Integer
    End Function
    <DllImport("libX11")> Private Shared Function XCloseDisplay(d As IntPtr) As Integer
    End Function

    ''' <summary>Shows the form and gives it the keyboard.</summary>
    Public Shared Sub ShowForKeys(f As Form)
        ' The first DoEvents lets the form create and show its window before focus is set. The
        ' second lets it process the focus change.
        f.Show()
        Application.DoEvents()
        GiveKeyboard(f)
        Application.DoEvents()
    End Sub

    ''' <summary>Types the SendKeys text into the focused control, then lets the form handle it.</summary>
    Public Shared Sub TypeKeys(text As String)
        ' SendWait returns after the keys are processed. DoEvents then lets the control's
        ' follow-up events run before the test asserts.
        SendKeys.SendWait(text)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Shows the form modally, as the program runs it, so keys go through the form's own message
    ''' loop: Tab, Enter in a grid and the other dialog keys are handled there, not by DoEvents. A
    ''' timer runs one step per tick; keys sent with SendKeys.Send in a step are handled before the
    ''' next step. The form is closed after the last step, and a failed step is thrown here.
    ''' </summary>
    Public Shared Sub Drive(f As Form, ParamArray steps() As Action)
        ' An exception in a tick is stored here, because the test can only see it after ShowDialog
        ' returns.
        Dim failure As Exception = Nothing
        Dim i = 0
        ' A step that pumps messages, such as SendWait, can let another tick fire inside it. The
        ' flag makes that nested tick return without starting the next step.
        Dim busy = False
        Using t As New Timer With {.Interval = 150}
            AddHandler t.Tick, Sub()
                                   If busy Then Return
                                   busy = True
                                   Try
                                       ' One step runs per tick. For two steps, ticks 1 and 2 run
                                       ' them, and tick 3 stops the timer and closes the form,
                                       ' which ends ShowDialog.
                                       If i < steps.Length Then steps(i)() : i += 1 Else t.Stop() : f.Close()
                                   Catch ex As Exception
                                       ' The first failing step stops the run, so later steps
                                       ' never execute.
                                       failure = ex
                                       t.Stop()
                                       f.Close()
                                   End Try
                                   busy = False
                               End Sub
            ' The timer starts only once the form is on screen and holds the keyboard, so the
            ' first step's keys reach it.
            AddHandler f.Shown, Sub()
                                    GiveKeyboard(f)
                                    t.Start()
                                End Sub
            f.ShowDialog()
        End Using
        ' Rethrown with ExceptionDispatchInfo so the original stack trace of the failed step is
        ' kept.
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' In a Drive step: types the characters, then presses the key through the form's loop. The
    ''' characters are delivered at once (SendWait) because Mono's modal loop loses the character
    ''' messages meant for a grid's cell editor.
    ''' </summary>
    Public Shared Sub TypeThen(chars As String, key As String)
        ' Empty chars are skipped. The key uses Send, not SendWait, so it is queued for the modal
        ' loop to handle after the characters.
        If chars.Length > 0 Then SendKeys.SendWait(chars)
        SendKeys.Send(key)
    End Sub

    Private Shared Sub GiveKeyboard(f As Form)
        ' IntPtr.Zero opens the display named by the environment. RevertTo 2 is Xlib's
        ' RevertToParent, and a zero time is CurrentTime. Closing the display flushes the focus
        ' request to the server.
        Dim d = XOpenDisplay(IntPtr.Zero)
        XSetInputFocus(d, f.Handle, 2, IntPtr.Zero)
        XCloseDisplay(d)
    End Sub

    ''' <summary>Clicks the button and returns the lines of the error list it shows (none if no list opens).</summary>
    Public Shared Function ClickReadErrors(button As Button) As List(Of String)
        Dim shown As New List(Of String)
        Dim readList = Function(w As Form)
                           ' Only the error view is read. Any other window returns False and is
                           ' left alone.
                           If TypeOf w IsNot ZenneNo.MyErrorView Then Return False
                           ' The view is expected to hold exactly one ListBox, whose items are
                           ' FormErrorInfo entries. Their Msg texts are collected in list order
                           ' before OK is clicked to close the view.
                           shown.AddRange(w.Controls.OfType(Of ListBox)().Single().Items.Cast(Of FormErrorInfo)().Select(Function(i) i.Msg))
                           w.AcceptButton.PerformClick()
                           Return True
                       End Function
        ' The answerer is active only while the click runs.
        Using New DialogAnswerer(readList)
            button.PerformClick()
        End Using
        Return shown
    End Function

    ''' <summary>An execute button that, like the program's, checks the form and lists the errors.</summary>
    Public Shared Function NewExecButton(f As FormExBase, tab As Integer) As ButtonExBase
        ' Controls are stacked by tab index, at Top = 5 + 25 × tab. For example, tab 2 is placed
        ' at 55.
        Dim exec As New ButtonExBase With {.Name = "btnExec", .TabIndex = tab, .Top = 5 + 25 * tab}
        f.Controls.Add(exec)
        AddHandler exec.Click, Sub()
                                   ' Errors from an earlier click are cleared first. The list is
                                   ' shown only when the check fails.
                                   f.MyErrorClear()
                                   If Not f.MyErrorCheck(f) Then f.MyErrorShow()
                               End Sub
        Return exec
    End Function

    Public Shared Function NewText(f As Control, name As String, tab As Integer, item As String) As TextBoxExBase
        ' ViewItemName is the item name shown in error messages, such as "[ コード ]" in the first
        ' test.
        Dim t As New TextBoxExBase With {.Name = name, .TabIndex = tab, .Top = 5 + 25 * tab, .Left = 10}
        t.ControlSetting.ViewItemName = item
        f.Controls.Add(t)
        Return t
    End Function
End Class

Public Class FormExBaseTests

    ''' <summary>
    ''' Builds a form whose error order has to follow tab order, not the order the controls were
    ''' created in.
    ''' </summary>
    <Fact>
    Public Sub ExecButtonShowsErrorsInTabOrderAndFocusesTheFirst()
        Using f As New FormExBase With {.Name = "FormExec"}
            ' The name box is added before the code box but has the later tab index. The expected
            ' messages put the code box's error first.
            Dim name = NewText(f, "txtName", 1, "名称")
            Dim code = NewText(f, "txtCode", 0, "コード")
            code.IsMustInput = True
            name.RangeMinValue = "b"
            Dim exec = NewExecButton(f, 2)
            ShowForKeys(f)
            ' The box with tab index 0 gets focus when the form is shown.
            Assert.Same(code, f.ActiveControl)
            name.Focus()
            ' "a" is below the range minimum "b", so the name box has an error too.
            TypeKeys("a")
            Assert.Equal({"必須入力項目です。[ コード ]", "b以上の値を入力してください。[ 名称 ]"}, ClickReadErrors(exec))
            ' After the list closes, focus is expected on the first control in error.
            Assert.Same(code, f.ActiveControl)
            Assert.Equal("必須入力項目です。", f.MyErrProvider.GetError(code))
            Assert.False(f.IsMyError())

            ' These keys go to the code box, which holds focus after the list closed.
            TypeKeys("A1")
            name.Focus()
            ' Backspace removes "a", and "c" meets the minimum "b", so the recheck finds no
            ' errors.
            TypeKeys("{BACKSPACE}c")
            Assert.Empty(ClickReadErrors(exec))
            Assert.Equal("", f.MyErrProvider.GetError(code))
            Assert.Equal("", f.MyErrProvider.GetError(name))
        End Using
    End Sub

    ''' <summary>
    ''' Checks that the error balloon draws its colors under the box and has the expected height
    ''' beside it.
    ''' </summary>
    <Fact>
    Public Sub EnteringABoxWithAnErrorShowsTheBalloonWithItsMessage()
        Using f As New FormExBase With {.Name = "FormBalloon", .Width = 400, .Height = 300}
            NewText(f, "txtName", 0, "名称")
            Dim code = NewText(f, "txtCode", 1, "コード")
            code.IsMustInput = True
            Dim exec = NewExecButton(f, 2)
            ShowForKeys(f)
            ' Leaves the required code box in error with focus on it, which is expected to open
            ' its balloon.
            ClickReadErrors(exec)
            Assert.Same(code, f.ActiveControl)
            Application.DoEvents()

            ' Below the box, inside the balloon's border, past its arrow: the message's line.
            Dim at = code.PointToScreen(New Point(6, code.Height + 16))
            Using shot As New Bitmap(90, 16)
                Using g = Graphics.FromImage(shot)
                    g.CopyFromScreen(at, Point.Empty, shot.Size)
                End Using
                ' Pixels are listed row by row: index i maps to x = i mod 90 and y = i \ 90. For
                ' example, i = 95 gives (5, 1).
                Dim pixels = Enumerable.Range(0, shot.Width * shot.Height).Select(Function(i) shot.GetPixel(i Mod shot.Width, i \ shot.Width).ToArgb()).ToList()
                ' The strip must contain both the balloon's background color and its text color.
                Assert.Contains(Color.LavenderBlush.ToArgb(), pixels)
                Assert.Contains(Color.Maroon.ToArgb(), pixels)
            End Using

            ' Beside the box, the one-line balloon is as tall as its two corners, the gap and its
            ' arrow on that side (15 + 15 + 5 + 10).
            f.ErrorToolTip.ShowAlign = SameToolTip.ShowAlignList.RightMiddle
            ' Focus leaves the code box and comes back, so entering it shows the balloon again
            ' with the new alignment.
            f.Controls("txtName").Focus()
            code.Focus()
            Application.DoEvents()
            ' The balloon is expected to be the form's only owned form.
            Dim balloon = f.OwnedForms.Single()
            Using g = balloon.CreateGraphics()
                ' The lower bound 45 is the sum above. The upper bound allows up to 15 px more.
                Assert.InRange(balloon.Region.GetBounds(g).Height, 45.0F, 60.0F)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub HidingALinkedBoxHidesItsCaption()
        Using f As New FormExBase With {.Name = "FormLink"}
            ' The caption sits at Left 150, clear of the text box at Left 10.
            Dim caption As New LabelExBase With {.Name = "lblCode", .Text = "コード", .Left = 150}
            f.Controls.Add(caption)
            Dim code = NewText(f, "txtCode", 0, "コード")
            code.LinkControl.Add(New LinkControlSetteing With {.LinkControl = caption})
            f.Show()
            code.Visible = False
            Assert.False(caption.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' Two panels act as input areas: Next moves to the following panel, and the clear button goes
    ''' back and resets only the panel it leaves.
    ''' </summary>
    <Fact>
    Public Sub PanelsMoveOnAndTheClearButtonGoesBackClearingOnlyTheLastPanel()
        Using f As New FormExBase With {.Name = "FormArea"}
            Dim p1 As New PanelExBase With {.Name = "pnlKey", .TabIndex = 0, .Height = 40}
            Dim p2 As New PanelExBase With {.Name = "pnlBody", .TabIndex = 1, .Top = 50, .Height = 40}
            f.Controls.AddRange({p1, p2})
            Dim key = NewText(p1, "txtKey", 0, "キー")
            Dim body = NewText(p2, "txtBody", 0, "内容")
            body.ClearText = "初期"
            Dim btnNext As New ButtonExBase With {.Name = "btnNext", .TabIndex = 2, .Top = 100}
            ' The button's text follows the active panel: "検索" while p1 is active, "登録" while p2
            ' is.
            btnNext.InputAreaSetting.Add(New ButtonInputAreaSetting With {.InputAreaPanel = p1, .IsTextChange = True, .SetText = "検索"})
            btnNext.InputAreaSetting.Add(New ButtonInputAreaSetting With {.InputAreaPanel = p2, .IsTextChange = True, .SetText = "登録"})
            Dim btnBack As New ButtonExBase With {.Name = "btnBack", .TabIndex = 3, .Top = 130, .IsClearButton = True}
            ' The clear button is expected disabled while p1 is active and enabled once p2 is.
            btnBack.InputAreaSetting.Add(New ButtonInputAreaSetting With {.InputAreaPanel = p1, .SetEnabled = False})
            btnBack.InputAreaSetting.Add(New ButtonInputAreaSetting With {.InputAreaPanel = p2})
            f.Controls.AddRange({btnNext, btnBack})
            f.InputAreaPanels.Add(New InputAreaPanelsSetting With {.InputPanel = p1})
            f.InputAreaPanels.Add(New InputAreaPanelsSetting With {.InputPanel = p2})
            ' Only Next needs a handler. Back is a clear button, and the test expects it to go
            ' back by that setting alone.
            AddHandler btnNext.Click, Sub() f.InputAreaMoveNext()
            Dim moved As New List(Of String)
            AddHandler f.InputAreaMoved, Sub(s, e) moved.Add(e.InputPanel.Name)
            ShowForKeys(f)
            Assert.True(p1.Enabled)
            Assert.False(p2.Enabled)
            Assert.Equal("検索", btnNext.Text)
            Assert.False(btnBack.Enabled)
            Assert.Same(key, f.ActiveControl)

            TypeKeys("K1")
            btnNext.PerformClick()
            Assert.False(p1.Enabled)
            Assert.True(p2.Enabled)
            Assert.Same(body, f.ActiveControl)
            Assert.Equal("登録", btnNext.Text)
            Assert.True(btnBack.Enabled)

            TypeKeys("abc")
            btnBack.PerformClick()
            Assert.True(p1.Enabled)
            Assert.False(p2.Enabled)
            Assert.Same(key, f.ActiveControl)
            ' The body panel is reset to its ClearText, while the key panel keeps "K1".
            Assert.Equal("初期", body.Text)
            Assert.Equal("K1", key.Text)
            Assert.Equal("検索", btnNext.Text)
            Assert.False(btnBack.Enabled)
            ' One move is recorded per button press, and none when the form is first shown.
            Assert.Equal({"pnlBody", "pnlKey"}, moved)
        End Using
    End Sub

    <Fact>
    Public Sub MyControlClearClearsNestedControlsAndCanBeCancelled()
        Using f As New FormExBase With {.Name = "FormClear"}
            Dim grp As New GroupBoxExBase With {.Name = "grp", .Height = 60}
            f.Controls.Add(grp)
            Dim inner = NewText(grp, "txtInner", 0, "内側")
            Dim keep = NewText(f, "txtKeep", 3, "保持")
            keep.IsControlClear = False
            ' ClearValue True means a clear is expected to check the box.
            Dim chk As New CheckBoxExBase With {.Name = "chkFlag", .TabIndex = 4, .Top = 120, .ClearValue = True}
            f.Controls.Add(chk)
            Dim grid As New DataGridViewExBase With {.Name = "grdLines", .Top = 150}
            grid.Columns.Add("colCode", "コード")
            f.Controls.Add(grid)
            ' Two rows plus the grid's new-row line give RowCount 3.
            grid.Rows.Add("A")
            grid.Rows.Add("B")
            Dim cancel = True
            Dim events As New List(Of String)
            ' The handler cancels the clear while cancel is True.
            AddHandler f.MyControlClearing, Sub(s, e)
                                                events.Add("clearing " & e.Target.Name)
                                                e.Cancel = cancel
                                            End Sub
            AddHandler f.MyControlCleared, Sub(s, e) events.Add("cleared " & e.Target.Name & " " & e.ClearMode.ToString())
            Dim btnClear As New ButtonExBase With {.Name = "btnClear", .Top = 120, .Left = 150}
            f.Controls.Add(btnClear)
            AddHandler btnClear.Click, Sub() f.MyControlClear(f)
            ShowForKeys(f)
            inner.Focus()
            TypeKeys("in")
            keep.Focus()
            TypeKeys("kp")

            ' The cancelled clear leaves the text, the check box and all three grid lines as they
            ' were.
            btnClear.PerformClick()
            Assert.Equal("in", inner.Text)
            Assert.False(chk.Checked)
            Assert.Equal(3, grid.RowCount)

            cancel = False
            btnClear.PerformClick()
            Assert.Equal("", inner.Text)
            Assert.Equal("kp", keep.Text)
            Assert.True(chk.Checked)
            ' Only the grid's new-row line remains after a clear.
            Assert.Equal(1, grid.RowCount)
            Assert.True(grid.Rows(0).IsNewRow)
            ' Clearing fires on each call, with the form as target. Cleared fires only for the
            ' call that was not cancelled, with mode UserCall.
            Assert.Equal({"clearing FormClear", "clearing FormClear", "cleared FormClear UserCall"}, events)
        End Using
    End Sub

    <Fact>
    Public Sub ModifiedAreaAsksBeforeClearingOrClosing()
        ' The form asks before clearing or closing when a watched area has been edited.
        Using f As New FormExBase With {.Name = "FormModified", .UserModifiedMode = FormExBase.UserModifiedModeList.CheckWithDefaultNoButton}
            Dim pnl As New PanelExBase With {.Name = "pnlInput", .Height = 80}
            f.Controls.Add(pnl)
            Dim txt = NewText(pnl, "txtMemo", 0, "メモ")
            Dim btnClear As New ButtonExBase With {.Name = "btnClear", .Top = 100, .IsClearButton = True}
            f.Controls.Add(btnClear)
            ' Only panels marked as modification targets make the form ask.
            f.InputAreaPanels.Add(New InputAreaPanelsSetting With {.InputPanel = pnl, .IsUserModifiedTarget = True})
            ShowForKeys(f)
            Assert.False(f.MyControlUserModified(f))
            TypeKeys("memo")
            Assert.True(f.MyControlUserModified(f))

            ' Answers are given in order: Cancel then OK to the two clear questions, then Cancel
            ' then OK to the two close questions.
            Using answers As New DialogAnswerer("Cancel", "OK", "Cancel", "OK")
                btnClear.PerformClick()
                Assert.Equal("memo", txt.Text)
                btnClear.PerformClick()
                Assert.Equal("", txt.Text)

                TypeKeys("again")
                DirectCast(f, Form).Close()
                Application.DoEvents()
                ' The cancelled close leaves the form visible.
                Assert.True(f.Visible)
                DirectCast(f, Form).Close()
                Application.DoEvents()
                Assert.False(f.Visible)
                ' Four questions were asked. The first is about clearing and the last about
                ' closing.
                Assert.Equal(4, answers.Messages.Count)
                Assert.EndsWith("入力された内容をクリアしてもよろしいですか？", answers.Messages(0))
                Assert.EndsWith("画面を閉じてもよろしいですか？", answers.Messages(3))
            End Using
        End Using
    End Sub

    Public Class Item
        Public Property Code As String
        Public Property Name As String
    End Class

    Private Shared Function NewCombo(f As Control, name As String, tab As Integer) As ComboBoxExBase
        ' DropDownList allows only the listed items. Code is the value and Name is the text shown,
        ' so index 1 has the value "02" and shows "大阪".
        Dim c As New ComboBoxExBase With {.Name = name, .TabIndex = tab, .Top = 5 + 25 * tab, .Left = 10,
                                          .DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "Name", .ValueMember = "Code"}
        f.Controls.Add(c)
        c.DataSource = New List(Of Item) From {New Item With {.Code = "01", .Name = "東京"}, New Item With {.Code = "02", .Name = "大阪"}}
        Return c
    End Function

    <Fact>
    Public Sub EditableComboAndNumericBoxTakeTypedTextAndAChosenItemFillsItsLinkedBox()
        Using f As New FormExBase With {.Name = "FormTyped"}
            ' Left at the default style, this combo accepts typed text.
            Dim free As New ComboBoxExBase With {.Name = "cmbFree", .TabIndex = 0, .Left = 10}
            f.Controls.Add(free)
            Dim amount = NewText(f, "txtAmount", 1, "金額")
            ' The numeric format is expected to leave "1234" as typed while the box has focus.
            amount.IsAutoFormat = TextBoxExBase.AutoFormatList.Numeric
            Dim area = NewCombo(f, "cmbArea", 2)
            Dim areaName = NewText(f, "txtAreaName", 3, "地域名")
            ' Choosing an item is expected to write its display text into areaName.
            area.ChangeItemLinkSetting.Add(New ComboChangeItemLinkSetting With {.LinkControl = areaName})
            ShowForKeys(f)
            free.Focus()
            TypeKeys("ab")
            Assert.Equal("ab", free.Text)
            amount.Focus()
            TypeKeys("1234")
            Assert.Equal("1234", amount.Text)
            area.SelectedIndex = 1
            Assert.Equal("大阪", areaName.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Enter is expected to move through the controls in tab order, stop on a box in error, skip
    ''' the hidden box, and click a button marked for Enter.
    ''' </summary>
    <Fact>
    Public Sub EnterMovesInTabOrderStoppingOnErrorsAndClicksTheMoveClickButton()
        Using f As New FormExBase With {.Name = "FormEnter"}
            Dim code = NewText(f, "txtCode", 0, "コード")
            code.IsMustInput = True
            ' The hidden box has tab index 1 but is expected to be skipped by Enter.
            Dim hidden = NewText(f, "txtHidden", 1, "非表示")
            hidden.Visible = False
            Dim area = NewCombo(f, "cmbArea", 2)
            Dim chk As New CheckBoxExBase With {.Name = "chkFlag", .TabIndex = 3, .Top = 80}
            f.Controls.Add(chk)
            Dim btn As New ButtonExBase With {.Name = "btnExec", .TabIndex = 4, .Top = 110, .IsEnterKeyMoveClick = True}
            f.Controls.Add(btn)
            Dim clicks = 0
            AddHandler btn.Click, Sub() clicks += 1
            Dim holdOnce = True
            AddHandler chk.KeyPressEnter, Sub(s, e)
                                              ' Only the first Enter on the check box is held
                                              ' back. Every later one is allowed to move.
                                              e.MoveCancel = holdOnce
                                              holdOnce = False
                                          End Sub
            ShowForKeys(f)
            Assert.Same(code, f.ActiveControl)

            ' Enter on the empty required box keeps focus there and sets its error.
            TypeKeys("{ENTER}")
            Assert.Same(code, f.ActiveControl)
            Assert.Equal("必須入力項目です。", f.MyErrProvider.GetError(code))
            ' Once the box is filled, Enter clears the error and skips the hidden box to reach the
            ' combo.
            TypeKeys("C1{ENTER}")
            Assert.Same(area, f.ActiveControl)
            Assert.Equal("", f.MyErrProvider.GetError(code))

            ' Down moves the drop-down list from the first item to index 1, whose value is "02".
            TypeKeys("{DOWN}")
            TypeKeys("{ENTER}")
            Assert.Same(chk, f.ActiveControl)
            Assert.Equal("02", area.SelectedValue)
            TypeKeys("{ENTER}")
            Assert.Same(chk, f.ActiveControl)
            Assert.Equal(0, clicks)
            ' Moving onto a button marked IsEnterKeyMoveClick clicks it once.
            TypeKeys("{ENTER}")
            Assert.Same(btn, f.ActiveControl)
            Assert.Equal(1, clicks)
        End Using
    End Sub

    ''' <summary>
    ''' Points both the app data root and the user setting path at the test's temporary folder, so
    ''' saved values land there.
    ''' </summary>
    Private Class AppInfo
        Inherits ZenneNo.MyApplication.SharedInformationBase
        Public Root As String
        Public Overrides Function GetAppDataRoot() As String
            Return Root
        End Function
        Public Overrides Function GetUserSettingPath() As String
            Return Root
        End Function
    End Class

    ''' <summary>
    ''' Values typed and checked on one form are expected to be saved to a file and restored when a
    ''' second form of the same name loads and clears.
    ''' </summary>
    <Fact>
    Public Sub CheckedValuesAreSavedAndComeBackWhenTheNextFormClears()
        ' Each run gets its own folder through a GUID, and the folder is deleted in the Finally
        ' block.
        Dim info As New AppInfo With {.Root = Path.Combine(Path.GetTempPath(), "cv-" & Guid.NewGuid().ToString("N"))}
        Directory.CreateDirectory(info.Root)
        Try
            ' Builds the same form twice, so the second instance reads what the first one saved.
            Dim build = Function()
                            Dim f As New FormExBase With {.Name = "FormSave", .SharedInfo = info, .LoadClear = True}
                            Dim t = NewText(f, "txtUser", 0, "担当")
                            t.IsControlValueManagement = True
                            Dim shared1 = NewText(f, "txtPrinter", 1, "プリンタ")
                            shared1.IsControlValueManagement = True
                            ' With OriginalKey, the value is saved under "Printer" instead of the
                            ' form.control name, as the XML checks below show.
                            shared1.ControlValueAccessKey = ZenneNo.EnumType.ControlValueAccessKeyList.OriginalKey
                            shared1.ControlValueOriginalKey = "Printer"
                            Dim c = NewCombo(f, "cmbArea", 2)
                            c.IsControlValueManagement = True
                            Dim k As New CheckBoxExBase With {.Name = "chkMail", .TabIndex = 3, .Top = 80, .IsControlValueManagement = True}
                            f.Controls.Add(k)
                            Return f
                        End Function
            Using f = build()
                Dim exec = NewExecButton(f, 4)
                ShowForKeys(f)
                ' Enter moves from the user box to the printer box, then to the combo. Down picks
                ' item "02", Enter moves to the check box, and the space key checks it.
                TypeKeys("yamada{ENTER}")
                TypeKeys("prn1{ENTER}")
                TypeKeys("{DOWN}")
                TypeKeys("{ENTER}")
                TypeKeys(" ")
                Assert.Empty(ClickReadErrors(exec))
            End Using
            ' The file is read after the first form has been disposed.
            Dim xml = File.ReadAllText(info.ControlValueManagementPath)
            Assert.Contains("<FormSave.txtUser>yamada</FormSave.txtUser>", xml)
            Assert.Contains("<Printer>prn1</Printer>", xml)
            Using f = build()
                ShowForKeys(f)
                Assert.Equal("yamada", f.Controls("txtUser").Text)
                Assert.Equal("prn1", f.Controls("txtPrinter").Text)
                ' The combo is expected back at the saved value "02", and the check box checked.
                Assert.Equal("02", DirectCast(f.Controls("cmbArea"), ComboBoxExBase).SelectedValue)
                Assert.True(DirectCast(f.Controls("chkMail"), CheckBoxExBase).Checked)
            End Using
        Finally
            Directory.Delete(info.Root, True)
        End Try
    End Sub
End Class

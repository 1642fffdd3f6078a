Imports System.Drawing.Printing
Imports System.IO
Imports Xunit
Imports ZenneNo
Imports ZenneNo.EnumType
Imports ZenneNo.Forms
Imports ZenneNo.Intfs
Imports ZenneNo.Print

''' <summary>
''' Drives a form the way a user does: real X key presses and mouse clicks through xdotool (the
''' search key reads the live Ctrl state), while the test's own thread keeps pumping messages.
''' </summary>
Friend NotInheritable Class Xdo
    ''' <summary>Runs xdotool with the arguments and returns what it prints.</summary>
    Public Shared Function Run(args As String) As String
        ' UseShellExecute must be False to redirect output. Reading standard output to the end
        ' before WaitForExit keeps the child from blocking on a full pipe while this thread waits
        ' for it to exit.
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>Gives the control's window the X focus and presses the keys (xdotool key names).</summary>
    Public Shared Sub Keys(c As Control, keyNames As String)
        ' The X focus goes to the form's window, not the control's own, so the keys reach
        ' whichever control holds keyboard focus inside the form; callers set that focus first.
        ' The short pump lets the form's message loop handle the synthesized key events before the
        ' caller checks any result.
        Run("windowfocus " & c.FindForm().Handle.ToString() & " key " & keyNames)
        Xdo.Pump(150)
    End Sub

    ''' <summary>
    ''' Works like Keys, but xdotool's "type" command sends the text as characters rather than key
    ''' names, so a keyword reaches a text box as typed input.
    ''' </summary>
    Public Shared Sub Type(c As Control, text As String)
        Run("windowfocus " & c.FindForm().Handle.ToString() & " type " & text)
        Xdo.Pump(150)
    End Sub

    ''' <summary>
    ''' The point is in the control's own coordinates, because --window makes the move relative to
    ''' c's handle. Button 1 is the left button. With twice set, for example Click(grid, (40, 12),
    ''' True) runs "mousemove --window h 40 12 click --repeat 2 --delay 80 1", which the control
    ''' receives as a double click.
    ''' </summary>
    Public Shared Sub Click(c As Control, pt As Point, Optional twice As Boolean = False)
        Run("mousemove --window " & c.Handle.ToString() & " " & pt.X & " " & pt.Y & " click " & If(twice, "--repeat 2 --delay 80 ", "") & "1")
        Xdo.Pump(150)
    End Sub

    ''' <summary>Processes messages for the given time, or until the condition holds.</summary>
    Public Shared Sub Pump(ms As Integer, Optional until As Func(Of Boolean) = Nothing)
        ' The Do…Loop While always runs DoEvents at least once, even when ms is 0. The condition
        ' is tested after each pass, so the loop ends early once it holds. On timeout the method
        ' just returns, so callers assert on the state afterwards.
        Dim sw = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If until IsNot Nothing AndAlso until() Then Exit Do
            Threading.Thread.Sleep(10)
        Loop While sw.ElapsedMilliseconds < ms
    End Sub
End Class

''' <summary>
''' Handler for DialogAnswerer: runs the action for the first window of each listed type, keeps
''' what it throws for the test to report, and closes the window if the action left it open, so a
''' failing step never leaves a modal loop running.
''' </summary>
Friend Class DialogDrive
    ''' <summary>
    ''' The entries are kept in registration order, so the first matching entry wins for a form.
    ''' Each action is stored already wrapped in a cast from Form to its own type.
    ''' </summary>
    Private ReadOnly _actions As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    ''' <summary>
    ''' Holds every form that has already had an action, so that no form gets a second one.
    ''' </summary>
    Private ReadOnly _seen As New HashSet(Of Form)
    ''' <summary>
    ''' The actions run inside a timer tick in a modal loop, where an exception would not reach the
    ''' test. They are kept here until Check rethrows them on the test's thread.
    ''' </summary>
    Private ReadOnly _failures As New List(Of Exception)
    ''' <summary>
    ''' Lists the registered types in the order in which forms matched them.
    ''' </summary>
    Public ReadOnly Handled As New List(Of Type)

    ''' <summary>
    ''' An optional exact runtime type name for a registered type. On(Of Form)(…, "DialogForm"), for
    ''' example, matches only forms whose class is named DialogForm, since that class can't be
    ''' written as T.
    ''' </summary>
    Private ReadOnly _names As New Dictionary(Of Type, String)

    ''' <summary>
    ''' Returns Me so that registrations can be chained. Giving a type name again for the same T
    ''' replaces the earlier one.
    ''' </summary>
    Public Function [On](Of T As Form)(act As Action(Of T), Optional typeName As String = Nothing) As DialogDrive
        _actions.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(DirectCast(f, T))))
        If typeName IsNot Nothing Then _names(GetType(T)) = typeName
        Return Me
    End Function

    ''' <summary>
    ''' Returns True only when an action ran for f, which tells DialogAnswerer to mark the form
    ''' done. It returns False for forms already seen and for forms with no match.
    ''' </summary>
    Public Function Handler(f As Form) As Boolean
        If _seen.Contains(f) Then Return False
        For Each a In _actions
            ' IsInstanceOfType also matches subclasses, so On(Of Form) would accept every window
            ' unless a name narrows it.
            If a.Key.IsInstanceOfType(f) AndAlso (Not _names.ContainsKey(a.Key) OrElse f.GetType().Name = _names(a.Key)) Then
                ' The form is marked before the action runs. The action pumps messages through
                ' Xdo, so the timer can tick again and call this method for the same form while
                ' the action is still running.
                _seen.Add(f)
                Handled.Add(a.Key)
                Try
                    a.Value.Invoke(f)
                Catch ex As Exception
                    _failures.Add(ex)
                Finally
                    ' A button that set DialogResult has already ended the dialog.
                    If f.Visible AndAlso f.DialogResult = DialogResult.None Then f.Close()
                End Try
                ' The form counts as handled even when its action threw, so it is not offered
                ' again.
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Call this after the dialog's modal loop has returned. Only the first failure is reported,
    ''' and its ToString carries the stack trace of where the action failed.
    ''' </summary>
    Public Sub Check()
        If _failures.Count > 0 Then Throw New Xunit.Sdk.XunitException("in a dialog: " & _failures(0).ToString())
    End Sub
End Class

Public Class DialogsTests

    ''' <summary>A form as a caller builds one: KeyPreview on, so Ctrl+F reaches FormExBase's search.</summary>
    Private Shared Function Host(ParamArray controls() As Control) As FormExBase
        ' The form is shown modelessly, so the test's own thread must keep pumping for it.
        Dim f As New FormExBase With {.KeyPreview = True, .Name = "frmHost", .Text = "host"}
        f.Controls.AddRange(controls)
        f.Show()
        ' Focus goes on the first control so that keys sent to the form's window reach it.
        controls(0).Focus()
        Xdo.Pump(100)
        Return f
    End Function

#Region "MessageBoxExBase / MsgBoxForm"

    <Fact>
    Public Sub MessagesShowLookedUpTextAndReturnPressedButton()
        ' The answers are used in the order the boxes appear: "No" for the first, "Yes" for the
        ' second. With the queue empty, the later boxes get "OK", or their first button if none is
        ' labelled OK.
        Using ans As New DialogAnswerer("No", "Yes")
            Assert.Equal(DialogResult.No, MessageBoxExBase.ShowQues(MsgEnumQuestion.FileWrite, True, "a.csv"))
            Assert.Equal(DialogResult.Yes, MessageBoxExBase.ShowWarning(MsgEnumWarning.EditDataDiscard, False, "上", ""))
            MessageBoxExBase.ShowInformation(MsgEnumInformation.PrintEnd, "", "下")
            MessageBoxExBase.ShowError(MsgEnumError.NotFoundReadFileData)
            ' A sub-message follows on a new line; an empty top or bottom part adds none.
            Dim nl = Environment.NewLine
            ' The question's sub-message follows after vbCrLf. In the warning and information
            ' cases the non-empty top or bottom part sits on its own line, and the error has no
            ' extra line at all.
            Assert.Equal({"ファイルが既に存在します。上書きしますか？" & vbCrLf & "a.csv",
                          "上" & nl & "編集中のデータは破棄されます。よろしいですか？",
                          "印刷が完了しました。" & nl & "下",
                          "指定されたファイルに読み取り可能なデータが存在しません。"}, ans.Messages)
        End Using
    End Sub

    <Theory>
    <InlineData(True, DialogResult.No)>
    <InlineData(False, DialogResult.Yes)>
    Public Sub EnterAnswersTheDefaultButton(isDefaultButtonNo As Boolean, expected As DialogResult)
        ' Counts the timer ticks on which a visible message box exists.
        Dim pressed = 0
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
                               If box Is Nothing Then Return
                               pressed += 1
                               ' Return is sent only on the first such tick, so Enter presses
                               ' whichever button is the default. A True isDefaultButtonNo gives
                               ' No, and False gives Yes.
                               If pressed = 1 Then Xdo.Run("windowfocus " & box.Handle.ToString() & " key Return")
                               ' About 3 seconds of ticks at 100 ms. Closing the box lets
                               ' ShowWarning return instead of blocking, and the result then fails
                               ' the assertion.
                               If pressed = 30 Then box.Close()    ' Enter did nothing
                           End Sub
        ' The timer must be running before the call, because ShowWarning blocks in its own modal
        ' loop, which is what raises the ticks.
        t.Start()
        Try
            Assert.Equal(expected, MessageBoxExBase.ShowWarning("続行しますか？", isDefaultButtonNo))
        Finally
            ' Disposing the timer in Finally stops it, so it cannot act on boxes shown by later
            ' tests.
            t.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub MsgBoxFormReportsTheButtonPressed()
        ' The same dialog is checked once with the keyboard and once with the mouse.
        For Each press In {"space", "click"}
            Using box As New MsgBoxForm With {.Message = "保存しますか？", .MsgCaption = "確認", .MsgIcon = MsbIcon.Question}
                ' Three captions are given, and the second button is the default.
                box.InitButtons(New List(Of String) From {"はい", "いいえ", "取消"}, MsbDefaultButton.Button2)
                box.Init()
                Dim shown As String() = Nothing
                Dim d As New DialogDrive
                d.On(Of MsgBoxForm)(Sub(f)
                                        ' The buttons sit one level down, inside the form's child
                                        ' controls. Sorting them by Name gives a fixed index, and
                                        ' buttons(2) is the one expected to report Button3.
                                        Dim buttons = f.Controls.Cast(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of Button)()).OrderBy(Function(b) b.Name).ToArray()
                                        shown = buttons.Where(Function(b) b.Visible).Select(Function(b) b.Text).ToArray()
                                        If press = "space" Then
                                            Xdo.Keys(f, "space")    ' the default button has the focus
                                        Else
                                            ' The point (5, 5) is in the button's own coordinates,
                                            ' just inside its corner.
                                            Xdo.Click(buttons(2), New Point(5, 5))
                                        End If
                                        ' Waits up to 3 seconds for the button to end the dialog.
                                        Xdo.Pump(3000, Function() Not f.Visible)
                                        Assert.False(f.Visible)
                                    End Sub)
                ' The answerer has a handler only and no message answers. The timer it starts
                ' keeps ticking inside ShowDialog's modal loop.
                Using New DialogAnswerer(AddressOf d.Handler)
                    box.ShowDialog()
                End Using
                ' Any assertion that failed inside the action is thrown here, after ShowDialog has
                ' returned.
                d.Check()
                Assert.Equal("確認", box.Text)
                Assert.Equal({"はい", "いいえ", "取消"}, shown)
                ' Space presses the default button, Button2. The click was on buttons(2), which
                ' reports Button3.
                Assert.Equal(If(press = "space", MsgBoxForm.ClickButtonList.Button2, MsgBoxForm.ClickButtonList.Button3), box.ClickButton)
            End Using
        Next
    End Sub

#End Region

#Region "CalendarWindow"

    <Fact>
    Public Sub CalendarPickFillsTheDateBoxInItsFormat()
        ' The box opens a calendar on a search and formats its text as a date.
        Dim tb As New TextBoxExBase With {.Name = "txtDate", .ControlSearchMode = ControlSearchModeList.CalendarSearch,
                                          .IsAutoFormat = TextBoxExBase.AutoFormatList.DateYYYYMMDD}
        Dim searched = 0
        ' The count of ControlSearched events is the signal the waits use to tell that a search
        ' has finished.
        AddHandler tb.ControlSearched, Sub() searched += 1
        Using frm = Host(tb)
            tb.Text = "20240315"
            ' Holds the calendar's selected date when it opens.
            Dim opened As Date
            ' Esc closes the calendar without a pick: the text stays.
            Dim d As New DialogDrive
            d.On(Of CalendarWindow)(Sub(f)
                                        Xdo.Keys(f, "Escape")
                                        Xdo.Pump(3000, Function() Not f.Visible)
                                        Assert.False(f.Visible)
                                    End Sub)
            Using New DialogAnswerer(AddressOf d.Handler)
                ' Ctrl+F reaches the form's search because KeyPreview is on. The calendar then
                ' opens modally and the answerer's timer runs the registered action on it.
                Xdo.Keys(tb, "ctrl+f")
                Xdo.Pump(3000, Function() searched = 1)
            End Using
            d.Check()
            Assert.Equal(1, searched)
            Assert.Equal("2024/03/15", tb.Text)

            ' A click on a day picks it and closes the calendar.
            d = New DialogDrive
            d.On(Of CalendarWindow)(Sub(f)
                                        Dim cal = f.Controls.OfType(Of MonthCalendar)().Single()
                                        ' The selection when the calendar opens comes from the
                                        ' box's date, 2024-03-15.
                                        opened = cal.SelectionStart
                                        Xdo.Click(cal, DayPoint(cal, New Date(2024, 3, 20)))
                                        Xdo.Pump(3000, Function() Not f.Visible)
                                        Assert.False(f.Visible)
                                    End Sub)
            Using New DialogAnswerer(AddressOf d.Handler)
                Xdo.Keys(tb, "ctrl+f")
                Xdo.Pump(3000, Function() searched = 2)
            End Using
            d.Check()
            Assert.Equal(New Date(2024, 3, 15), opened)
            Assert.Equal("2024/03/20", tb.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Scans the calendar every second pixel, row by row, hit-testing each point. The first point
    ''' that lands on the wanted date's cell is returned, moved 3 pixels right and down so the click
    ''' falls inside the cell rather than on its edge. It throws when the date is not on the visible
    ''' month pages.
    ''' </summary>
    Private Shared Function DayPoint(cal As MonthCalendar, day As Date) As Point
        For y = 0 To cal.Height - 1 Step 2
            For x = 0 To cal.Width - 1 Step 2
                Dim hit = cal.HitTest(x, y)
                If hit.HitArea = MonthCalendar.HitArea.Date AndAlso hit.Time.Date = day Then Return New Point(x + 3, y + 3)
            Next
        Next
        Throw New InvalidOperationException(day & " is not shown")
    End Function

#End Region

#Region "EasySearchWindow"

    ''' <summary>
    ''' The combo test takes its search columns from this type. Code is not a keyword member, so
    ''' only Name gets a keyword box, and the result member is Code.
    ''' </summary>
    Public Class Fruit
        Implements IEasySearchWindowParamsReader
        Public Property Code As String
        Public Property Name As String

        Public Function ReadEasySearchWindowParams() As EasySearchWindowCallParams Implements IEasySearchWindowParamsReader.ReadEasySearchWindowParams
            Dim p As New EasySearchWindowCallParams With {.DefaultResultMember = "Code"}
            p.SearchItems.Add(New EasySearchWindowParamItems With {.Text = "コード", .DataPropertyName = "Code", .IsKeyWordMember = False})
            p.SearchItems.Add(New EasySearchWindowParamItems With {.Text = "名称", .DataPropertyName = "Name"})
            Return p
        End Function
    End Class

    ''' <summary>
    ''' Gives three rows, which PickIn expects before any filtering.
    ''' </summary>
    Private Shared Function Fruits() As List(Of Fruit)
        Return New List(Of Fruit) From {New Fruit With {.Code = "A01", .Name = "apple"},
                                        New Fruit With {.Code = "B02", .Name = "orange"},
                                        New Fruit With {.Code = "C03", .Name = "Grape"}}
    End Function

    ''' <summary>
    ''' In the search window: types the code keyword (when there is a code box), Enter to the name
    ''' box, the name keyword, reports the listed names, and double-clicks the wanted row.
    ''' </summary>
    Private Shared Function PickIn(f As EasySearchWindow, codeKeyword As String, keyword As String, wanted As String) As String()
        Dim grid = f.Controls.OfType(Of DataGridView)().Single()
        ' Before any keyword is typed, all three rows are listed.
        Assert.Equal(3, grid.RowCount)
        ' The code keyword goes into the first box. Return then moves on to the name box, which
        ' receives the second keyword.
        If codeKeyword IsNot Nothing Then
            Xdo.Type(f, codeKeyword)
            Xdo.Keys(f, "Return")
        End If
        Xdo.Type(f, keyword)
        ' The rows still listed after filtering, read back through their bound Fruit. In the text
        ' box test, "0" is part of every code, and "ap" is part of "apple" and, ignoring case, of
        ' "Grape", so two names remain.
        Dim listed = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) DirectCast(r.DataBoundItem, Fruit).Name).ToArray()
        ' This is -1 when the wanted name is not listed.
        Dim row = Array.IndexOf(listed, wanted)
        ' Column 1 is the name column. The double click lands in the centre of that cell in the
        ' wanted row.
        Dim cell = grid.GetCellDisplayRectangle(1, row, False)
        Xdo.Click(grid, New Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2), twice:=True)
        Xdo.Pump(3000, Function() Not f.Visible)
        Assert.False(f.Visible)
        Return listed
    End Function

    <Fact>
    Public Sub EasySearchFromTextBoxFiltersAndReturnsTheChosenValue()
        Dim tb As New TextBoxExBase With {.Name = "txtCode"}
        ' In manual bind mode the window lists exactly the data source and columns given here, and
        ' it returns the Code member.
        tb.ControlSearchMode = ControlSearchModeList.EasySearch
        With tb.EasySearchParams
            .SearchBindMode = EasySearchWindowParams.SearchBindModeList.Manual
            .SearchDataSource = New BindingSource With {.DataSource = Fruits()}
            .ResultMember = "Code"
            .SearchItems.Add(New EasySearchWindowParamItems With {.Text = "コード", .DataPropertyName = "Code"})
            .SearchItems.Add(New EasySearchWindowParamItems With {.Text = "名称", .DataPropertyName = "Name"})
        End With
        Dim searched = 0
        AddHandler tb.ControlSearched, Sub() searched += 1
        Using frm = Host(tb)
            Dim listed As String() = Nothing
            Dim d As New DialogDrive
            d.On(Of EasySearchWindow)(Sub(f) listed = PickIn(f, "0", "ap", "Grape"))
            Using New DialogAnswerer(AddressOf d.Handler)
                Xdo.Keys(tb, "ctrl+f")
                Xdo.Pump(3000, Function() searched = 1)
            End Using
            d.Check()
            ' A row stays when every keyword is a part of its field, in any case.
            Assert.Equal({"apple", "Grape"}, listed)
            ' C03 is Grape's code, written back through ResultMember.
            Assert.Equal("C03", tb.Text)
            Assert.False(tb.EasySearchParams.IsSearchCancel)
            Assert.Equal("Grape", DirectCast(tb.EasySearchParams.ResultSelectDataBoundItem, Fruit).Name)

            ' Esc: a cancelled search leaves the text.
            d = New DialogDrive
            ' Escape cancels the search window without a pick.
            d.On(Of EasySearchWindow)(Sub(f) Xdo.Keys(f, "Escape"))
            Using New DialogAnswerer(AddressOf d.Handler)
                Xdo.Keys(tb, "ctrl+f")
                Xdo.Pump(3000, Function() searched = 2)
            End Using
            d.Check()
            Assert.True(tb.EasySearchParams.IsSearchCancel)
            Assert.Equal("C03", tb.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EasySearchFromComboTakesItemsFromTheEntityAndSkipsTheTopItem()
        Dim items = Fruits()
        ' A blank top entry is added. SearchDsRemoveTop leaves it out of the search, so the grid
        ' still has the three rows PickIn expects.
        items.Insert(0, New Fruit With {.Code = "", .Name = "(all)"})
        Dim cb As New ComboBoxExBase With {.Name = "cmbFruit", .DropDownStyle = ComboBoxStyle.DropDownList,
                                           .DisplayMember = "Name", .ValueMember = "Code", .DataSource = items,
                                           .ControlSearchMode = ControlSearchModeList.EasySearch, .SearchDsRemoveTop = True}
        Dim searched = 0
        AddHandler cb.ControlSearched, Sub() searched += 1
        Using frm = Host(cb)
            Dim listed As String() = Nothing
            Dim d As New DialogDrive
            d.On(Of EasySearchWindow)(Sub(f)
                                          ' The entity's items: only the name is a keyword box.
                                          Assert.Single(f.Controls.OfType(Of TextBoxExBase)())
                                          ' The combo's window has no code box, so only the name
                                          ' keyword is typed. "an" is part of "orange" alone.
                                          listed = PickIn(f, Nothing, "an", "orange")
                                      End Sub)
            Using New DialogAnswerer(AddressOf d.Handler)
                Xdo.Keys(cb, "ctrl+f")
                Xdo.Pump(3000, Function() searched = 1)
            End Using
            d.Check()
            Assert.Equal({"orange"}, listed)
            ' B02 is orange's code, set as the combo's value.
            Assert.Equal("B02", cb.SelectedValue)
        End Using
    End Sub

    <Fact>
    Public Sub EasySearchWithNoRowsSaysSoAndCancels()
        Dim tb As New TextBoxExBase With {.Name = "txtCode", .Text = "X", .ControlSearchMode = ControlSearchModeList.EasySearch}
        ' An empty data source means no search window opens. A message box reports it instead, and
        ' the search counts as cancelled.
        tb.EasySearchParams.SearchDataSource = New List(Of Fruit)
        Dim searched = 0
        AddHandler tb.ControlSearched, Sub() searched += 1
        Using frm = Host(tb)
            ' With no answers queued, the box is closed with "OK".
            Using ans As New DialogAnswerer()
                Xdo.Keys(tb, "ctrl+f")
                Xdo.Pump(3000, Function() searched = 1)
                Assert.Equal({"検索対象データが存在しません。" & vbCrLf & "簡易検索の実行を取消しました。"}, ans.Messages)
            End Using
            Assert.True(tb.EasySearchParams.IsSearchCancel)
            Assert.Equal("X", tb.Text)
        End Using
    End Sub

#End Region

#Region "PrintOrderDialog / PrintPreView"

    ''' <summary>
    ''' Stands in for the dialog's caller. It records every order it is handed, and its printer
    ''' dialog switches the printer name to PrinterB and reports success.
    ''' </summary>
    Private Class PrintCaller
        Implements IPrintOrderDialogMngArgs
        Public Printer As String = "PrinterA"
        Public ReadOnly Orders As New List(Of PrintOrderSetting)
        Public Property ShowPrintOrderDialog As Boolean = True Implements IPrintOrderDialogMngArgs.ShowPrintOrderDialog
        Public ReadOnly Property PrinterName As String Implements IPrintOrderDialogMngArgs.PrinterName
            Get
                Return Printer
            End Get
        End Property
        ''' <summary>
        ''' Returning True tells the dialog the print succeeded.
        ''' </summary>
        Public Function PrintForDialog(setting As PrintOrderSetting) As Boolean Implements IPrintOrderDialogMngArgs.PrintForDialog
            Orders.Add(setting)
            Return True
        End Function
        Public Function ShowPrintDialog() As Boolean Implements IPrintOrderDialogMngArgs.ShowPrintDialog
            Printer = "PrinterB"
            Return True
        End Function
    End Class

    <Fact>
    Public Sub PrintOrderDialogHandsTheChosenPagesToTheCaller()
        Dim caller As New PrintCaller
        ' Pages 2 to 4, three copies, not collated, after choosing another printer.
        Using dlg As New PrintOrderDialog(caller, 2, 5)
            Dim d As New DialogDrive
            d.On(Of PrintOrderDialog)(Sub(f)
                                          Assert.Equal("PrinterA", Find(Of Label)(f, "lblPrinterName").Text)
                                          ' The select button calls the caller's ShowPrintDialog,
                                          ' and the label is then expected to show the changed
                                          ' printer name.
                                          Find(Of Button)(f, "btnPrinterSelect").PerformClick()
                                          Assert.Equal("PrinterB", Find(Of Label)(f, "lblPrinterName").Text)
                                          Find(Of RadioButton)(f, "rdoPrintPageRangeOrderPage").PerformClick()
                                          Find(Of TextBox)(f, "txtOrderPageStart").Focus()
                                          Xdo.Type(f, "2")
                                          Find(Of TextBox)(f, "txtOrderPageEnd").Focus()
                                          Xdo.Type(f, "4")
                                          Find(Of NumericUpDown)(f, "numNCopies").Focus()
                                          ' Two presses of Up take the count from its starting
                                          ' value of 1 to 3.
                                          Xdo.Keys(f, "Up Up")
                                          Dim chk = Find(Of CheckBox)(f, "chkCollated")
                                          ' x = 6 falls on the check box's glyph, so the click
                                          ' clears the collate box, which starts checked.
                                          Xdo.Click(chk, New Point(6, chk.Height \ 2))
                                          Find(Of Button)(f, "btnPrint").PerformClick()
                                          Xdo.Pump(3000, Function() Not f.Visible)
                                          Assert.False(f.Visible)
                                      End Sub)
            Using New DialogAnswerer(AddressOf d.Handler)
                dlg.ShowDialog()
            End Using
            d.Check()
        End Using
        ' Single also proves that exactly one order was handed on.
        Dim o = caller.Orders.Single()
        Assert.Equal(PrintOrderSetting.PrintPageRangeList.OrderPage, o.PrintPageRange)
        Assert.Equal({2, 4, 3}, {o.OrderPageStart, o.OrderPageEnd, o.NCopies})
        Assert.False(o.isCollated)

        ' The current page is printed as a one-page range.
        Using dlg As New PrintOrderDialog(caller, 3, 5)
            Dim d As New DialogDrive
            d.On(Of PrintOrderDialog)(Sub(f)
                                          ' With the current page chosen and nothing else touched,
                                          ' the order uses the default copy count and collation.
                                          Find(Of RadioButton)(f, "rdoPrintPageRangeNowPage").PerformClick()
                                          Find(Of Button)(f, "btnPrint").PerformClick()
                                      End Sub)
            Using New DialogAnswerer(AddressOf d.Handler)
                dlg.ShowDialog()
            End Using
            d.Check()
        End Using
        Assert.Equal(PrintOrderSetting.PrintPageRangeList.NowPage, caller.Orders(1).PrintPageRange)
        Assert.Equal({3, 3, 1}, {caller.Orders(1).OrderPageStart, caller.Orders(1).OrderPageEnd, caller.Orders(1).NCopies})
        Assert.True(caller.Orders(1).isCollated)
    End Sub

    <Fact>
    Public Sub PrintOrderDialogRefusesAnEndPastTheLastPage()
        Dim caller As New PrintCaller
        ' Pages run from 1 to 5, so typing 6 as the end page is refused.
        Using dlg As New PrintOrderDialog(caller, 1, 5)
            Dim errors As String() = Nothing
            ' The error list opens from inside the dialog's own step, so it gets its own answerer.
            Dim inner As New DialogDrive
            inner.On(Of MyErrorView)(Sub(f)
                                         ' Reads the messages out of the FormErrorInfo items the
                                         ' error view lists.
                                         errors = f.Controls.OfType(Of ListBox)().Single().Items.Cast(Of FormErrorInfo)().Select(Function(i) i.Msg).ToArray()
                                         ' The view's only button closes it.
                                         f.Controls.OfType(Of Button)().Single().PerformClick()
                                     End Sub)
            Dim d As New DialogDrive
            d.On(Of PrintOrderDialog)(Sub(f)
                                          Find(Of RadioButton)(f, "rdoPrintPageRangeOrderPage").PerformClick()
                                          Find(Of TextBox)(f, "txtOrderPageStart").Focus()
                                          Xdo.Type(f, "1")
                                          Find(Of TextBox)(f, "txtOrderPageEnd").Focus()
                                          Xdo.Type(f, "6")
                                          Using New DialogAnswerer(AddressOf inner.Handler)
                                              ' The error view opens modally inside this click, so
                                              ' PerformClick returns only once the inner handler
                                              ' has closed it.
                                              Find(Of Button)(f, "btnPrint").PerformClick()
                                          End Using
                                          ' Checking here turns any inner failure into an outer
                                          ' one, which the outer drive reports.
                                          inner.Check()
                                          ' After the refused print, the order dialog is still
                                          ' open.
                                          Assert.True(f.Visible)
                                          ' Cancel sets a DialogResult, so the handler's Finally
                                          ' does not need to close the form.
                                          Find(Of Button)(f, "btnCancel").PerformClick()
                                      End Sub)
            Using New DialogAnswerer(AddressOf d.Handler)
                Assert.Equal(DialogResult.Cancel, dlg.ShowDialog())
            End Using
            d.Check()
            Assert.Single(errors)
            Assert.Equal("1以上、5以下の値を入力してください。[ ページ指定(終了) ]", errors(0))
        End Using
        ' The refused print never reached the caller.
        Assert.Empty(caller.Orders)
    End Sub

    <Fact>
    Public Sub PreviewShowsThePagesAndHandsThePrintMenuThePageShown()
        ' Under Mono the preview renders through the printer's settings: it needs a CUPS printer.
        Assert.True(New PrinterSettings().IsValid, "no valid printer: the preview cannot render pages")
        Dim doc As New PrintDocument
        ' The counter is reset at each BeginPrint, so every rendering of the document starts again
        ' at page 1. PrintPage asks for more pages while page < 3, which gives three pages.
        Dim page = 0
        AddHandler doc.BeginPrint, Sub() page = 0
        AddHandler doc.PrintPage, Sub(s, e)
                                      page += 1
                                      e.Graphics.DrawString("page " & page, SystemFonts.DefaultFont, Brushes.Black, 100, 100)
                                      e.HasMorePages = page < 3
                                  End Sub
        Dim seen As New List(Of String)
        Dim d As New DialogDrive
        d.On(Of PrintPreView)(Sub(f)
                                  Dim bar = f.Controls.OfType(Of ToolStrip)().Single()
                                  Dim item = Function(n As String) bar.Items(n)
                                  ' The page count reads " / 3" only once all three pages have
                                  ' been rendered.
                                  Xdo.Pump(3000, Function() item("mniPageCount").Text = " / 3")
                                  seen.Add(item("mniPageCount").Text)
                                  ' Three Next clicks from page 1 end on page 3, so the preview
                                  ' does not move past the last page.
                                  For i = 1 To 3
                                      item("mniNextPage").PerformClick()
                                  Next
                                  seen.Add(item("mniNowPage").Text)
                                  item("mniBackPage").PerformClick()
                                  seen.Add(item("mniNowPage").Text)
                                  Dim zoom = DirectCast(item("mniZoom"), ToolStripDropDownButton)
                                  ' Choosing 50% is expected to set Zoom to 0.5, turn AutoZoom
                                  ' off, and leave only that item checked.
                                  zoom.DropDownItems("TsmItem50").PerformClick()
                                  Dim ppv = f.Controls.OfType(Of PrintPreviewControl)().Single()
                                  seen.Add(ppv.Zoom & " " & ppv.AutoZoom & " " & String.Join(",", zoom.DropDownItems.Cast(Of ToolStripMenuItem)().Where(Function(m) m.Checked).Select(Function(m) m.Name)))
                                  ' Typing a page number and Enter goes to that page; one past the end is refused.
                                  Dim box = item("mniNowPage").Bounds
                                  ' Clicking the page box gives it focus. Ctrl+A then selects its
                                  ' text, so the typed digit replaces it.
                                  Xdo.Click(bar, New Point(box.X + box.Width \ 2, box.Y + box.Height \ 2))
                                  ' Page 4 is past the end, so the preview stays on page 2.
                                  ' StartPage is zero-based, which makes that page 1.
                                  Xdo.Keys(f, "ctrl+a 4 Return")
                                  seen.Add(item("mniNowPage").Text & " " & ppv.StartPage)
                                  ' Page 3 is accepted, giving the text "3" and StartPage 2.
                                  Xdo.Keys(f, "ctrl+a 3 Return")
                                  seen.Add(item("mniNowPage").Text & " " & ppv.StartPage)
                                  ' The print menu raises PrintMenuClick with the shown page, and
                                  ' the handler records "print 3 of 3".
                                  item("mniPrint").PerformClick()
                                  Xdo.Keys(f, "Escape")
                                  Xdo.Pump(3000, Function() Not f.Visible)
                                  Assert.False(f.Visible)
                              End Sub)
        Using pv As New PrintPreView(doc)
            AddHandler pv.PrintMenuClick, Sub(s, e) seen.Add("print " & e.NowPage & " of " & e.TotalPage)
            Using New DialogAnswerer(AddressOf d.Handler)
                pv.ShowDialog()
            End Using
        End Using
        d.Check()
        ' The print menu hands on the page number shown (1-based), as PrintOrderDialog takes it.
        Assert.Equal({" / 3", "3", "2", "0.5 False TsmItem50", "2 1", "3 2", "print 3 of 3"}, seen)
    End Sub

#End Region

#Region "File and folder dialogs"

    <Fact>
    Public Sub OpenFileDialogCancelKeepsTextAndSavesNothing()
        ' A unique folder that nothing else writes to, so an empty folder at the end shows that
        ' nothing was saved.
        Dim dir = Path.Combine(Path.GetTempPath(), "dlg-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim tb As New TextBoxExBase With {.Name = "txtPath", .Text = Path.Combine(dir, "old.csv")}
            Using frm = Host(tb), dlg As New OpenFileDialogExBase With {.FilePathLinkControl = tb,
                    .FilePathSaveDirMode = OpenFileDialogExBase.FilePathSaveDirModeList.Normal, .FilePathSaveDir = dir}
                Dim shown As String = Nothing
                Dim d As New DialogDrive
                ' Mono's file dialog can't be named as a type here, so any Form is matched and
                ' narrowed by its runtime name.
                d.On(Of Form)(Sub(f)
                                  ' Mono's file dialog, opened where the linked path points.
                                  shown = String.Join("|", f.Controls.OfType(Of ComboBox)().Select(Function(c) c.Text))
                                  f.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Cancel").PerformClick()
                              End Sub, "DialogForm")
                Using New DialogAnswerer(AddressOf d.Handler)
                    ' The dialog is shown with the host as its owner, and the first argument is
                    ' True.
                    Assert.Equal(DialogResult.Cancel, dlg.ShowDialog(True, frm))
                End Using
                d.Check()
                ' The dialog's combo boxes show the file name and folder taken from the linked
                ' text.
                Assert.Contains("old.csv", shown.Split("|"c))
                Assert.Contains(Path.GetFileName(dir), shown.Split("|"c))
                Assert.Equal(Path.Combine(dir, "old.csv"), tb.Text)
                Assert.Empty(Directory.GetFiles(dir))
            End Using
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' The step after an OK result: the linked text is saved as the entity XML, named prefix + key +
    ''' control name, in the folder the save mode gives, and read back into the control later.
    ''' </summary>
    <Theory>
    <InlineData("open", "Normal")>
    <InlineData("save", "LocalApplicationData")>
    <InlineData("folder", "ApplicationData")>
    Public Sub DialogsRememberTheLastPathWhereTheSaveModeSays(kind As String, mode As String)
        ' A unique folder name, removed again in Finally.
        Dim sub1 = "dlg-" & Guid.NewGuid().ToString("N")
        ' In Normal mode the save folder is a full path. In the other modes it is a folder name
        ' under the special folder. With ApplicationData, for example, the file lands in
        ' ApplicationData/dlg-…/FPathKtxtPath.xml.
        Dim baseDir = If(mode = "Normal", Path.GetTempPath(),
                         Environment.GetFolderPath(If(mode = "ApplicationData", Environment.SpecialFolder.ApplicationData, Environment.SpecialFolder.LocalApplicationData)))
        Dim dir = Path.Combine(baseDir, sub1)
        Dim saveDir = If(mode = "Normal", dir, sub1)
        Directory.CreateDirectory(dir)
        Try
            Dim tb As New TextBox With {.Name = "txtPath", .Text = "/data/in/list.csv"}
            ' The reader's control has the same Name as the writer's, so both use the same file.
            ' Its text starts as "stale" so that a read that empties it can be seen.
            Dim again As New TextBox With {.Name = "txtPath", .Text = "stale"}
            Dim save As Action, read As Action
            ' Each kind builds a writer bound to tb and a reader bound to again, both with the
            ' same key, save mode and folder.
            Select Case kind
                Case "open"
                    Dim a As New OpenFileDialogExBase With {.FilePathLinkControl = tb, .FilePathAccessKey = "K",
                        .FilePathSaveDirMode = [Enum].Parse(GetType(OpenFileDialogExBase.FilePathSaveDirModeList), mode), .FilePathSaveDir = saveDir}
                    Dim b As New OpenFileDialogExBase With {.FilePathLinkControl = again, .FilePathAccessKey = "K",
                        .FilePathSaveDirMode = a.FilePathSaveDirMode, .FilePathSaveDir = saveDir}
                    save = AddressOf a.SaveFileSetting : read = AddressOf b.ReadFileSetting
                Case "save"
                    Dim a As New SaveFileDialogExBase With {.FilePathLinkControl = tb, .FilePathAccessKey = "K",
                        .FilePathSaveDirMode = [Enum].Parse(GetType(SaveFileDialogExBase.FilePathSaveDirModeList), mode), .FilePathSaveDir = saveDir}
                    Dim b As New SaveFileDialogExBase With {.FilePathLinkControl = again, .FilePathAccessKey = "K",
                        .FilePathSaveDirMode = a.FilePathSaveDirMode, .FilePathSaveDir = saveDir}
                    save = AddressOf a.SaveFileSetting : read = AddressOf b.ReadFileSetting
                Case Else
                    Dim a As New FolderBrowserDialogExBase With {.FolderPathLinkControl = tb, .FolderPathAccessKey = "K",
                        .FolderPathSaveDirMode = [Enum].Parse(GetType(FolderBrowserDialogExBase.FolderPathSaveDirModeList), mode), .FolderPathSaveDir = saveDir}
                    Dim b As New FolderBrowserDialogExBase With {.FolderPathLinkControl = again, .FolderPathAccessKey = "K",
                        .FolderPathSaveDirMode = a.FolderPathSaveDirMode, .FolderPathSaveDir = saveDir}
                    save = AddressOf a.SaveFolderSetting : read = AddressOf b.ReadFileSetting
            End Select

            ' Nothing saved yet: reading empties the control.
            read()
            Assert.Equal("", again.Text)
            save()
            ' The folder now holds exactly one file, named from the prefix, the key "K" and the
            ' control name.
            Assert.Equal({"FPathKtxtPath.xml"}, Directory.GetFiles(dir).Select(Function(f) Path.GetFileName(f)))
            ' The linked text is saved as the text content of an XML element.
            Assert.Contains(">/data/in/list.csv</", File.ReadAllText(Path.Combine(dir, "FPathKtxtPath.xml")))
            read()
            Assert.Equal("/data/in/list.csv", again.Text)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub MissingSaveFolderIsReportedAndNothingIsWritten()
        ' This folder is never created.
        Dim dir = Path.Combine(Path.GetTempPath(), "dlg-missing-" & Guid.NewGuid().ToString("N"))
        Dim tb As New TextBox With {.Name = "txtPath", .Text = "/data/in/list.csv"}
        ' Both calls show a message box naming the missing folder, and each is answered with "OK".
        Using ans As New DialogAnswerer()
            Using dlg As New SaveFileDialogExBase With {.FilePathLinkControl = tb,
                    .FilePathSaveDirMode = SaveFileDialogExBase.FilePathSaveDirModeList.Normal, .FilePathSaveDir = dir}
                dlg.SaveFileSetting()
                dlg.ReadFileSetting()
            End Using
            Assert.Equal(2, ans.Messages.Count)
            Assert.All(ans.Messages, Sub(m) Assert.Contains("保存先のパス：" & dir, m))
        End Using
        ' The text is left as it was, and no folder was created by either call.
        Assert.Equal("/data/in/list.csv", tb.Text)
        Assert.False(Directory.Exists(dir))
    End Sub

#End Region

End Class

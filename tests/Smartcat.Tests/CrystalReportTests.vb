Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Norroto.West.CrystalReport
Imports Norroto.West.CrystalReport.EnumType
Imports Norroto.West.CrystalReport.Forms
Imports Xunit

''' <summary>
''' Report printing (004) on the report-engine stand-in: the print settings dialog and its settings
''' file, printing a report with the saved settings, and the preview with its print button. The
''' printers are CUPS queues that print to nothing (stubs/cups/start.sh): SmartcatPrinterA (the
''' default) and SmartcatPrinterB, each with sizes A4 (RawKind 9), A5 (11), Letter (1) and trays
''' Auto (7), Manual (4) and "Tray 2" (a Custom kind, 257).
''' </summary>
Public Class CrystalReportTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own temporary folder, so a settings file saved by one test is never read
    ''' by another. The "N" format writes the GUID as bare hex digits.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "crpt-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Titles of product windows that opened without being expected. NoOtherWindow adds to it and
    ''' Dispose fails the test when it is not empty, so a stray window is reported instead of left
    ''' waiting for a user.
    ''' </summary>
    Private ReadOnly _unexpected As New List(Of String)

    Public Sub New()
        ' Climbs five folders up from the test binaries to the folder that holds
        ' stubs/cups/start.sh.
        Dim root = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))
        ' The script path is wrapped in quotes so that a root containing spaces still reaches bash
        ' as one argument. UseShellExecute False starts bash directly.
        Using p = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(root, "stubs", "cups", "start.sh") & """") With {.UseShellExecute = False})
            ' The constructor waits for the script so the printer queues exist before any dialog
            ' lists them.
            p.WaitForExit()
            Assert.True(p.ExitCode = 0, "stubs/cups/start.sh failed: CUPS (stubs/prepare.sh installs it) gives the tests their printers")
        End Using
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes the PrintInfoSales.xml written inside the folder. It
        ' runs before the check on _unexpected, so the folder is removed even when that assertion
        ' fails.
        Directory.Delete(_dir, True)
        ' This fails after the test body when NoOtherWindow had to close any product window.
        Assert.Empty(_unexpected)
    End Sub

    ''' <summary>A manager saving to the test's folder, with every setting left to the user.</summary>
    Private Function NewManager() As CrystalReportManager
        ' Paper size and source are set to User, and the orientation and margin flags are True, so
        ' every field of the dialog is used and applied from the saved file. The access key
        ' "Sales" is the part that appears in the checked file name PrintInfoSales.xml.
        Return New CrystalReportManager With {
            .PrintSettingSaveDirMode = CrystalReportManager.PrintSettingSaveDirModeList.Normal,
            .PrintSettingSaveDir = _dir, .PrintSettingAccessKey = "Sales",
            .SettingModePaperSize = CrptPrintSettingType.User, .SettingModePaperSource = CrptPrintSettingType.User,
            .SettingModePaperOrientation = True, .SettingModePaperMargin = True}
    End Function

    ''' <summary>Fills the print settings dialog as a user does and presses OK.</summary>
    Private Shared Function FillPrintDialog(printer As String, sizeRawKind As Integer, sourceName As String,
                                            landscape As Boolean, margins() As String) As Func(Of Form, Boolean)
        ' The returned handler acts only on the print settings dialog. For any other form it
        ' returns False, which means it did not handle that form.
        Return Function(f)
                   If Not TypeOf f Is CrystalReportPrintDialog Then Return False
                   ' The printer is chosen by queue name and the size by its RawKind through
                   ' SelectedValue, so 11 selects A5.
                   Find(Of ComboBox)(f, "cmbPrinter").SelectedValue = printer
                   Find(Of ComboBox)(f, "cmbPaperSize").SelectedValue = sizeRawKind
                   ' The source is matched by its shown text because "Tray 2" has a Custom kind
                   ' (257). FindStringExact gives -1 when no item matches, which leaves the combo
                   ' with no selection.
                   Find(Of ComboBox)(f, "cmbPaperSource").SelectedIndex = Find(Of ComboBox)(f, "cmbPaperSource").FindStringExact(sourceName)
                   ' Landscape checks the Yoko button and portrait the Tate one. The margins
                   ' follow in the order left, right, top, bottom.
                   Find(Of RadioButton)(f, If(landscape, "optPaperOrientationYoko", "optPaperOrientationTate")).Checked = True
                   Find(Of TextBox)(f, "txtPageMarginLeft").Text = margins(0)
                   Find(Of TextBox)(f, "txtPageMarginRight").Text = margins(1)
                   Find(Of TextBox)(f, "txtPageMarginTop").Text = margins(2)
                   Find(Of TextBox)(f, "txtPageMarginBottom").Text = margins(3)
                   ' OK is pressed through BeginInvoke so the click runs after this handler has
                   ' returned, inside the dialog's own message loop, rather than within the call
                   ' that is showing it.
                   f.BeginInvoke(New Action(Sub() Find(Of Button)(f, "btnOK").PerformClick()))
                   Return True
               End Function
    End Function

    ''' <summary>What the print settings dialog shows: printer|size|source|landscape|margins.</summary>
    Private Shared Function Shown(f As Form) As String
        ' The Boolean joins as "True" or "False", so the fourth part reads True for landscape.
        Return String.Join("|", Find(Of ComboBox)(f, "cmbPrinter").Text, Find(Of ComboBox)(f, "cmbPaperSize").Text,
                           Find(Of ComboBox)(f, "cmbPaperSource").Text, Find(Of RadioButton)(f, "optPaperOrientationYoko").Checked,
                           Find(Of TextBox)(f, "txtPageMarginLeft").Text, Find(Of TextBox)(f, "txtPageMarginRight").Text,
                           Find(Of TextBox)(f, "txtPageMarginTop").Text, Find(Of TextBox)(f, "txtPageMarginBottom").Text)
    End Function

    <Fact>
    Public Sub PrintDialog_SavesTheChosenSettingsAndShowsThemAgain()
        ' Printer B, A5 (RawKind 11), Tray 2, landscape and margins of 12.5, 10, 5 and 0 mm. Each
        ' of these is read back by the second dialog below.
        Using New DialogAnswerer(FillPrintDialog("SmartcatPrinterB", 11, "Tray 2", True, {"12.5", "10", "5", "0"}))
            ' ShowPrintDialog returns True only once OK has been accepted, and at that point the
            ' file exists.
            Assert.True(NewManager().ShowPrintDialog())
        End Using
        Assert.True(File.Exists(Path.Combine(_dir, "PrintInfoSales.xml")))

        Dim seen As String = Nothing
        ' A new manager on the same folder opens the dialog again. The handler records what the
        ' dialog shows from the file and then cancels.
        Using New DialogAnswerer(Function(f)
                                     If Not TypeOf f Is CrystalReportPrintDialog Then Return False
                                     seen = Shown(f)
                                     f.BeginInvoke(New Action(Sub() Find(Of Button)(f, "btnCancel").PerformClick()))
                                     Return True
                                 End Function)
            ' Cancel makes ShowPrintDialog return False.
            Assert.False(NewManager().ShowPrintDialog())
        End Using
        ' Each value comes back from the file, including "12.5" as it was typed and the size shown
        ' by its name.
        Assert.Equal("SmartcatPrinterB|A5|Tray 2|True|12.5|10|5|0", seen)
    End Sub

    <Fact>
    Public Sub PrintDialog_WithAnInputError_StaysOpenAndSavesNothing()
        ' errors stays Nothing until the error view has been read.
        Dim errors As String = Nothing
        ' pressedOK makes the dialog be filled only the first time it is offered.
        Dim pressedOK = False
        Using New DialogAnswerer(Function(f)
                                     ' The error view is answered first. Its messages are joined
                                     ' and it is closed, which leaves the print settings dialog
                                     ' open behind it.
                                     If TypeOf f Is ZenneNo.MyErrorView Then
                                         errors = String.Join(",", Find(Of ListBox)(f, "lstError").Items.Cast(Of ZenneNo.Forms.FormErrorInfo).Select(Function(i) i.Msg))
                                         Find(Of Button)(f, "btnClose").PerformClick()
                                         Return True
                                     End If
                                     If Not TypeOf f Is CrystalReportPrintDialog Then Return False
                                     ' Returning False even after filling the dialog keeps it
                                     ' being offered to this handler, so a later call can cancel
                                     ' it.
                                     If Not pressedOK Then   ' a margin with two decimals
                                         pressedOK = FillPrintDialog("SmartcatPrinterB", 11, "Manual", False, {"1.23", "0", "0", "0"})(f)
                                         Return False
                                     End If
                                     ' The dialog is left alone until the error view has been read
                                     ' and closed.
                                     If errors Is Nothing Then Return False
                                     f.BeginInvoke(New Action(Sub() Find(Of Button)(f, "btnCancel").PerformClick()))
                                     Return True
                                 End Function)
            ' Because OK failed and Cancel followed, ShowPrintDialog returns False.
            Assert.False(NewManager().ShowPrintDialog())
        End Using
        ' The left-margin message shows that "1.23", with its two decimals, was the rejected
        ' field.
        Assert.Contains("余白(左)", errors)
        ' No file means the rejected OK wrote nothing.
        Assert.False(File.Exists(Path.Combine(_dir, "PrintInfoSales.xml")))
    End Sub

    ''' <summary>Settings as the dialog saves them: printer B, A5, "Tray 2", landscape, margins in 0.1 mm.</summary>
    Private Sub SaveSettings(Optional printer As String = "SmartcatPrinterB")
        ' Writes the file in the shape the dialog saves, so the print tests start from known
        ' settings without driving the dialog. Margins are stored in 0.1 mm, so 125 is 12.5 mm.
        ZenneNo.Utility.SharedIO.XmlSerialize(Path.Combine(_dir, "PrintInfoSales.xml"), GetType(CrystalReportPrintSetting),
            New CrystalReportPrintSetting With {
                .IsReadComplete = True, .MyPrinterName = printer, .MyPaperSize = 11, .MyPaperSizeName = "A5",
                .MyPaperSource = 257, .MyPaperSourceName = "Tray 2", .MyPaperOrientation = CrptPaperOrientation.Yoko,
                .MyPaperUseMargin = True, .MyPageMarginLeft = 125, .MyPageMarginRight = 100, .MyPageMarginTop = 50, .MyPageMarginBottom = 0})
    End Sub

    ''' <summary>A window of the product other than a message box is closed and fails the test.</summary>
    Private Function NoOtherWindow(f As Form) As Boolean
        ' Forms that are not FormExBase, such as message boxes, are left to the answers passed to
        ' DialogAnswerer.
        If Not TypeOf f Is ZenneNo.Forms.FormExBase Then Return False
        ' The title is kept for Dispose to report. Closing the form lets the code that opened it
        ' carry on.
        _unexpected.Add(f.Text)
        f.Close()
        Return True
    End Function

    <Theory>
    <InlineData(True, PaperOrientation.Landscape)>
    <InlineData(False, PaperOrientation.Portrait)>
    Public Sub Print_AfterYes_PrintsWithTheSavedSettings(orientationByUser As Boolean, expected As PaperOrientation)
        ' The saved settings are printer B, A5, Tray 2, Yoko and margins of 12.5, 10, 5 and 0 mm.
        SaveSettings()
        Dim manager = NewManager()
        ' When the flag is False the saved Yoko is not applied and the report prints portrait, as
        ' the second data row expects.
        manager.SettingModePaperOrientation = orientationByUser
        Dim rpt As New ReportClass
        ' "Yes" and "OK" answer the two message boxes, and both are counted.
        Using answers As New DialogAnswerer(AddressOf NoOtherWindow, "Yes", "OK")
            Assert.True(manager.Print(rpt))
            Assert.Equal(2, answers.Messages.Count)
        End Using
        Assert.Equal(1, rpt.PrintCount)
        ' In the preview test the order dialog sets 2 copies, no collation and current page 3,
        ' which gives 2, False, 3, 3. That makes the arguments copies, collation and a page range;
        ' here they are 1, True, 0, 0.
        Assert.Equal(New Object() {1, True, 0, 0}, rpt.LastPrintArgs)
        With rpt.PrintOptions
            Assert.Equal("SmartcatPrinterB", .PrinterName)
            Assert.Equal(11, CInt(.PaperSize))
            Assert.Equal(257, CInt(.PaperSource))
            Assert.Equal("Tray 2", .CustomPaperSource.SourceName)
            Assert.Equal(expected, .PaperOrientation)
            ' MarginValue 567 a centimetre: 12.5 mm → 709, 10 mm → 567, 5 mm → 284
            Assert.Equal({709, 567, 284, 0}, {.PageMargins.leftMargin, .PageMargins.rightMargin, .PageMargins.topMargin, .PageMargins.bottomMargin})
        End With
    End Sub

    <Theory>
    <InlineData("Sales", "No", "印刷を実行しますか？")>
    <InlineData("", "Yes", "アクセスキー")>
    Public Sub Print_DeclinedOrWithoutAccessKey_PrintsNothing(key As String, answer As String, lastMessage As String)
        ' With key "Sales" the start question is answered No. With an empty key the last message
        ' is the one about the access key. In both cases Print returns False.
        Dim manager = NewManager()
        manager.PrintSettingAccessKey = key
        Dim rpt As New ReportClass
        Using answers As New DialogAnswerer(AddressOf NoOtherWindow, answer)
            Assert.False(manager.Print(rpt))
            ' Only the last message is checked, so messages shown before it do not matter.
            Assert.Contains(lastMessage, answers.Messages.Last())
        End Using
        Assert.Equal(0, rpt.PrintCount)
    End Sub

    ''' <summary>
    ''' A printer name saved on another machine (say, a redirected printer with a session number) is
    ''' rewritten on reading: with the given text, or with the matching part of an installed printer.
    ''' </summary>
    <Theory>
    <InlineData("SmartcatPrinterB-on-PC7", "-on-PC\d+", "")>
    <InlineData("SmartcatPrinterQ", "Printer[B-Z]", Nothing)>
    Public Sub Print_RewritesTheSavedPrinterName(saved As String, find As String, text As String)
        ' The saved printer name matches neither installed queue, SmartcatPrinterA or
        ' SmartcatPrinterB, until it is rewritten.
        SaveSettings(saved)
        Dim manager = NewManager()
        ' The start and end messages are turned off, so DialogAnswerer needs no answers and only
        ' guards against other windows.
        manager.IsPrintStartMsg = False
        manager.IsPrintEndMsg = False
        ' First row: the match "-on-PC7" is replaced by the empty text. Second row: the text is
        ' Nothing, so the match "PrinterQ" is replaced by the part of an installed printer that
        ' fits the pattern. That part is "PrinterB", because [B-Z] does not match A.
        manager.ReplacePrinterNameToFind = find
        manager.ReplacePrinterNameToText = text
        Dim rpt As New ReportClass
        Using New DialogAnswerer(AddressOf NoOtherWindow)
            Assert.True(manager.Print(rpt))
        End Using
        ' Both rewrites end on printer B.
        Assert.Equal("SmartcatPrinterB", rpt.PrintOptions.PrinterName)
    End Sub

    <Fact>
    Public Sub Print_WithoutSavedSettings_AsksForThemSavesThemAndPrints()
        ' The folder is empty, so Print has no saved settings and opens the dialog.
        Dim manager = NewManager()
        manager.IsPrintStartMsg = False
        manager.IsPrintEndMsg = False
        Dim rpt As New ReportClass
        ' The dialog is filled with printer A, Letter (RawKind 1), the Manual tray, portrait, and
        ' 2 mm top and bottom margins. "OK" answers the single message left.
        Using answers As New DialogAnswerer(FillPrintDialog("SmartcatPrinterA", 1, "Manual", False, {"0", "0", "2", "2"}), "OK")
            Assert.True(manager.Print(rpt))
            Assert.Equal(1, answers.Messages.Count)
        End Using
        Assert.Equal(1, rpt.PrintCount)
        ' Manual is tray kind 4. A 2 mm margin at 567 per centimetre is 113.4, which is stored as
        ' 113.
        Assert.Equal("SmartcatPrinterA|1|4|Portrait|113", String.Join("|", rpt.PrintOptions.PrinterName, CInt(rpt.PrintOptions.PaperSize),
                     CInt(rpt.PrintOptions.PaperSource), rpt.PrintOptions.PaperOrientation, rpt.PrintOptions.PageMargins.topMargin))
        ' Settings entered during Print are also saved for the next run.
        Assert.True(File.Exists(Path.Combine(_dir, "PrintInfoSales.xml")))
    End Sub

    ''' <summary>Moves the X pointer onto the control's point and sends the xdotool actions there.</summary>
    Private Shared Sub PointerAt(c As Control, p As Point, actions As String)
        ' PointToScreen turns a point relative to the toolbar into screen coordinates for the X
        ' pointer.
        Dim at = c.PointToScreen(p)
        Xdo.Run("mousemove " & at.X & " " & at.Y & " " & actions)
    End Sub

    <Theory>
    <InlineData(True, "2|False|3|3", 2)>
    <InlineData(False, "1|True|0|0", 1)>
    Public Sub Preview_ShowsTheReportAndDataAndItsPrintButtonPrints(orderDialog As Boolean, printArgs As String, messages As Integer)
        ' The saved settings are used, so the preview's print needs no settings dialog.
        SaveSettings()
        Dim manager = NewManager()
        ' True makes printing go through the order dialog, which the handler fills with 2 copies,
        ' no collation and the current page.
        manager.ShowPrintOrderDialog = orderDialog
        Dim rpt As New ReportClass
        ' Two rows, so the data grid is expected to show 2 rows.
        Dim data = {New With {.Code = "A1", .Qty = 3}, New With {.Code = "B2", .Qty = 5}}.ToList()
        Dim shown As String = ""
        Dim ticks = 0
        Dim pressedAt = 0
        ' The handler is called repeatedly for the open preview, and ticks counts those calls. It
        ' moves through stages: the first call, then waiting for the data grid, then waiting for
        ' the print to finish.
        Dim handler = Function(f As Form) As Boolean
                          If TypeOf f Is ZenneNo.PrintOrderDialog Then
                              Find(Of NumericUpDown)(f, "numNCopies").Value = 2
                              Find(Of CheckBox)(f, "chkCollated").Checked = False
                              Find(Of RadioButton)(f, "rdoPrintPageRangeNowPage").Checked = True
                              ' Print is pressed after the handler returns, as with the settings
                              ' dialog.
                              f.BeginInvoke(New Action(Sub() Find(Of Button)(f, "btnPrint").PerformClick()))
                              Return True
                          End If
                          If Not TypeOf f Is CrystalReportViewForm Then Return False
                          ticks += 1
                          Dim viewer = Find(Of CrystalReportViewerExBase)(f, "rptViewer")
                          ' Single fails the test if the viewer has no toolbar or more than one.
                          Dim bar = viewer.Controls.OfType(Of ToolStrip).Single()
                          Dim button = bar.Items("NewPrint").Bounds
                          ' The centre of the NewPrint button in toolbar coordinates, using
                          ' integer halves. For example, a 23 by 22 button at (100, 0) gives (111,
                          ' 11).
                          Dim middle = button.Location + New Size(button.Width \ 2, button.Height \ 2)
                          Select Case ticks
                              Case 1  ' the report is shown; the user pages on to page 3 and opens the data grid
                                  ' Records whether the viewer shows this very report and whether
                                  ' the data panel starts collapsed.
                                  shown = (viewer.ReportSource Is rpt) & "|" & Find(Of SplitContainer)(f, "spcMain").Panel2Collapsed
                                  ' Page 3 is what the order dialog's current-page choice turns
                                  ' into the page range 3 to 3.
                                  viewer.ShowNthPage(3)
                                  PointerAt(bar, middle, "windowfocus 1 key ctrl+d")   ' keys to the window under the pointer (X focus PointerRoot)
                              Case Else
                                  If pressedAt = 0 Then   ' once the data grid is open (or after 50 ticks), presses the print button
                                      Dim collapsed = Find(Of SplitContainer)(f, "spcMain").Panel2Collapsed
                                      ' While the panel stays collapsed the handler waits, up to
                                      ' 50 calls. After that the collapsed state is recorded and
                                      ' fails the final comparison.
                                      If collapsed AndAlso ticks < 50 Then Return False
                                      ' Expected here: False for the panel, now open, and 2 rows.
                                      shown &= "|" & collapsed & "|" & Find(Of DataGridView)(f, "dgvData").Rows.Count
                                      ' The click goes through the X pointer, as a user's would.
                                      ' pressedAt marks the call so the wait below is counted from
                                      ' it.
                                      PointerAt(bar, middle, "click 1")
                                      pressedAt = ticks
                                      Return False
                                  End If
                                  ' The print has finished once PrintCount is non-zero and no
                                  ' modal form other than the preview is open, such as the order
                                  ' dialog or a message box.
                                  If rpt.PrintCount = 0 OrElse Application.OpenForms.Cast(Of Form).Any(Function(o) o.Modal AndAlso o IsNot f) Then
                                      ' Up to 50 further calls are allowed after the click.
                                      If ticks < pressedAt + 50 Then Return False
                                      shown = "stuck"   ' thrown to unwind the open windows
                                      Throw New Xunit.Sdk.XunitException("the print did not finish")
                                  End If
                                  ' Closing the preview ends the Preview call, which then returns
                                  ' True.
                                  f.Close()
                                  Return True
                          End Select
                          Return False
                      End Function
        Using answers As New DialogAnswerer(handler, "Yes", "OK")
            Assert.True(manager.Preview(rpt, data))
            ' The count of answered messages differs between the two data rows: 2 with the order
            ' dialog and 1 without.
            Assert.Equal(messages, answers.Messages.Count)
        End Using
        ' The report shown, the panel collapsed at first, the panel open after ctrl+d, and 2 data
        ' rows.
        Assert.Equal("True|True|False|2", shown)
        Assert.Equal(1, rpt.PrintCount)
        Assert.Equal(printArgs, String.Join("|", rpt.LastPrintArgs))
    End Sub

End Class

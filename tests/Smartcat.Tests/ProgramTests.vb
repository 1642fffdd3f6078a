Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Norroto.Ss.Smartcat
Imports Xunit

''' <summary>
''' The program's start and its screen, driven as a user would: the program runs from the test
''' folder, where its exe, data files (PATTERN, Xsd, LogWriter.Config.xml) and log folder lie.
''' </summary>
Public Class ProgramTests

    Friend Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>The screen as Main opens it, shown and loaded.</summary>
    Friend Shared Function OpenScreen() As SSS
        Dim form As New SSS()
        form.SharedInfo = New MyApplication.SharedInformation()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Collects the messages of FormExBase's error list window and closes it.</summary>
    Friend Shared Function ErrorListCloser(messages As List(Of String)) As Func(Of Form, Boolean)
        Return Function(f)
                   If Not TypeOf f Is ZenneNo.MyErrorView Then Return False
                   For Each item As ZenneNo.Forms.FormErrorInfo In Find(Of ListBox)(f, "lstError").Items
                       messages.Add(item.Msg)
                   Next
                   f.Close()
                   Return True
               End Function
    End Function

    Private Shared Function TodayLog() As String
        Dim p = Path.Combine(Folder, "log", Date.Now.ToString("yyyyMMdd") & "-TRC.log")
        Return If(File.Exists(p), File.ReadAllText(p, Encoding.GetEncoding("shift_jis")), "")
    End Function

    ''' <summary>The X windows shown whose title holds the screen's "Cat" (xdotool matches the title's ASCII part only).</summary>
    Private Shared Function ShownScreens() As String()
        Return Xdo.Run("search --onlyvisible --name Cat").Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Shared Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim limit = Date.Now.AddSeconds(seconds)
        While Not condition()
            If Date.Now > limit Then Return False
            Thread.Sleep(200)
        End While
        Return True
    End Function

    <Fact>
    Public Sub MainLogsItsStartAndRefusesASecondCopy()
        ' A copy of the mono binary named like the program, so that its process name is the
        ' program's own, as ./start.sh runs it.
        Dim launcher = Path.Combine(Folder, "NorrotoSsSmartcat")
        Dim mono = If(File.Exists("/usr/bin/mono-sgen"), "/usr/bin/mono-sgen", "/usr/bin/mono")
        If Not File.Exists(launcher) Then File.Copy(mono, launcher)
        Process.Start("chmod", "+x """ & launcher & """").WaitForExit()
        Dim before = TodayLog().Length
        Dim windowsBefore = ShownScreens()
        Dim info As New ProcessStartInfo(launcher, "NorrotoSsSmartcat.exe") With {.WorkingDirectory = Folder, .UseShellExecute = False}
        Dim first As Process = Process.Start(info)
        Dim second As Process = Nothing
        Try
            ' the second copy starts once the first shows its screen, so that the first is past its count
            Assert.True(WaitFor(Function() ShownScreens().Except(windowsBefore).Any(), 60))
            Assert.Contains("起動処理開始しました。", TodayLog().Substring(before))
            Assert.Contains("バージョン : 1.0.0.0", TodayLog().Substring(before))
            second = Process.Start(info)
            Assert.True(WaitFor(Function() TodayLog().Substring(before).Contains("既に起動しています。"), 60))
            ' the refusal is shown in a message box; the user presses Enter and the copy ends
            Assert.True(WaitFor(Function()
                                    Dim keys As New ProcessStartInfo("xdotool", "search --name """" key --window %@ Return") With {.UseShellExecute = False, .RedirectStandardError = True}
                                    Process.Start(keys).WaitForExit()
                                    Return second.WaitForExit(1000)
                                End Function, 60))
            Assert.False(first.HasExited)
        Finally
            If second IsNot Nothing AndAlso Not second.HasExited Then second.Kill()
            If Not first.HasExited Then first.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ScreenLoadListsPatternsAndShowsTheSelectedDescription()
        Using form = OpenScreen()
            Assert.Equal("スマートCat（イージー出荷）サービスレベル入替え対応ツール", form.Text)
            Dim patterns = Find(Of ComboBox)(form, "cmbPattern")
            Assert.Contains("Standard", patterns.Items.Cast(Of String)())
            Assert.Equal("Standard", patterns.Text)
            Assert.StartsWith("標準パターン: 配達時間帯 (SERVICE_LEVEL)", Find(Of Label)(form, "lblXmlInfo").Text)
            Assert.Equal("", Find(Of TextBox)(form, "txtCompanyName").Text)
        End Using
    End Sub

    <Fact>
    Public Sub SkipPostgresSwitchesTheDbNameLabelAndDisablesHostAndPort()
        Using form = OpenScreen()
            Dim skip = Find(Of CheckBox)(form, "chkSkipPostgres")
            skip.Checked = True
            Assert.Equal("DB接続文字列", Find(Of Label)(form, "lblDbName").Text)
            Assert.False(Find(Of TextBox)(form, "txtDbHost").Enabled)
            Assert.False(Find(Of TextBox)(form, "txtDbPort").Enabled)
            skip.Checked = False
            Assert.Equal("DB名", Find(Of Label)(form, "lblDbName").Text)
            Assert.True(Find(Of TextBox)(form, "txtDbHost").Enabled)
            Assert.True(Find(Of TextBox)(form, "txtDbPort").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub RunRefusesAnEmptyCompanyNameWithItsMessage()
        Dim messages As New List(Of String)
        Using form = OpenScreen(), answerer As New DialogAnswerer(ErrorListCloser(messages))
            Find(Of Button)(form, "btnExec1").PerformClick()
            Assert.True(form.Visible)
        End Using
        Assert.Equal(1, messages.Count)
        Assert.Contains("必須入力項目です。", messages(0))
    End Sub

    <Fact>
    Public Sub ErrorInfoGivesEachExceptionOfAChainOnce()
        Dim info As String = Nothing
        Try
            Try
                Throw New IOException("内側のエラー")
            Catch inner As IOException
                Throw New Exception("外側のエラー", inner)
            End Try
        Catch ex As Exception
            info = Utility.LogMessageUtility.GetBaseExceptionInfo(ex)
        End Try
        Assert.Equal(1, Regex.Matches(info, "外側のエラー").Count)
        Assert.Equal(1, Regex.Matches(info, "内側のエラー").Count)
        Assert.Equal(2, Regex.Matches(info, "\[ システム定義のエラーメッセージ \]").Count)
    End Sub
End Class

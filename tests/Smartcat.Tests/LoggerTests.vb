Imports System.IO
Imports System.Text
Imports Logger
Imports Xunit

''' <summary>
''' Logger as the program uses it: LogWriter.Config.xml in the base directory decides folder, level and retention.
''' </summary>
Public Class LoggerTests
    Implements IDisposable

    ''' <summary>
    ''' The logger reads its settings from this file, and each test writes its own.
    ''' </summary>
    Private ReadOnly _configPath As String = AppDomain.CurrentDomain.BaseDirectory & "LogWriter.Config.xml"
    ''' <summary>
    ''' Holds the file found before the test, which Dispose puts back.
    ''' </summary>
    Private ReadOnly _savedConfig As Byte()
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "logger-test-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        If File.Exists(_configPath) Then _savedConfig = File.ReadAllBytes(_configPath)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Restores the earlier file, or deletes it if there was none.
        If _savedConfig IsNot Nothing Then File.WriteAllBytes(_configPath, _savedConfig) Else File.Delete(_configPath)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' Level and retention go in as numbers, and log file names use the yyyyMMdd date.
    ''' </summary>
    Private Sub WriteConfig(level As Integer, retention As Integer)
        File.WriteAllText(_configPath, "<?xml version=""1.0"" encoding=""utf-8""?><LogWriterSettings>" &
            "<LogOutputFolder>" & _folder & "</LogOutputFolder><LogOutputFormat>yyyyMMdd</LogOutputFormat>" &
            "<LogRetention>" & retention & "</LogRetention><LogOutputLevel>" & level & "</LogOutputLevel></LogWriterSettings>")
    End Sub

    ''' <summary>
    ''' Today's log is named by date plus -TRC.log; the result is an empty string when nothing was
    ''' written.
    ''' </summary>
    Private Function TodayLog() As String
        Dim p = Path.Combine(_folder, Date.Now.ToString("yyyyMMdd") & "-TRC.log")
        Return If(File.Exists(p), File.ReadAllText(p, Encoding.GetEncoding("shift_jis")), "")
    End Function

    <Fact>
    Public Sub WritesAtOrAboveLevelInShiftJis()
        ' At level WARN the info line is dropped, while warnings and errors are kept.
        WriteConfig(LogWriterUtility.LogLevel.WARN, 10)
        LogWriterUtility.LogInfo("情報メッセージ")
        ' LogAdd adds a name : value line to the entry.
        LogWriterUtility.LogWarn("警告メッセージ", LogWriterUtility.LogAdd("バージョン", "1.0.0.0"))
        LogWriterUtility.LogError("エラーメッセージ")
        Dim text = TodayLog()
        Assert.DoesNotContain("情報メッセージ", text)
        Assert.Contains("警告メッセージ", text)
        Assert.Contains("バージョン : 1.0.0.0", text)
        Assert.Contains("ログ出力レベル : ERROR", text)
        Assert.Contains("エラーメッセージ", text)
    End Sub

    <Fact>
    Public Sub LogCleanKeepsConfiguredNumberOfFiles()
        ' A retention of 3 keeps three log files.
        WriteConfig(LogWriterUtility.LogLevel.INFO, 3)
        Directory.CreateDirectory(_folder)
        For i = 1 To 5
            Dim p = Path.Combine(_folder, "2020010" & i & "-TRC.log")
            File.WriteAllText(p, "x")
            ' Write times rise with the day, so the two oldest files, those of the 1st and 2nd,
            ' are the ones removed.
            File.SetLastWriteTime(p, New Date(2020, 1, i))
        Next
        LogWriterUtility.LogClean()
        Dim left = Directory.GetFiles(_folder, "*-TRC.log").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
        Assert.Equal({"20200103-TRC.log", "20200104-TRC.log", "20200105-TRC.log"}, left)
    End Sub

    <Fact>
    Public Sub WithoutConfigNothingIsWritten()
        ' With no settings file nothing is written, no folder is made and the reported folder is
        ' empty.
        File.Delete(_configPath)
        LogWriterUtility.LogError("書かれない")
        LogWriterUtility.LogClean()
        Assert.False(Directory.Exists(_folder))
        Assert.Equal("", LogWriterUtility.GetLogFolder())
    End Sub
End Class

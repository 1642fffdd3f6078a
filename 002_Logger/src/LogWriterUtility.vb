' Writes trace logs to text files, with settings read from an XML file beside the executable.
' Callers build an optional Hashtable of labelled fields with the LogAdd helpers and pass it to a
' level method, which reaches Logging (multi-line block) or LoggingLine (single line). Every
' public entry point calls LoadSetting first, which re-reads the config into the shared MyConfig
' on each call and aborts the call when the file is absent. LogClean prunes old trace and SQL
' files down to the retention count.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports System.Reflection

''' <summary>
''' Filled by XmlSerializer from LogWriter.Config.xml, so every value arrives as a string and is
''' converted by the read-only properties below.
''' </summary>
Public Class LogWriterSettings
    Public Property LogOutputFolder As String
    Public Property LogOutputFormat As String
    Public Property LogRetention As String
    Public Property LogOutputLevel As String

    ''' <summary>
    ''' A non-numeric or empty level falls back to INFO (1), so DEBUG output then stays off.
    ''' </summary>
    Public ReadOnly Property LogLevel As Integer
        Get
            If IsNumeric(LogOutputLevel) Then
                Return CInt(LogOutputLevel)
            Else
                Return LogWriterUtility.LogLevel.INFO
            End If
        End Get
    End Property

    ''' <summary>
    ''' Number of newest files DeleteLog keeps for each pattern; a non-numeric value falls back to
    ''' 10.
    ''' </summary>
    Public ReadOnly Property LogRetentionNum As Integer
        Get
            If IsNumeric(LogRetention) Then
                Return CInt(LogRetention)
            Else
                Return 10
            End If
        End Get
    End Property
End Class

Public Class LogWriterUtility
#Region "Enum"
    ''' <summary>
    ''' Lower values are more verbose; a message is written only when its level is at least the
    ''' configured level, and the values double as indexes into LogLevelName.
    ''' </summary>
    Public Enum LogLevel
        DEBUG = 0
        INFO = 1
        WARN = 2
        [ERR] = 3
        FATAL = 4
    End Enum

    Private Enum EventType
        FormLoad = 0
        FormClose = 1
        FormClear = 2
        ButtonClick = 3
    End Enum
#End Region

#Region "Property"
    ''' <summary>
    ''' Replaced by a fresh deserialized object on every successful LoadSetting call, so config
    ''' edits take effect without a restart.
    ''' </summary>
    Public Shared Property MyConfig As LogWriterSettings
    ''' <summary>
    ''' Order must match the LogLevel values, so ERR (3) is printed as "ERROR".
    ''' </summary>
    Private Shared ReadOnly LogLevelName() As String = {"DEBUG", "INFO", "WARN", "ERROR", "FATAL"}
#End Region

#Region "Add"
    Public Shared Function LogAdd() As Hashtable
        Dim kv As New Hashtable
        Return kv
    End Function
    ''' <summary>
    ''' An existing key is overwritten, so the last value wins. When kv is Nothing a new table is
    ''' created, so callers must keep the returned table to chain further fields.
    ''' </summary>
    Public Shared Function LogAdd(key As String, value As String, Optional kv As Hashtable = Nothing) As Hashtable
        If kv Is Nothing Then kv = LogAdd()

        If kv.ContainsKey(key) Then
            kv(key) = value
        Else
            kv.Add(key, value)
        End If
        Return kv
    End Function

    Public Shared Function LogAddFormTitle(value As String, Optional kv As Hashtable = Nothing) As Hashtable
        kv = LogAdd("画面名", value, kv)
        Return kv
    End Function

    Public Shared Function LogAddButtonName(value As String, Optional kv As Hashtable = Nothing) As Hashtable
        kv = LogAdd("ボタン名", value, kv)
        Return kv
    End Function

    Public Shared Function LogAddEventName(value As String, Optional kv As Hashtable = Nothing) As Hashtable
        kv = LogAdd("イベント名", value, kv)
        Return kv
    End Function

    Public Shared Function LogAddTitle(value As String, Optional kv As Hashtable = Nothing) As Hashtable
        kv = LogAdd("概要", value, kv)
        Return kv
    End Function

    ''' <summary>
    ''' Adds one field listing every readable property with a non-null value, one per indented line
    ''' after a header line.
    ''' </summary>
    Public Shared Function LogAddProperties(obj As Object, Optional kv As Hashtable = Nothing) As Hashtable
        Dim sb As New StringBuilder
        sb.AppendLine("以下に表示")
        For Each [property] In obj.GetType.GetProperties
            If [property].CanRead Then
                Dim value = [property].GetValue(obj, Nothing)
                If value IsNot Nothing Then
                    sb.AppendLine("　　[" + [property].Name + "] " & value)
                End If
            End If
        Next

        Return LogAdd("エンティティ内容", sb.ToString, kv)
    End Function

#End Region


#Region "Log"
    Public Shared Sub LogInfo(message As String)
        LogInfo(message, Nothing)
    End Sub

    Public Shared Sub LogInfo(message As String, kv As Hashtable)
        Logging(message, kv, LogLevel.INFO)
    End Sub


    Public Shared Sub LogDebug(message As String)
        LogDebug(message, Nothing)
    End Sub

    Public Shared Sub LogDebug(message As String, kv As Hashtable)
        Logging(message, kv, LogLevel.DEBUG)
    End Sub


    Public Shared Sub LogWarn(message As String)
        LogWarn(message, Nothing)
    End Sub

    Public Shared Sub LogWarn(message As String, kv As Hashtable)
        Logging(message, kv, LogLevel.WARN)
    End Sub


    Public Shared Sub LogError(message As String)
        LogError(message, Nothing)
    End Sub

    Public Shared Sub LogError(message As String, kv As Hashtable)
        Logging(message, kv, LogLevel.ERR)
    End Sub


    Public Shared Sub LogFatal(message As String)
        LogFatal(message, Nothing)
    End Sub

    Public Shared Sub LogFatal(message As String, kv As Hashtable)
        Logging(message, kv, LogLevel.FATAL)
    End Sub


    Public Shared Sub LogLineInfo(message As String)
        LoggingLine(message, LogLevel.INFO)
    End Sub

    Public Shared Sub LogLineDebug(message As String)
        LoggingLine(message, LogLevel.DEBUG)
    End Sub

    Public Shared Sub LogLineWarn(message As String)
        LoggingLine(message, LogLevel.WARN)
    End Sub

    Public Shared Sub LogLineError(message As String)
        LoggingLine(message, LogLevel.ERR)
    End Sub

    Public Shared Sub LogLineFatal(message As String)
        LoggingLine(message, LogLevel.FATAL)
    End Sub

    Public Shared Sub LogMemDebug()
        If LoadSetting() > 0 Then
            Return
        End If
        If MyConfig.LogLevel > LogLevel.DEBUG Then
            Return
        End If
        Dim memoryInfo As String
        Dim perfCounter As New System.Diagnostics.PerformanceCounter
        Try
            ' 利用可能なメモリサイズ
            perfCounter.CategoryName = "Memory"
            perfCounter.CounterName = "Available KBytes"

            ' 初回のみゼロが返されるため呼び出し
            perfCounter.NextValue()

            ' 自身が使用しているメモリサイズと空きメモリサイズ
            memoryInfo = "メモリ情報 " + String.Format("  使用: {0,6:#,##0.0}MB", My.Application.Info.WorkingSet / 1024 / 1024) _
                    + String.Format("  空き: {0,6:#,##0.0}MB", perfCounter.NextValue() / 1024)
            LoggingLine(memoryInfo, LogLevel.DEBUG)
        Finally
            If perfCounter IsNot Nothing Then perfCounter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when the config file is missing.
    ''' </summary>
    Public Shared Sub LogClean()
        If LoadSetting() > 0 Then
            Return
        End If

        DeleteLog("*-TRC.log")
        DeleteLog("*-SQL.log")
    End Sub

    ''' <summary>
    ''' GetFilesOrderByDate returns the files newest first, so the loop deletes everything past the
    ''' retention count. For example, with 12 files and retention 10, i runs from 11 to 12 and
    ''' deletes fi(10) and fi(11), the two oldest.
    ''' </summary>
    Private Shared Sub DeleteLog(pattern As String)
        Dim path As String = MyConfig.LogOutputFolder.TrimEnd("\"c)
        Dim fi As FileInfo() = GetFilesOrderByDate(path, pattern)
        Dim i As Integer

        If fi.Count > MyConfig.LogRetentionNum Then
            For i = MyConfig.LogRetentionNum + 1 To fi.Count
                fi(i - 1).Delete()
            Next
        End If
    End Sub

    'ファイル一覧を更新日時順で並び替えて返す
    Private Shared Function GetFilesOrderByDate(ByVal Path As String, pattern As String) As FileInfo()
        Dim dirInfo As New IO.DirectoryInfo(Path)
        Dim i As Integer
        Dim files As FileInfo() = dirInfo.GetFiles(pattern)

        ' With no matching files this is an empty array, and the sort and reverse below are
        ' no-ops.
        Dim datetimes As DateTime() = New DateTime(files.Length - 1) {}

        For i = 0 To files.Length - 1
            datetimes(i) = files(i).LastWriteTime
        Next

        ' Sorts files using their write times as keys (oldest first), then the reverse puts the
        ' newest first.
        Array.Sort(datetimes, files)
        Array.Reverse(files)

        Return files
    End Function

    ''' <summary>
    ''' Returns INFO when the config file is missing, matching the fallback in LogWriterSettings.
    ''' </summary>
    Public Shared Function GetLogLevel() As Integer
        If LoadSetting() > 0 Then
            Return LogLevel.INFO
        End If
        Return MyConfig.LogLevel
    End Function

    Public Shared Function GetLogFolder() As String
        If LoadSetting() > 0 Then
            Return ""
        End If
        Return MyConfig.LogOutputFolder.TrimEnd("\"c)
    End Function

    ''' <summary>
    ''' Uses the same date format as the trace files but without the "-TRC" suffix.
    ''' </summary>
    Public Shared Function GetLogFileName() As String
        If LoadSetting() > 0 Then
            Return ""
        End If
        Return DateTime.Now.ToString(MyConfig.LogOutputFormat) + ".log"
    End Function

    ''' <summary>
    ''' Adds the level name to kv, so a table passed in by the caller gains this entry too.
    ''' </summary>
    Private Shared Sub Logging(message As String, kv As Hashtable, loggingLevel As Integer)
        If LoadSetting() > 0 Then
            Return
        End If
        If MyConfig.LogLevel > loggingLevel Then
            Return
        End If

        kv = LogAdd("ログ出力レベル", LogLevelName(loggingLevel), kv)
        Dim append As Boolean

        Dim dateTime As DateTime = DateTime.Now
        ' The output format decides rotation: with "yyyyMMdd" all calls on one day share one file,
        ' while a finer format splits files more often.
        Dim logfileName As String = dateTime.ToString(MyConfig.LogOutputFormat) + "-TRC.log"
        Dim FilePath As String = MyConfig.LogOutputFolder.TrimEnd("\"c) + "\" + logfileName
        If File.Exists(FilePath) Then
            append = True
        Else
            append = False
        End If

        ' Text is written as Shift_JIS, so characters outside that encoding cannot be stored as
        ' written. Appends when the file exists and creates it otherwise.
        Using sw As StreamWriter = New StreamWriter(FilePath, append, System.Text.Encoding.GetEncoding("shift_jis"))
            sw.WriteLine(New String("*"c, 80))
            sw.WriteLine("[日時] {0}", dateTime.ToString("yyyy/MM/dd HH:mm:ss.fff"))
            If kv IsNot Nothing Then
                ' Hashtable enumeration does not keep insertion order, so the fields may print in
                ' any order.
                For Each key In kv.Keys
                    sw.WriteLine("{0} : {1}", key, kv(key))
                Next
            End If
            sw.WriteLine("[メッセージ]")
            sw.WriteLine(message)
        End Using
    End Sub

    ''' <summary>
    ''' Writes to the same trace file as Logging but as one timestamped line, with no separator or
    ''' fields.
    ''' </summary>
    Private Shared Sub LoggingLine(message As String, loggingLevel As Integer)
        If LoadSetting() > 0 Then
            Return
        End If

        If MyConfig.LogLevel > loggingLevel Then
            Return
        End If

        Dim append As Boolean

        Dim dateTime As DateTime = DateTime.Now
        Dim logfileName As String = dateTime.ToString(MyConfig.LogOutputFormat) + "-TRC.log"
        Dim FilePath As String = MyConfig.LogOutputFolder.TrimEnd("\"c) + "\" + logfileName
        If File.Exists(FilePath) Then
            append = True
        Else
            append = False
        End If

        Using sw As StreamWriter = New StreamWriter(FilePath, append, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim formattedDtm As String = dateTime.ToString("yyyy/MM/dd HH:mm:ss.fff")
            sw.WriteLine("[" + formattedDtm + "] " + message)

        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Returns 1 when the config file is missing, and every caller treats any value above 0 as
    ''' "skip logging". A deserialization error is not caught and reaches the caller.
    ''' </summary>
    Private Shared Function LoadSetting() As Integer
        Dim lwConfigName As String = AppDomain.CurrentDomain.BaseDirectory + "LogWriter.Config.xml"
        Dim s As New XmlSerializer(GetType(LogWriterSettings))

        If Not File.Exists(lwConfigName) Then
            Return 1
        End If

        Using fs As New FileStream(lwConfigName, FileMode.Open, FileAccess.Read)
            MyConfig = CType(s.Deserialize(fs), LogWriterSettings)
            fs.Close()
        End Using

        If String.IsNullOrEmpty(MyConfig.LogOutputFolder) Then
            ' An empty folder setting falls back to a log folder under the application's base
            ' directory, which is then created if needed.
            MyConfig.LogOutputFolder = AppDomain.CurrentDomain.BaseDirectory + "\log"
        End If

        If Not Directory.Exists(MyConfig.LogOutputFolder) Then
            Directory.CreateDirectory(MyConfig.LogOutputFolder)
        End If

        Return 0
    End Function


End Class

' Gathers diagnostic material into a per-run work folder. It runs external programs (any command,
' dir, xcopy, psql), appends their output to Shift_JIS text files, exports tables or query results
' as CSV, copies log folders, and packs the folder into an LZH archive. CreateWorkFolder must be
' called first, because nearly every other method builds its paths from WorkFolder. CSV files and
' psql session logs go to the Data subfolder. Command output flows through execShell into
' WriteText, and replacePath expands path placeholders first. SharedInfo.IsPostgres picks the
' Postgres or non-Postgres route for database exports.
Option Strict On
Option Explicit On
Option Infer On

Imports Norroto.Ss.Smartcat.MyApplication
Imports Norroto.Ss.Smartcat.Manager.DatabaseEntityManagerBase
Imports System.Text
Imports ZenneNo.DataAccess
Imports ZenneNo.IO
Imports System.IO
Imports System.Diagnostics


Namespace Utility
Public Class GetInfoUtility
    ''' <summary>
    ''' Set once by the constructor and read for database settings, connection details and the data
    ''' paths used by replacePath.
    ''' </summary>
    Private _sharedInfo As SharedInformation
    Private ReadOnly Property SharedInfo() As SharedInformation
        Get
            Return _sharedInfo
        End Get
    End Property

    Public Sub New(ByVal sInfo As SharedInformation)
        _sharedInfo = sInfo
    End Sub


    Private _workFolder As String
    Private _workFolderData As String
    Public Property WorkFolder() As String
        Get
            Return _workFolder
        End Get
        Set(ByVal value As String)
            _workFolder = value
        End Set
    End Property
    ''' <summary>
    ''' Computed on every read rather than stored, so it follows WorkFolder. For example,
    ''' "C:\w\run1" gives "C:\w\run1\Data".
    ''' </summary>
    Public ReadOnly Property WorkFolderData() As String
        Get
            Return _workFolder & "\Data"
        End Get
    End Property


    ''' <summary>
    ''' Creates workFolderBase\strXmlFileName and its Data subfolder. Directory.CreateDirectory does
    ''' nothing if a folder already exists, so calling this twice with the same names is harmless.
    ''' It reports False only when an exception escapes, because True is assigned after both folders
    ''' exist.
    ''' </summary>
    Public Function CreateWorkFolder(ByVal workFolderBase As String, _
                              ByVal strXmlFileName As String) As Boolean
        CreateWorkFolder = False

        Dim outFolder As String = workFolderBase & "\" & strXmlFileName
        System.IO.Directory.CreateDirectory(outFolder)
        ' WorkFolder has to be assigned before the next call, because WorkFolderData is derived
        ' from it.
        WorkFolder = outFolder

        System.IO.Directory.CreateDirectory(WorkFolderData)
        CreateWorkFolder = True
    End Function

    ''' <summary>
    ''' Returns True when no folder was ever set, and False when the set folder is already gone.
    ''' Otherwise it removes the folder with everything inside it.
    ''' </summary>
    Public Function DeleteWorkFolder() As Boolean
        If String.IsNullOrEmpty(WorkFolder) Then
            Return True
        End If
        If IO.Directory.Exists(WorkFolder) = False Then
            Return False
        End If

        My.Computer.FileSystem.DeleteDirectory(WorkFolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
        Return True
    End Function

    ''' <summary>
    ''' Appends text to WorkFolder\filename in Shift_JIS, creating the file if needed. Because VB
    ''' string equality treats Nothing as "", an unset WorkFolder also skips the write.
    ''' </summary>
    Private Function WriteText(ByVal filename As String, ByVal text As String) As Boolean
        Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        If WorkFolder = "" Then
        Else
            Dim writer As New System.IO.StreamWriter(WorkFolder & "\" & filename, True, sjis)
            writer.Write(text)
            writer.Close()
        End If
    End Function

    ''' <summary>
    ''' Standard output is read to the end before WaitForExit. With an empty outFilename the output
    ''' is read but not saved. Returns True whenever the process starts; the exit code is not
    ''' checked.
    ''' </summary>
    Private Function execShell(ByVal wkFileName As String, _
                               ByVal wkArguments As String, _
                               ByVal outFilename As String) As Boolean
        Dim pInfo As New ProcessStartInfo
        pInfo.RedirectStandardInput = False
        pInfo.RedirectStandardError = True
        pInfo.RedirectStandardOutput = True
        pInfo.UseShellExecute = False
        pInfo.RedirectStandardInput = True
        pInfo.CreateNoWindow = True
        pInfo.FileName = wkFileName
        pInfo.Arguments = wkArguments
        '実行
        Using MyProcess As Process = Process.Start(pInfo)
            MyProcess.BeginErrorReadLine()
            If outFilename = "" Then
                ' The output is still drained when it is not saved. Reading the redirected stream
                ' to its end before WaitForExit keeps the child from blocking on a full pipe
                ' buffer.
                MyProcess.StandardOutput.ReadToEnd()
            Else
                WriteText(outFilename, MyProcess.StandardOutput.ReadToEnd)
            End If
            MyProcess.WaitForExit()
        End Using
        Return True

    End Function

    ''' <summary>
    ''' Appends a header naming the command, then the command's output, then a footer, all to the
    ''' same file. WriteText appends, so this order is the order of lines in the file.
    ''' </summary>
    Public Function getInfoShell(ByVal wkFileName As String, _
                               ByVal wkArguments As String, _
                               ByVal outFilename As String) As Boolean
        WriteText(outFilename, vbCrLf)
        WriteText(outFilename, "■■■ 実行処理 ■■■" & "　【" & wkFileName & " " & wkArguments & "】" & vbCrLf)
        execShell(wkFileName, wkArguments, outFilename)
        WriteText(outFilename, "■■■ 　終　了　　 ■■■" & vbCrLf)
    End Function
    Public Function getInfoDir(ByVal wkDirFolder As String, _
                               ByVal wkArguments As String, _
                               ByVal outFilename As String) As Boolean
        getInfoDir = False
        If WorkFolder Is Nothing Then
            Return False
        End If
        ' Placeholders such as %Apath% must be expanded before the path is quoted into the dir
        ' command.
        wkDirFolder = replacePath(wkDirFolder)
        WriteText(outFilename, vbCrLf)
        WriteText(outFilename, "■■■ ファイル一覧 ■■■" & "　【" & wkDirFolder & ":" & wkArguments & "】" & vbCrLf)
        ' The folder is wrapped in quotes so paths with spaces stay one argument. wkArguments is
        ' passed unquoted, so it can carry dir switches.
        execShell("cmd", "/c dir """ & wkDirFolder & """ " & wkArguments, outFilename)
        WriteText(outFilename, "■■■ 　終　了　　 ■■■" & vbCrLf)
        getInfoDir = True
    End Function

    ''' <summary>
    ''' Copies a file or pattern into WorkFolder\outFolderName and logs xcopy's output in
    ''' outFileName. /Y makes xcopy overwrite existing copies without prompting, so repeated runs do
    ''' not wait for input.
    ''' </summary>
    Public Function getInfoCopy(ByVal wkFilename As String, _
                               ByVal outFolderName As String, _
                               ByVal outFileName As String) As Boolean
        getInfoCopy = False
        If WorkFolder Is Nothing Then
            Return False
        End If
        Dim strFolderName As String = WorkFolder & "\" & outFolderName
        System.IO.Directory.CreateDirectory(strFolderName)
        wkFilename = replacePath(wkFilename)
        WriteText(outFileName, vbCrLf)
        WriteText(outFileName, "■■■ ファイルコピー ■■■" & "　【" & wkFilename & " → " & outFolderName & "】" & vbCrLf)
        execShell("xcopy", """" & wkFilename & """" & " " & """" & strFolderName & """" & "  /Y", outFileName)
        WriteText(outFileName, "■■■ 　終　了　　 ■■■" & vbCrLf)
        getInfoCopy = True
    End Function

    ''' <summary>
    ''' Replaces %Apath% with the application base directory and %Dpath% with one of SharedInfo's
    ''' two data roots, chosen by IsPostgres.
    ''' </summary>
    Private Function replacePath(ByVal wkPath As String) As String
        Dim r As String
        'システムパスを置き換え
        r = System.AppDomain.CurrentDomain.BaseDirectory()
        ' The trailing backslash is removed so that "%Apath%\log" does not become a double
        ' separator. For example, a base directory of "C:\App\" turns it into "C:\App\log".
        If Mid(r, Len(r), 1) = "\" Then
            r = Mid(r, 1, Len(r) - 1)
        End If
        wkPath = wkPath.Replace("%Apath%", r)
        'データパスを置き換え
        If SharedInfo.IsPostgres Then
            wkPath = wkPath.Replace("%Dpath%", SharedInfo.GetAppDataRoot2)
        Else
            wkPath = wkPath.Replace("%Dpath%", SharedInfo.GetAppDataRoot1)
        End If

        Return wkPath

    End Function

    ''' <summary>
    ''' Archives the work folder to a sibling file with the same name plus ".lzh". For example,
    ''' "C:\w\run1" gives "C:\w\run1.lzh". It returns the archive path, or "" when no work folder is
    ''' set.
    ''' </summary>
    Public Function wkFolderArc() As String

        Dim sReturn As String = ""
        If WorkFolder Is Nothing Then
            Return ""
        End If
        Dim strArcName As String
        strArcName = Path.GetDirectoryName(WorkFolder) + "\" + Path.GetFileName(WorkFolder) & ".lzh"
        Dim version As UShort
        Try
            ' The version call only checks that the archiver library can be loaded. Any failure
            ' becomes an ApplicationException with a fixed message.
            version = Unlha32Utility.UnlhaGetVersion()
        Catch
            Throw New ApplicationException("Unlha32.dllがインストールされていません")
        End Try
        Dim command As String = String.Format( _
            "a ""{0}"" -x -r ""{1}"" ", _
            strArcName, _
            WorkFolder & "\")
        Dim result As Integer = Unlha32Utility.Unlha(0, command, "", 0)
        ' A nonzero result from the archiver is treated as failure, and no path is returned.
        If result <> 0 Then
            Throw New ApplicationException("圧縮に失敗しました")
        End If
        sReturn = strArcName
        Return sReturn
    End Function

    ''' <summary>
    ''' Runs one SQL statement, or psql meta-command, through psql. The session log goes to
    ''' WorkFolderData\outFilename.
    ''' </summary>
    Public Function getInfoSQL(ByVal Sql As String, _
                               ByVal outFilename As String) As Boolean
        getInfoSQL = False
        If WorkFolderData Is Nothing Then
            Return False
        End If
        ' -w stops psql from prompting, so the password has to come from the temporary pgpass file
        ' written here. The Finally block removes that file and restores any earlier one, even if
        ' psql fails to start.
        Dim tmpFilename As String = PostgresUtility.OutputPgpass(SharedInfo)
        Dim pgExePath As String
        ' The two fixed install locations are tried in this order. After that, psql is expected to
        ' be found on the PATH.
        If IO.File.Exists("C:\sc-postgres10\bin\psql.exe") Then
            pgExePath = "C:\sc-postgres10\bin\psql.exe"
        ElseIf IO.File.Exists("C:\sc-postgres\bin\psql.exe") Then
            pgExePath = "C:\sc-postgres\bin\psql.exe"
        Else
            pgExePath = "psql"
        End If
        Dim argsBuilder As New StringBuilder()
        With argsBuilder
            .Append("-w ")
            ' Double quotes inside the SQL are escaped with a backslash so that the whole
            ' statement stays one -c argument. A Nothing statement becomes an empty one.
            .Append("-c ").Append("""").Append(If(Sql, "").Replace("""", "\""")).Append(""" ")
            .Append("-h " & SharedInfo.DbAddress).Append(" ")
            .Append("-p " & SharedInfo.DbPort).Append(" ")
            .Append("-U " & SharedInfo.DbUserName).Append(" ")
            .Append("-d " & SharedInfo.DbName)
            .Append(" ")
            .Append("-L """ & WorkFolderData & "\" & outFilename & """")
        End With
        Dim tmp As String = argsBuilder.ToString

        Try
            execShell(pgExePath, argsBuilder.ToString(), "")
        Finally
            PostgresUtility.DeletePgpass(tmpFilename)
        End Try
        getInfoSQL = True
    End Function
    'Csvレコード出力
    Public Function getInfoDatacopy(ByVal tname As String, _
                               ByVal outCSV As String, _
                               ByVal outFilename As String) As Boolean

        Dim wkFolder As String
        getInfoDatacopy = False
        If WorkFolderData Is Nothing Then
            Return False
        End If

        wkFolder = System.IO.Path.GetDirectoryName(SharedInfo.GetCsvImpWorkFilePath)


        If IO.Directory.Exists(wkFolder) Then
        Else
            Try
                IO.Directory.CreateDirectory(wkFolder)
            Catch ex As Exception
                LogMessageUtility.ErrorMessage(LogMessageUtility.GetBaseExceptionInfo(ex), False)
                LogMessageUtility.ErrorMessage("CsvWorkフォルダ作成に失敗しました: " & wkFolder, False)
                Return True
            End Try
        End If


        Dim mFilename As String = System.IO.Path.GetDirectoryName(SharedInfo.GetCsvImpWorkFilePath) & "\" & outCSV

        If SharedInfo.IsPostgres Then
            'postgres
            'http://www.postgresql.jp/document/7.0/postgres/sql-copy.html
            Dim wkSql As String = "\copy "
            wkSql = wkSql & tname & " to "
            wkSql = wkSql & "'" & mFilename & "' USING DELIMITERS ',' with encoding 'SJIS'"

            getInfoSQL(wkSql, outFilename)
        Else
            Try
                Dim mgrPub As New OraEntityManagerPub(SharedInfo)
                mgrPub.OutputCsvByTableName(mFilename, tname)
            Catch ex As Exception
                LogMessageUtility.ErrorMessage(LogMessageUtility.GetBaseExceptionInfo(ex), False)
                Return True
            End Try
        End If

        ' File.Move throws if WorkFolderData already holds a file named outCSV, so each export
        ' needs a distinct name.
        System.IO.File.Move(mFilename, WorkFolderData & "\" & outCSV)

        Return True

    End Function

    'Csvレコード出力
    Public Function getInfoDatacopySub(ByVal tname As String, _
                               ByVal outCSV As String, _
                               ByVal outFilename As String) As Boolean


        ' The connection's SQL-log settings are shared state. They are saved here, changed for
        ' this export, and restored in Finally so other callers see them unchanged even after an
        ' exception.
        Dim logMode As AbstractDataBaseManager.SqlLogExportModeList = SharedInfo.MyDatabase.SqlLogExportMode
        Dim logFilePath As String = SharedInfo.MyDatabase.SqlLogFilePath
        Dim logFileName As String = SharedInfo.MyDatabase.SqlLogFileName

        Try
        SharedInfo.MyDatabase.SqlLogExportMode = AbstractDataBaseManager.SqlLogExportModeList.Disabled


        SharedInfo.MyDatabase.SqlLogFilePath = WorkFolderData
        SharedInfo.MyDatabase.SqlLogFileName = outFilename

        Dim strSql As String
        strSql = "SELECT * FROM " & tname

        Using reader As AbstractDataReader = SharedInfo.MyDatabase.ExecuteReader(strSql)
        Dim s As String
        Using csvWriter As New ExportCsvWriter
            csvWriter.IsEncircle = False
            csvWriter.Delimiter = ","
            csvWriter.Open(WorkFolderData & "\" & outCSV, False)
            Do While reader.Read
                For i As Integer = 0 To reader.FieldCount - 1
                    ' CR and LF are removed from each value so that each database row stays on one
                    ' CSV line.
                    s = reader.Item(i).ToString.Replace(vbCr, "").Replace(vbLf, "")
                    csvWriter.WriteFieldAppend(s)
                Next
                csvWriter.WriteFieldEnd()
            Loop
        End Using
        End Using

        Finally
            SharedInfo.MyDatabase.SqlLogExportMode = logMode
            SharedInfo.MyDatabase.SqlLogFilePath = logFilePath
            SharedInfo.MyDatabase.SqlLogFileName = logFileName
        End Try


    End Function

    ''' <summary>
    ''' Writes the result of an arbitrary query as CSV. The entity manager for the active database
    ''' writes it into the CSV import work folder, and the file is then moved into WorkFolderData.
    ''' Errors are logged and still return True.
    ''' </summary>
    Public Function getCsvBySql(ByVal sql As String, _
                               ByVal outCSV As String) As Boolean

        If WorkFolderData Is Nothing Then
            Return False
        End If

        Dim mFilename As String = System.IO.Path.GetDirectoryName(SharedInfo.GetCsvImpWorkFilePath) & "\" & outCSV

        If SharedInfo.IsPostgres Then
            'postgres
            Try

                Dim mgrPub As New PgEntityManagerPub(SharedInfo)
                mgrPub.OutputCsvBySql(mFilename, sql)

            Catch ex As Exception
                LogMessageUtility.ErrorMessage(LogMessageUtility.GetBaseExceptionInfo(ex), False)
                Return True
            End Try
        Else
            Try
                Dim mgrPub As New OraEntityManagerPub(SharedInfo)
                mgrPub.OutputCsvBySql(mFilename, sql)
            Catch ex As Exception
                LogMessageUtility.ErrorMessage(LogMessageUtility.GetBaseExceptionInfo(ex), False)
                Return True
            End Try
        End If

        System.IO.File.Move(mFilename, WorkFolderData & "\" & outCSV)

        Return True

    End Function

    ''' <summary>
    ''' Copies the contents of the given folder into WorkFolder, overwriting files that have the
    ''' same name.
    ''' </summary>
    Public Sub CopyLog(ByVal path As String)

        My.Computer.FileSystem.CopyDirectory(path, WorkFolder, True)

    End Sub

    ''' <summary>
    ''' The company name appears both in the file name and as the file's only content, written in
    ''' Shift_JIS. An existing file with that name is replaced.
    ''' </summary>
    Public Sub CreateFileCompanyName(ByVal companyName As String)

        Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")

        Dim mFilename As String = WorkFolder & "\CompanyName_" & companyName & ".txt"

        IO.File.WriteAllText(mFilename, companyName, sjis)

    End Sub
End Class
End Namespace

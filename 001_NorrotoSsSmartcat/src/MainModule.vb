' Starts the application by logging a startup entry with the assembly version. It stops if that
' logging fails or if another process with the same name is running. Otherwise it runs the SSS
' form, passing shared information whose exception handler logs to a file beside the executable.
Imports Logger
Imports ZenneNo.Utility
Imports ZenneNo.Forms
Imports Norroto.Ss.Smartcat.Utility
Imports Norroto.Ss.Smartcat.Errors
Module MainModule
    <STAThread()>
    Public Sub Main()
        Try
            Dim p As Hashtable = LogWriterUtility.LogAdd("バージョン", SharedApplication.GetVersionForAssembly(), Nothing)
            LogWriterUtility.LogInfo("起動処理開始しました。", p)
            LogWriterUtility.LogClean()
        Catch ex As Exception
            MessageBoxExBase.ShowError("ログ出力に失敗するため起動できません。")
            Application.Exit()
            End
        End Try

        ' A count above one means another copy is running, because the current process is included
        ' in the result.
        If Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).Length > 1 Then
            LogMessageUtility.ErrorMessage("既に起動しています。", True)
            Application.Exit()
            End
        End If

        Dim args As String() = Environment.GetCommandLineArgs()
        Dim sInfo As New MyApplication.SharedInformation()
        sInfo.MyExHandler = New ExceptionHandlerEx()
        sInfo.MyExHandler.IsExportLog = True
        sInfo.MyExHandler.LogFilePath = AppDomain.CurrentDomain.BaseDirectory & "\Norroto.Ss.Smartcat.log"

        Application.EnableVisualStyles()
        Using form As New SSS()
            form.SharedInfo = sInfo
            Application.Run(form)
        End Using
    End Sub
End Module

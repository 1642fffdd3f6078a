' Extends the ZenneNo exception handler to log each caught error with its base-exception details,
' then run the base handling. Afterwards it ends the process with exit code 1 when the message
' shows the database connection is gone.
Imports System.Text
Imports Logger.LogWriterUtility
Imports Norroto.Ss.Smartcat.Utility
Imports ZenneNo

Namespace Errors
Public Class ExceptionHandlerEx
    Inherits ZenneNo.Errors.ExceptionHandler

    Protected Overrides Sub CatchError(ByVal ex As System.Exception, ByVal isConsole As Boolean)

        Dim detail As Hashtable
        ' Logging failures are swallowed so they can't stop the base handler from running.
        Try
            detail = LogAdd("エラー情報", LogMessageUtility.GetBaseExceptionInfo(ex, ""), Nothing)
            LogError(ex.Message, detail)
        Catch ex2 As Exception
        End Try

        MyBase.CatchError(ex, isConsole)

        '----------------------------------------------------------------------
        ' DBの接続が完全に切断したらアプリケーションを強制終了する
        '----------------------------------------------------------------------
        Dim msg As String = ex.Message
        ' Exact, case-sensitive message match; any other wording keeps the process alive.
        If (msg = "The Connection is broken.") _
        OrElse (msg = "The Connection is not open.") _
        OrElse (msg = "The Connection is not set.") Then

            If Not Me.IsSilent Then
                Dim sb As New System.Text.StringBuilder
                sb.AppendLine("データベース接続がありません。")
                sb.AppendLine("システムを再起動してください。")
                ZenneNo.Forms.MessageBoxExBase.ShowError(sb.ToString)
            End If
            ' Runs even when IsSilent is set; only the message box is skipped.
            Environment.Exit(1)     ' 強制終了する
        End If

    End Sub
End Class
End Namespace

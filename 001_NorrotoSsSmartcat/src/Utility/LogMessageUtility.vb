' Central message helpers. Each level writes the message to the application log and, unless
' display is False, also shows it in a matching message box. GetBaseExceptionInfo turns an
' exception chain into log text, and callers elsewhere pass that text to ErrorMessage with display
' off.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Text
Imports ZenneNo.Exceptions
Imports System.Text.RegularExpressions
Imports ZenneNo.Forms

Namespace Utility
Public Class LogMessageUtility
    Public Shared Sub ErrorMessage(ByVal msg As String, Optional ByVal display As Boolean = True)
        Logger.LogWriterUtility.LogError(msg)
        If display Then
            MessageBoxExBase.ShowError(msg)
        End If
    End Sub

    Public Shared Sub WarnMessage(ByVal msg As String, Optional ByVal display As Boolean = True)
        Logger.LogWriterUtility.LogWarn(msg)
        If display Then
            MessageBoxExBase.ShowWarning(msg)
        End If
    End Sub

    Public Shared Sub InfoMessage(ByVal msg As String, Optional ByVal display As Boolean = True)
        Logger.LogWriterUtility.LogInfo(msg)
        If display Then
            MessageBoxExBase.ShowInformation(msg)
        End If
    End Sub

    ''' <summary>
    ''' Builds a progress string. For example, (3, 10) gives "3 / 10" followed by a fixed suffix.
    ''' </summary>
    Public Shared Function Processing(ByVal now As Integer, ByVal max As Integer) As String
        Return now.ToString + " / " + max.ToString + " 処理中です"
    End Function

    ''' <summary>
    ''' msg starts the text with no line break after it. The text then has the exception message,
    ''' the trimmed stack trace lines and, for data-access exceptions, the SQL they export. Each
    ''' inner exception is appended recursively after a dashed separator, with no msg of its own, so
    ''' the innermost cause comes last.
    ''' </summary>
    Public Shared Function GetBaseExceptionInfo(ByVal ex As Exception, Optional ByVal msg As String = "") As String
        Dim errString As StringBuilder = New StringBuilder(msg)
        errString.AppendLine("[ システム定義のエラーメッセージ ]")
        errString.AppendLine(ex.Message)
        errString.AppendLine()
        errString.AppendLine("[ トレース情報 ]")
        Dim traceString() As String = Regex.Split(ex.StackTrace.ToString, vbCrLf)
        For i As Integer = 0 To traceString.Length - 1
            errString.AppendLine(traceString(i).Trim)
        Next i
        errString.AppendLine()
        If TypeOf ex Is DataAccessBaseException Then
            Dim em As DataAccessBaseException = CType(ex, DataAccessBaseException)
            errString.AppendLine(em.ExportSqlString)
        End If
        If Not (ex.InnerException Is Nothing) Then
            errString.AppendLine("--------------------------------------------------------------------------------------")
            errString.AppendLine()
            errString.AppendLine()
            errString.Append(GetBaseExceptionInfo(ex.InnerException))
        End If
        Return errString.ToString
    End Function

End Class
End Namespace

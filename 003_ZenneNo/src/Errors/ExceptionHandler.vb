Imports System.IO

Namespace Errors

    ''' <summary>
    ''' 未処理例外を受け取り、ログ出力とメッセージ表示を行うクラス
    ''' </summary>
    ''' <remarks>
    ''' Creating an instance attaches it to Application.ThreadException (UI thread) and
    ''' AppDomain.CurrentDomain.UnhandledException (other threads), so it must be created before
    ''' Application.Run. Derived classes extend CatchError.
    ''' </remarks>
    Public Class ExceptionHandler

        ''' <summary>Trueの場合、利用者へのメッセージ表示を行いません</summary>
        Public Property IsSilent() As Boolean = False
        ''' <summary>Trueの場合、LogFilePathに例外の内容を追記します</summary>
        Public Property IsExportLog() As Boolean = False
        ''' <summary>ログファイルのパス</summary>
        Public Property LogFilePath() As String = ""

        Public Sub New()
            AddHandler Application.ThreadException, AddressOf OnThreadException
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException
        End Sub

        Private Sub OnThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
            CatchError(e.Exception, False)
        End Sub

        Private Sub OnUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
            CatchError(DirectCast(e.ExceptionObject, Exception), False)
        End Sub

        ''' <summary>
        ''' 例外をログに出力し、利用者に通知します
        ''' </summary>
        ''' <param name="ex">発生した例外</param>
        ''' <param name="isConsole">Trueの場合、メッセージボックスではなく標準エラー出力に表示します</param>
        Protected Overridable Sub CatchError(ByVal ex As Exception, ByVal isConsole As Boolean)
            If IsExportLog Then
                File.AppendAllText(LogFilePath, Now.ToString("yyyy/MM/dd HH:mm:ss") & " " & ex.ToString() & vbCrLf)
            End If

            If IsSilent Then Return
            If isConsole Then
                Console.Error.WriteLine(ex.ToString())
            Else
                MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub

    End Class

End Namespace

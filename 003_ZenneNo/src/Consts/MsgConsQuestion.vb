' Holds fixed Japanese question texts: one asks to overwrite an existing file, two ask whether to
' print.
Namespace Consts
    Public Class MsgConsQuestion
        ''' <summary>ファイルが既に存在します。上書きしますか？</summary>
        Public Const FileWrite As String = "ファイルが既に存在します。上書きしますか？"
        ''' <summary>印刷を実行しますか？</summary>
        Public Const PrintExec As String = "印刷を実行しますか？"
        ''' <summary>印刷しますか？</summary>
        Public Const printYesNo As String = "印刷しますか？"
    End Class
End Namespace

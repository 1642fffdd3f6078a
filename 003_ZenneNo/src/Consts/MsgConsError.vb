' Holds fixed Japanese error-message texts for absent target data and for a file lacking readable
' data.
Namespace Consts
    Public Class MsgConsError
        ''' <summary>対象データが存在しません。</summary>
        Public Const NotFoundData As String = "対象データが存在しません。"
        ''' <summary>指定されたファイルに読み取り可能なデータが存在しません。</summary>
        Public Const NotFoundReadFileData As String = "指定されたファイルに読み取り可能なデータが存在しません。"
    End Class
End Namespace

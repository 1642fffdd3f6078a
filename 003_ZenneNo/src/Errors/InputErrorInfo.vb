Namespace Errors

    ''' <summary>
    ''' 1つのコントロールのエラーメッセージを保持するクラス
    ''' </summary>
    ''' <remarks>
    ''' Messages may hold the two characters "\n" as a line-break marker; they are kept as given.
    ''' </remarks>
    Public Class InputErrorInfo

        Private _errorMessageList As New List(Of String)

        ''' <summary>エラーメッセージを追加します</summary>
        Public Sub AddError(ByVal msg As String)
            _errorMessageList.Add(msg)
        End Sub

        ''' <summary>エラー件数</summary>
        Public ReadOnly Property ErrorCount() As Integer
            Get
                Return _errorMessageList.Count
            End Get
        End Property

        ''' <summary>
        ''' 全メッセージを改行マーカー("\n")で連結したもの。メッセージがなければ空文字です。
        ''' </summary>
        Public ReadOnly Property ErrorMessage() As String
            Get
                Return Me("\n")
            End Get
        End Property

        ''' <summary>エラーメッセージの一覧(登録順)</summary>
        Public ReadOnly Property ErrorMessageList() As List(Of String)
            Get
                Return _errorMessageList
            End Get
        End Property

        ''' <summary>
        ''' 全メッセージを区切り文字で連結して返します
        ''' </summary>
        ''' <param name="separator">メッセージ間の区切り文字</param>
        ''' <param name="isConvertNewLine">
        ''' Trueの場合、"\n"マーカーを改行(vbCrLf)に変換します。
        ''' ErrorProviderExBase converts the marker itself, so only callers that show the text
        ''' directly (the error tooltip) pass True.
        ''' </param>
        Default Public ReadOnly Property Item(ByVal separator As String, Optional ByVal isConvertNewLine As Boolean = False) As String
            Get
                Dim joined As String = String.Join(separator, _errorMessageList)
                If isConvertNewLine Then joined = joined.Replace("\n", vbCrLf)
                Return joined
            End Get
        End Property

        ''' <summary>全メッセージを区切り文字で連結して返します(Item(separator)と同じ)</summary>
        Public Overloads Function ToString(ByVal separator As String) As String
            Return Me(separator)
        End Function

    End Class

End Namespace

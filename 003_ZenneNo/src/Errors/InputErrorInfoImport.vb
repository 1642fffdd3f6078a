Namespace Errors

    ''' <summary>
    ''' データ取込のエラー情報(1フィールド・1行・全体のいずれか)を保持するクラス
    ''' </summary>
    ''' <remarks>Several messages for the same field gather in one instance.</remarks>
    Public Class InputErrorInfoImport
        Inherits InputErrorInfo

        ''' <summary>エラーの種類</summary>
        Public Enum ErrorTypeList
            ''' <summary>フィールドエラー</summary>
            Field
            ''' <summary>行エラー</summary>
            Row
            ''' <summary>全体エラー</summary>
            Table
        End Enum

        ''' <summary>登録順の連番(1から)</summary>
        Public Property ErrorSeq() As Integer
        ''' <summary>エラー行番号</summary>
        Public Property ErrorRowNo() As Integer
        ''' <summary>エラーフィールドの列位置</summary>
        Public Property ErrorFieldIndex() As Integer
        ''' <summary>エラーフィールドのキー(フィールド名)</summary>
        Public Property ErrorFieldKey() As String
        ''' <summary>エラーの種類</summary>
        Public Property ErrorType() As ErrorTypeList = ErrorTypeList.Field

        ''' <summary>エラー表示用の見出し(フィールドの表示名、または行・全体エラーの見出し)</summary>
        Public ReadOnly Property ErrorTitle() As String
            Get
                ' The title from the latest titled AddError, or the initial empty text if none
                ' ran.
                Return _errorTitle
            End Get
        End Property
        ''' <summary>
        ''' Only the titled AddError overloads write this field, and each call replaces the previous
        ''' title.
        ''' </summary>
        Private _errorTitle As String = ""

        ''' <summary>エラーメッセージが登録されているか</summary>
        Public ReadOnly Property IsError() As Boolean
            Get
                ' Untitled base AddError calls count too, so IsError may be True with an empty
                ' ErrorTitle.
                Return ErrorCount > 0
            End Get
        End Property

        ''' <summary>エラーメッセージを見出しとともに追加します</summary>
        Public Overloads Sub AddError(ByVal msg As String, ByVal title As String)
            ' The message enters the base list first, so ErrorCount and ErrorMessage include it.
            AddError(msg)
            ' Last title wins: a second message with another title overwrites the first.
            _errorTitle = title
        End Sub

        ''' <summary>エラーメッセージを見出し・種類とともに追加します</summary>
        Public Overloads Sub AddError(ByVal msg As String, ByVal title As String, ByVal type As ErrorTypeList)
            ' Reuses the titled overload, so message and title are stored the same way.
            AddError(msg, title)
            ' Untyped overloads leave ErrorType alone, so it stays Field until a typed call.
            ErrorType = type
        End Sub

    End Class

End Namespace

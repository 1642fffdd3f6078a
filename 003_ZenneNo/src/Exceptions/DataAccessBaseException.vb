Namespace Exceptions
    ''' <summary>
    ''' SQLの実行で発生した例外です。実行したSQL、実行モード、バインド値をログ用に保持します。
    ''' </summary>
    Public Class DataAccessBaseException
        Inherits BaseException

        Private ReadOnly _exportSqlString As String

        ''' <param name="message">データベースのエラーメッセージ</param>
        ''' <param name="sql">実行したSQL</param>
        ''' <param name="mode">実行モード</param>
        ''' <param name="bindInfo">単一バインドの一覧</param>
        ''' <param name="bindArrayInfo">配列バインドの一覧</param>
        ''' <param name="subMessage">補足のエラーメッセージ。空でなければメッセージの後に続けます。</param>
        Public Sub New(ByVal message As String, ByVal sql As String, ByVal mode As EnumType.DbExecuteMode, _
                       ByVal bindInfo As IEnumerable(Of DataAccess.SqlBindInfo), ByVal bindArrayInfo As IDictionary(Of String, DataAccess.SqlBindArrayInfo), ByVal subMessage As String)
            ' The base constructor must run first, so the text is joined inline: with subMessage
            ' "x" the message becomes message, CRLF, "x", while an empty or Nothing subMessage
            ' leaves message unchanged; Flag is always True here.
            MyBase.New(If(String.IsNullOrEmpty(subMessage), message, message & vbCrLf & subMessage), True)

            ' The log text is built once, at construction, so ExportSqlString no longer depends on
            ' the bind collections after this constructor returns.
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("[ 実行SQL ]").AppendLine(sql)
            sb.Append("[ 実行モード ] ").AppendLine(mode.ToString)
            ' Only the binds the mode uses are written: no bind writes none.
            Select Case mode
                Case EnumType.DbExecuteMode.modeSingle
                    sb.AppendLine("[ バインド値 ]")
                    ' bindInfo is read only in modeSingle, so it may be Nothing for other modes
                    ' but must not be here.
                    For Each info As DataAccess.SqlBindInfo In bindInfo
                        sb.Append(info.BindParamName).Append(" = ").Append(info.BindParamValue).AppendLine()
                    Next
                Case EnumType.DbExecuteMode.modeArray
                    sb.AppendLine("[ バインド値 ]")
                    ' Only the dictionary values are read; each becomes one line of its name and
                    ' every bound value, so a parameter P bound to 1, 2 and 3 gives "P = 1 2 3".
                    For Each info As DataAccess.SqlBindArrayInfo In bindArrayInfo.Values
                        sb.Append(info.BindParamName).Append(" =")
                        For Each value As Object In info.BindParamValue
                            sb.Append(" ").Append(value)
                        Next
                        sb.AppendLine()
                    Next
            End Select
            _exportSqlString = sb.ToString
        End Sub

        ''' <summary>ログ出力用の、実行SQL・実行モード・バインド値の文字列</summary>
        Public ReadOnly Property ExportSqlString() As String
            Get
                Return _exportSqlString
            End Get
        End Property
    End Class
End Namespace

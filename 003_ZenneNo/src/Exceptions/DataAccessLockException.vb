Namespace Exceptions
    ''' <summary>
    ''' ロックの取得に失敗した時の例外です。
    ''' </summary>
    Public Class DataAccessLockException
        Inherits DataAccessBaseException

        ''' <summary>
        ''' Takes the same arguments as DataAccessBaseException and adds nothing, so lock failures
        ''' can be caught by type while keeping the SQL log text and a Flag of True.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal sql As String, ByVal mode As EnumType.DbExecuteMode, _
                       ByVal bindInfo As IEnumerable(Of DataAccess.SqlBindInfo), ByVal bindArrayInfo As IDictionary(Of String, DataAccess.SqlBindArrayInfo), ByVal subMessage As String)
            MyBase.New(message, sql, mode, bindInfo, bindArrayInfo, subMessage)
        End Sub
    End Class
End Namespace

' Looks up message text by enum value. The value's name selects a public Shared String field of
' the same name on the matching Consts message class, with one method for each message kind.
Namespace Utility

    ''' <summary>
    ''' メッセージ制御を行うプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedMsg

        ''' <summary>
        ''' メッセージ番号から確認メッセージを設定します。
        ''' </summary>
        Public Shared Function GetMsgQuestion(ByVal list As EnumType.MsgEnumQuestion) As String

            ' GetName returns Nothing for a value the enum doesn't define, and GetField then
            ' throws.
            Dim moji As String = System.Enum.GetName(GetType(EnumType.MsgEnumQuestion), list)
            Dim msg As New Consts.MsgConsQuestion

            ' The instance serves only for GetType, and GetValue(Nothing) reads a Shared field. If
            ' no field has that name, GetField returns Nothing and this line throws.
            Return DirectCast(msg.GetType.GetField(moji).GetValue(Nothing), String)

        End Function

        ''' <summary>
        ''' メッセージ番号から情報メッセージを設定します。
        ''' </summary>
        Public Shared Function GetMsgInformation(ByVal list As EnumType.MsgEnumInformation) As String

            Dim moji As String = System.Enum.GetName(GetType(EnumType.MsgEnumInformation), list)
            Dim msg As New Consts.MsgConsInformation

            Return DirectCast(msg.GetType.GetField(moji).GetValue(Nothing), String)

        End Function

        ''' <summary>
        ''' メッセージ番号から警告メッセージを設定します。
        ''' </summary>
        Public Shared Function GetMsgWarning(ByVal list As EnumType.MsgEnumWarning) As String

            Dim moji As String = System.Enum.GetName(GetType(EnumType.MsgEnumWarning), list)
            Dim msg As New Consts.MsgConsWarning

            Return DirectCast(msg.GetType.GetField(moji).GetValue(Nothing), String)

        End Function

        ''' <summary>
        ''' メッセージ番号からエラーメッセージを設定します。
        ''' </summary>
        Public Shared Function GetMsgError(ByVal list As EnumType.MsgEnumError) As String

            Dim moji As String = System.Enum.GetName(GetType(EnumType.MsgEnumError), list)
            Dim msg As New Consts.MsgConsError

            Return DirectCast(msg.GetType.GetField(moji).GetValue(Nothing), String)

        End Function

    End Class

End Namespace

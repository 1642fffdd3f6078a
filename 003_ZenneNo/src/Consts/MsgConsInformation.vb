' Holds fixed Japanese texts reporting that processing or printing has finished.
Namespace Consts
    Public Class MsgConsInformation
        ''' <summary>処理が完了しました。</summary>
        Public Const ExcuteComp As String = "処理が完了しました。"
        ''' <summary>印刷が完了しました。</summary>
        Public Const PrintEnd As String = "印刷が完了しました。"
    End Class
End Namespace

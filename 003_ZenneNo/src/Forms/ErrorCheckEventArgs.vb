Namespace Forms
''' <summary>
''' ErrorChecking イベントのデータ。Cancel を True にするとエラーチェックを中止します。
''' </summary>
Public Class ErrorCheckingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

End Class

''' <summary>
''' ErrorChecked イベントのデータ。ErrorMessage に追加したメッセージがエラーになります。
''' </summary>
Public Class ErrorCheckedEventArgs
    Inherits EventArgs

    ''' <summary>利用者が追加するエラーメッセージ</summary>
    Public ReadOnly Property ErrorMessage() As New List(Of String)
End Class
End Namespace

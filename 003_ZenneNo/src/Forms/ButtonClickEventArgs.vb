Namespace Forms
''' <summary>
''' ButtonExBase.ClickBefore イベントのデータ。待ち画面を表示する前に WaitWinSetting を変更できます。
''' </summary>
Public Class ButtonClickBeforeEventArgs
    Inherits EventArgs

    Public Sub New(ByVal setting As WaitWindowSetting)
        WaitWinSetting = setting
    End Sub

    ''' <summary>フォームの待ち画面設定</summary>
    Public ReadOnly Property WaitWinSetting() As WaitWindowSetting
End Class

''' <summary>
''' ButtonExBase.ClickForWaitThreadRun イベントのデータ。EventArgs 以外のデータは持ちません。
''' </summary>
Public Class ClickForWaitThreadRunEventArgs
    Inherits EventArgs

End Class
End Namespace

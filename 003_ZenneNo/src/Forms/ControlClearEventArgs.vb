Namespace Forms
''' <summary>
''' ControlClearing イベントのデータ。Cancel を True にするとクリアを中止します。
''' </summary>
Public Class ControlClearingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

End Class

''' <summary>
''' ControlCleared イベントのデータ。EventArgs 以外のデータは持ちません。
''' </summary>
Public Class ControlClearedEventArgs
    Inherits EventArgs

End Class
End Namespace

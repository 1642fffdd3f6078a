Namespace Forms
''' <summary>
''' KeyPressEnter イベントのデータ
''' </summary>
Public Class KeyPressEnterEventArgs
    Inherits EventArgs

    ''' <summary>True にすると次のコントロールへのフォーカス移動を行いません</summary>
    Public Property MoveCancel() As Boolean = False
End Class
End Namespace

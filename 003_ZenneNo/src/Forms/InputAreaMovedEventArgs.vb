Namespace Forms
''' <summary>
''' FormExBase.InputAreaMoved イベントのデータ
''' </summary>
Public Class InputAreaMovedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' The panel is stored as given and can't be changed afterwards; Nothing isn't rejected.
    ''' </summary>
    Public Sub New(ByVal panel As PanelExBase)
        InputPanel = panel
    End Sub

    ''' <summary>移動先の入力エリアパネル</summary>
    Public ReadOnly Property InputPanel() As PanelExBase
End Class
End Namespace

Namespace Forms
''' <summary>
''' FormExBase.MyControlClearing イベントのデータ。Cancel を True にするとクリアを中止します。
''' </summary>
Public Class MyControlClearingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    ''' <summary>
    ''' ClearMode and Target are fixed at construction; Cancel starts False through CancelEventArgs,
    ''' so the clear goes ahead unless a handler sets it.
    ''' </summary>
    Public Sub New(ByVal mode As EnumType.ControlClearMode, ByVal target As Control)
        ClearMode = mode
        Me.Target = target
    End Sub

    ''' <summary>クリアの呼び出し方法</summary>
    Public ReadOnly Property ClearMode() As EnumType.ControlClearMode
    ''' <summary>クリア対象のコントロールを内包するコントロール</summary>
    Public ReadOnly Property Target() As Control
End Class

''' <summary>
''' FormExBase.MyControlCleared イベントのデータ
''' </summary>
Public Class MyControlClearedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Carries the same mode and target as the clearing args but no Cancel, because it reports a
    ''' clear that has already been done.
    ''' </summary>
    Public Sub New(ByVal mode As EnumType.ControlClearMode, ByVal target As Control)
        ClearMode = mode
        Me.Target = target
    End Sub

    ''' <summary>クリアの呼び出し方法</summary>
    Public ReadOnly Property ClearMode() As EnumType.ControlClearMode
    ''' <summary>クリアしたコントロールを内包するコントロール</summary>
    Public ReadOnly Property Target() As Control
End Class
End Namespace

' Declares the clear contract: ControlClear, ControlClearing and ControlCleared events with Forms
' event-argument types, and an IsControlClear flag choosing whether a control takes part in
' clearing.
Namespace Intfs
Public Interface IControlClear

    'イベントに必要な定義はDataGridViewExBaseとTreeViewExBaseで実装

    Event ControlClearing As ControlClearingEventHandler
    Delegate Sub ControlClearingEventHandler(ByVal sender As Object, ByVal e As Forms.ControlClearingEventArgs)

    Event ControlCleared As ControlClearedEventHandler
    Delegate Sub ControlClearedEventHandler(ByVal sender As Object, ByVal e As Forms.ControlClearedEventArgs)

    Sub ControlClear()

    ''' <summary>ControlClearでクリアする対象かどうか</summary>
    Property IsControlClear() As Boolean

End Interface
End Namespace

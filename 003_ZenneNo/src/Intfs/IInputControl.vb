Namespace Intfs
''' <summary>
''' Pairs the KeyPressEnter event, which has its own nested delegate, with a read-only settings
''' object.
''' </summary>
Public Interface IInputControl

    Event KeyPressEnter As KeyPressEnterEventHandler
    Delegate Sub KeyPressEnterEventHandler(ByVal sender As Object, ByVal e As Forms.KeyPressEnterEventArgs)

    ReadOnly Property ControlSetting() As Forms.InputControlSetting

End Interface
End Namespace

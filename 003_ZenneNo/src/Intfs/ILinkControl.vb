Namespace Intfs
''' <summary>
''' Enabled and Visible are redeclared here so that code holding only this interface can set them,
''' and the On methods are public, so any caller can raise the two change events.
''' </summary>
Public Interface ILinkControl

    Event EnabledAnyChanged As EnabledAnyChangedEventHandler
    Delegate Sub EnabledAnyChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Event VisibleAnyChanged As VisibleAnyChangedEventHandler
    Delegate Sub VisibleAnyChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>EnabledAnyChangedを発生させます。</summary>
    Sub OnEnabledAnyChanged(ByVal e As EventArgs)

    ''' <summary>VisibleAnyChangedを発生させます。</summary>
    Sub OnVisibleAnyChanged(ByVal e As EventArgs)

    ''' <summary>自コントロールに連動する他のコントロールの一覧</summary>
    ReadOnly Property LinkControl() As List(Of Forms.LinkControlSetteing)

    Property Enabled() As Boolean

    Property Visible() As Boolean

End Interface
End Namespace

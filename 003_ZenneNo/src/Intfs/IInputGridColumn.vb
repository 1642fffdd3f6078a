Namespace Intfs
''' <summary>
''' A single settable member, so each column sets its own tab stop.
''' </summary>
Public Interface IInputGridColumn

    ''' <summary>Tabキー等の移動でこの列のセルに止まるかどうか</summary>
    Property CellTabStop() As Boolean

End Interface
End Namespace

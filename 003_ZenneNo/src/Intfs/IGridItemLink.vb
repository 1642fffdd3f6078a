Namespace Intfs
''' <summary>
''' IsAutoLink is settable, while IsMustLinkExcute is a function the implementer evaluates on each
''' call.
''' </summary>
Public Interface IGridItemLink

    ''' <summary>連動する列へ自動で値を反映するかどうか</summary>
    Property IsAutoLink() As Boolean

    ''' <summary>連動処理を実行する必要があるかどうかを返します。</summary>
    Function IsMustLinkExcute() As Boolean

End Interface
End Namespace

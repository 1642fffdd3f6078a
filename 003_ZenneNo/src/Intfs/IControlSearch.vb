Namespace Intfs
''' <summary>
''' ControlSearchExcute acts according to ControlSearchMode, and each of the three events has its
''' own nested delegate, so handlers get the matching EventArgs type from Forms.
''' </summary>
Public Interface IControlSearch

    Event ControlSearching As ControlSearchingEventHandler
    Delegate Sub ControlSearchingEventHandler(ByVal sender As Object, ByVal e As Forms.ControlSearchingEventArgs)

    Event ControlSearched As ControlSearchedEventHandler
    Delegate Sub ControlSearchedEventHandler(ByVal sender As Object, ByVal e As Forms.ControlSearchedEventArgs)

    Event UserControlSearch As UserControlSearchEventHandler
    Delegate Sub UserControlSearchEventHandler(ByVal sender As Object, ByVal e As Forms.UserControlSearchEventArgs)

    ''' <summary>ControlSearchModeに従って検索を実行します。</summary>
    Sub ControlSearchExcute()

    ''' <summary>検索アイコンのラベルがクリックされた時に検索するよう関連付けます。</summary>
    Sub SearchIconClickAddHandler(ByVal ctl As Forms.LabelExBase)

    Property ControlSearchMode() As EnumType.ControlSearchModeList

    ''' <summary>
    ''' Read-only, so callers receive the parameter object but cannot swap it for another.
    ''' </summary>
    ReadOnly Property EasySearchParams() As Forms.EasySearchWindowParams

End Interface
End Namespace

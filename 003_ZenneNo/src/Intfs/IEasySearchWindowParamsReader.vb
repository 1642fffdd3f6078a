Namespace Intfs
''' <summary>
''' One function only, so any class can supply these call parameters.
''' </summary>
Public Interface IEasySearchWindowParamsReader

    ''' <summary>簡易検索画面に渡す表示設定を返します。</summary>
    Function ReadEasySearchWindowParams() As Forms.EasySearchWindowCallParams

End Interface
End Namespace

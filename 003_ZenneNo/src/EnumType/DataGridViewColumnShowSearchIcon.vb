Namespace EnumType
    ''' <summary>列のセルに検索アイコンを表示する条件を表します。</summary>
    Public Enum DataGridViewColumnShowSearchIcon
        ''' <summary>カレントセルの時のみ表示します。</summary>
        Auto
        ''' <summary>常に表示します。</summary>
        Show
    End Enum
End Namespace

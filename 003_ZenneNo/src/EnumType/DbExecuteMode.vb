Namespace EnumType
    ''' <summary>SQL実行時のバインド方法を表します。同じ意味の名前は同じ値です。</summary>
    Public Enum DbExecuteMode
        ''' <summary>バインドなし</summary>
        modeNone = 0
        ''' <summary>バインドなし</summary>
        sqlNone = 0
        ''' <summary>バインドなし</summary>
        Normal = 0
        ''' <summary>バインドなし</summary>
        DatabaseReturn = 0
        ''' <summary>単一値のバインド</summary>
        modeSingle = 1
        ''' <summary>単一値のバインド</summary>
        sqlString = 1
        ''' <summary>単一値のバインド</summary>
        BindMode = 1
        ''' <summary>単一値のバインド</summary>
        Bind = 1
        ''' <summary>単一値のバインド</summary>
        HasReturn = 1
        ''' <summary>配列のバインド</summary>
        modeArray = 2
        ''' <summary>配列のバインド</summary>
        sqlStringArray = 2
    End Enum
End Namespace

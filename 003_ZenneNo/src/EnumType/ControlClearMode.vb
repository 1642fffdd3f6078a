Namespace EnumType
    ''' <summary>コントロールのクリアを行った契機を表します。</summary>
    Public Enum ControlClearMode
        ''' <summary>プログラムから呼び出されたクリア</summary>
        UserCall
    End Enum
End Namespace

Namespace EnumType
    ''' <summary>印刷設定を行う人を表す列挙体。</summary>
    Public Enum CrptPrintSettingType
        ''' <summary>ユーザーが印刷設定を行う。</summary>
        User
        ''' <summary>プリンタの持つデフォルト設定を用いて印刷設定を行う。</summary>
        PrinterDefault
        ''' <summary>プログラマが印刷設定を行う。</summary>
        Program
    End Enum
End Namespace

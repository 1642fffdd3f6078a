Namespace EnumType
    ''' <summary>用紙の方向。</summary>
    Public Enum CrptPaperOrientation
        ''' <summary>縦向き。</summary>
        Tate
        ''' <summary>横向き。</summary>
        Yoko
    End Enum
End Namespace

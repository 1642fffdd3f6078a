Namespace EnumType
    ''' <summary>用紙の方向。</summary>
    Public Enum CrptPaperOrientation
        ''' <summary>縦向き。</summary>
        Tate
        ''' <summary>横向き。</summary>
        Yoko
        ''' <summary>縦向き（Tate の別名）。</summary>
        DMORIENT_PORTRAIT = Tate
    End Enum
End Namespace

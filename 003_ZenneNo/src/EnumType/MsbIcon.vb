Namespace EnumType
    ''' <summary>メッセージボックスに表示するアイコンを表します。</summary>
    Public Enum MsbIcon
        ''' <summary>
        ''' None is 0, the value an unassigned MsbIcon field holds.
        ''' </summary>
        None
        Asterisk
        [Error]
        Exclamation
        Hand
        Information
        Question
        Warning
    End Enum
End Namespace

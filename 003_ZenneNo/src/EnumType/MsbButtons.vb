Namespace EnumType
    ''' <summary>メッセージボックスに表示するボタンの組み合わせを表します。</summary>
    Public Enum MsbButtons
        ''' <summary>
        ''' Values are implicit, 0 to 5 in this order; reordering renumbers every member.
        ''' </summary>
        OK
        OKCancel
        AbortRetryIgnore
        YesNoCancel
        YesNo
        RetryCancel
    End Enum
End Namespace

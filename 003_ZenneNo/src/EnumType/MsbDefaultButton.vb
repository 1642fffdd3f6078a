Namespace EnumType
    ''' <summary>メッセージボックスで既定にするボタン（左から数えた位置）を表します。</summary>
    Public Enum MsbDefaultButton
        ''' <summary>
        ''' Button1 is 0, so each value is the position minus one.
        ''' </summary>
        Button1
        Button2
        Button3
        Button4
        Button5
    End Enum
End Namespace

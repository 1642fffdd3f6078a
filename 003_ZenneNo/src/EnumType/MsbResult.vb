Namespace EnumType
    ''' <summary>メッセージボックスで押されたボタンを表します。ButtonNは独自ボタンの位置です。</summary>
    Public Enum MsbResult
        OK
        Cancel
        Abort
        Retry
        Ignore
        Yes
        No
        ''' <summary>
        ''' Button1 is 7 here but 0 in MsbDefaultButton, so casting between them misaligns.
        ''' </summary>
        Button1
        Button2
        Button3
        Button4
        Button5
    End Enum
End Namespace

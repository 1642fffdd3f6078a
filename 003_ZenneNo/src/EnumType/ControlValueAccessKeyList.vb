Namespace EnumType
    ''' <summary>コントロール値の保存・読込に使うキーの種類を表します。</summary>
    Public Enum ControlValueAccessKeyList
        ''' <summary>フォームとコントロールの名前から作るキー</summary>
        UniqueKey
        ''' <summary>ControlValueOriginalKeyに指定したキー</summary>
        OriginalKey
    End Enum
End Namespace

Namespace EnumType
    ''' <summary>警告メッセージの番号です。各名前はConsts.MsgConsWarningの同名の定数を指します。</summary>
    Public Enum MsgEnumWarning
        ''' <summary>
        ''' The only member; EditDataDiscard is 0 and names MsgConsWarning.EditDataDiscard.
        ''' </summary>
        EditDataDiscard
    End Enum
End Namespace

Namespace EnumType
    ''' <summary>情報メッセージの番号です。各名前はConsts.MsgConsInformationの同名の定数を指します。</summary>
    Public Enum MsgEnumInformation
        ''' <summary>
        ''' Names match MsgConsInformation.ExcuteComp and PrintEnd, spelling included; keep both in
        ''' step.
        ''' </summary>
        ExcuteComp
        PrintEnd
    End Enum
End Namespace

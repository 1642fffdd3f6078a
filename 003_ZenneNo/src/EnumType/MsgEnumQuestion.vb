Namespace EnumType
    ''' <summary>確認メッセージの番号です。各名前はConsts.MsgConsQuestionの同名の定数を指します。</summary>
    Public Enum MsgEnumQuestion
        FileWrite
        PrintExec
        ''' <summary>
        ''' The lowercase start matches the constant MsgConsQuestion.printYesNo exactly.
        ''' </summary>
        printYesNo
    End Enum
End Namespace

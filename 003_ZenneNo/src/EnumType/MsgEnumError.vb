Namespace EnumType
    ''' <summary>エラーメッセージの番号です。各名前はConsts.MsgConsErrorの同名の定数を指します。</summary>
    Public Enum MsgEnumError
        ''' <summary>
        ''' The link is by name alone; rename member and constant together.
        ''' </summary>
        NotFoundData
        NotFoundReadFileData
    End Enum
End Namespace

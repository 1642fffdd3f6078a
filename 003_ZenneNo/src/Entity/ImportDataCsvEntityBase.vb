Namespace Entity

    ''' <summary>
    ''' CSV取込データ1行分のエンティティの基底クラス
    ''' </summary>
    Public MustInherit Class ImportDataCsvEntityBase
        Inherits ImportDataEntityBase

        ''' <summary>レコードの読込状態</summary>
        Public Enum RecordReadStatusList
            ''' <summary>正常</summary>
            Success
            ''' <summary>項目数不足</summary>
            CountUnder
            ''' <summary>項目の解析不可</summary>
            UnParse
        End Enum

        ''' <summary>レコードの読込状態</summary>
        Public Property RecordReadStatus As RecordReadStatusList

    End Class

End Namespace

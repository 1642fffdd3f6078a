Namespace Entity

    ''' <summary>
    ''' 固定長取込データ1行分のエンティティの基底クラス
    ''' </summary>
    Public MustInherit Class ImportDataFixedEntityBase
        Inherits ImportDataEntityBase

        ''' <summary>レコードの読込状態</summary>
        Public Enum RecordReadStatusList
            ''' <summary>正常</summary>
            Success
            ''' <summary>空行</summary>
            NullLine
            ''' <summary>レコード長不足</summary>
            LengthUnder
            ''' <summary>レコード長超過</summary>
            LengthOver
        End Enum

        ''' <summary>レコードの読込状態</summary>
        Public Property RecordReadStatus As RecordReadStatusList

    End Class

End Namespace

Namespace Entity

    ''' <summary>
    ''' Excel取込データ1行分のエンティティの基底クラス
    ''' </summary>
    Public MustInherit Class ImportDataExcelEntityBase
        Inherits ImportDataEntityBase

    End Class

End Namespace

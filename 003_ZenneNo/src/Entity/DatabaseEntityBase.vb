Namespace Entity

    ''' <summary>
    ''' データベースのテーブル1行分のエンティティの基底クラス
    ''' </summary>
    Public MustInherit Class DatabaseEntityBase

    End Class

End Namespace

Namespace Entity

    ''' <summary>
    ''' 取込データ1行分のエンティティの基底クラス
    ''' </summary>
    ''' <remarks>読込クラスがActivator.CreateInstanceで作成するため、引数なしのコンストラクタが必要です。</remarks>
    Public MustInherit Class ImportDataEntityBase

        ''' <summary>読込行番号(1から)</summary>
        Public Property ReadRowNo As Integer

        ''' <summary>エラーがある行の場合True</summary>
        Public Property IsErrorRow As Boolean

        ''' <summary>読込をスキップした行の場合True</summary>
        Public Property IsSkipRow As Boolean

    End Class

End Namespace

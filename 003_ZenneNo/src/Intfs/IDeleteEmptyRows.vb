Namespace Intfs
''' <summary>
''' Each column decides emptiness itself; IsEmptyValue takes an Object, so any cell value can be
''' passed without conversion.
''' </summary>
Public Interface IDeleteEmptyRows

    ''' <summary>空行の判定にこの列を使うかどうか</summary>
    Property IsJudgeDeleteEmptyRows() As Boolean

    ''' <summary>空とみなす値</summary>
    Property IsJudgeDeleteEmptyValue() As String

    ''' <summary>値がこの列で空とみなされるかどうかを返します。</summary>
    Function IsEmptyValue(ByVal value As Object) As Boolean

End Interface
End Namespace

Namespace Intfs
''' <summary>
''' UserModified has no setter, so UserModifiedReset is the only way to clear it through this
''' interface.
''' </summary>
Public Interface IUserModified

    ''' <summary>最後のUserModifiedReset以降にユーザーが値を変更したかどうか</summary>
    ReadOnly Property UserModified() As Boolean

    ''' <summary>UserModifiedをFalseに戻します。</summary>
    Sub UserModifiedReset()

End Interface
End Namespace

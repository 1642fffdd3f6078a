Namespace Intfs
''' <summary>
''' ErrorCheck returns True when no error is found; ErrorInfo holds that check's result until
''' ClearErrorItem, and the two events carry their own EventArgs types.
''' </summary>
Public Interface IInputError

    Event ErrorChecking As ErrorCheckingEventHandler
    Delegate Sub ErrorCheckingEventHandler(ByVal sender As Object, ByVal e As Forms.ErrorCheckingEventArgs)

    Event ErrorChecked As ErrorCheckedEventHandler
    Delegate Sub ErrorCheckedEventHandler(ByVal sender As Object, ByVal e As Forms.ErrorCheckedEventArgs)

    ''' <summary>入力内容をチェックし、エラーがなければTrueを返します。</summary>
    Function ErrorCheck() As Boolean

    ''' <summary>直近のErrorCheckで見つかったエラー</summary>
    ReadOnly Property ErrorInfo() As Errors.InputErrorInfo

    ''' <summary>
    ''' Both settings objects are read-only properties, so callers cannot replace the objects
    ''' themselves.
    ''' </summary>
    ReadOnly Property ErrorSetting() As Errors.InputErrorSetting

    ReadOnly Property ErrorProviderSetting() As Errors.InputErrorProviderSetting

    ''' <summary>保持しているエラーを消去します。</summary>
    Sub ClearErrorItem()

End Interface
End Namespace

Namespace Forms
''' <summary>
''' ErrorProviderExBase.SetErrored イベントのデータ
''' </summary>
Public Class SetErroredEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Both values are fixed here in read-only auto properties, so handlers can read them but not
    ''' change them.
    ''' </summary>
    Public Sub New(ByVal control As Control, ByVal errorText As String)
        ErrorControl = control
        Me.ErrorText = errorText
    End Sub

    ''' <summary>エラーを設定したコントロール</summary>
    Public ReadOnly Property ErrorControl() As Control
    ''' <summary>設定したエラーメッセージ</summary>
    Public ReadOnly Property ErrorText() As String
End Class
End Namespace

Namespace Forms
''' <summary>
''' ControlSearching イベントのデータ。検索で使用するデータソースやダイアログを指定できます。
''' </summary>
Public Class ControlSearchingEventArgs
    Inherits EventArgs

    ''' <summary>簡易検索で使用するデータソース(Nothing の場合はコントロールのデータソース)</summary>
    Public Property UseSearchDataSource() As Object = Nothing
    ''' <summary>OpenFileSearchForOrg で使用するダイアログ</summary>
    Public Property OpenFileSearchDialog() As OpenFileDialogExBase = Nothing
    ''' <summary>SaveFileSearchForOrg で使用するダイアログ</summary>
    Public Property SaveFileSearchDialog() As SaveFileDialogExBase = Nothing
    ''' <summary>FolderBrowserSearchForOrg で使用するダイアログ</summary>
    Public Property FolderBrowserSearchDialog() As FolderBrowserDialogExBase = Nothing
End Class

''' <summary>
''' ControlSearched イベントのデータ
''' </summary>
Public Class ControlSearchedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Params is stored as given and exposed read-only; unlike ControlSearchingEventArgs, whose
    ''' options are set by handlers and default to Nothing, this class only reports the parameters,
    ''' result included, after the search has run. The constructor doesn't reject a Nothing params,
    ''' so handlers should not assume a value.
    ''' </summary>
    Public Sub New(ByVal params As EasySearchWindowParams)
        Me.Params = params
    End Sub

    ''' <summary>検索に使用した簡易検索パラメータ(検索結果を含む)</summary>
    Public ReadOnly Property Params() As EasySearchWindowParams
End Class

''' <summary>
''' UserControlSearch イベントのデータ。EventArgs 以外のデータは持ちません。
''' </summary>
Public Class UserControlSearchEventArgs
    Inherits EventArgs

End Class
End Namespace

Namespace Forms
''' <summary>
''' ColumnControlSearching イベントのデータ
''' </summary>
Public Class ColumnControlSearchingEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Only the column is fixed at construction; handlers may set UseSearchDataSource, which stays
    ''' Nothing unless they do.
    ''' </summary>
    Public Sub New(ByVal col As System.Windows.Forms.DataGridViewColumn)
        Me.Column = col
    End Sub

    ''' <summary>検索を行う列</summary>
    Public ReadOnly Property Column() As System.Windows.Forms.DataGridViewColumn
    ''' <summary>簡易検索で使用するデータソース(Nothing の場合は列のデータソース)</summary>
    Public Property UseSearchDataSource() As Object = Nothing
End Class

''' <summary>
''' ColumnControlSearched イベントのデータ
''' </summary>
Public Class ColumnControlSearchedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Both values are stored as given and exposed read-only, so handlers can read the column and
    ''' the search result but can't swap either object.
    ''' </summary>
    Public Sub New(ByVal col As System.Windows.Forms.DataGridViewColumn, ByVal params As EasySearchWindowParams)
        Me.Column = col
        Me.Params = params
    End Sub

    ''' <summary>検索を行った列</summary>
    Public ReadOnly Property Column() As System.Windows.Forms.DataGridViewColumn
    ''' <summary>検索に使用した簡易検索パラメータ(検索結果を含む)</summary>
    Public ReadOnly Property Params() As EasySearchWindowParams
End Class

''' <summary>
''' ColumnUserControlSearch イベントのデータ。SearchValue に検索結果を設定します。
''' Cancel を True にすると値を反映しません。
''' </summary>
Public Class ColumnUserControlSearchEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    ''' <summary>
    ''' Cancel starts False through CancelEventArgs and SearchValue starts as Nothing; a handler
    ''' that supplies a result sets SearchValue and leaves Cancel False.
    ''' </summary>
    Public Sub New(ByVal col As System.Windows.Forms.DataGridViewColumn)
        Me.Column = col
    End Sub

    ''' <summary>検索を行う列</summary>
    Public ReadOnly Property Column() As System.Windows.Forms.DataGridViewColumn
    ''' <summary>行に反映する検索結果の値</summary>
    Public Property SearchValue() As Object = Nothing
End Class
End Namespace

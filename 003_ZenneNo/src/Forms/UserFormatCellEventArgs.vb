Namespace Forms
''' <summary>
''' UserFormatCellBeginEdit イベントのデータ。CellValue に編集開始時のセルの値を設定します。
''' </summary>
Public Class UserFormatCellBeginEditEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' CellValue is Object while text is a String, so a handler may replace the start value with a
    ''' value of another type.
    ''' </summary>
    Public Sub New(ByVal cell As DataGridViewCell, ByVal text As String)
        Me.Cell = cell
        CellValue = text
    End Sub

    ''' <summary>対象のセル</summary>
    Public ReadOnly Property Cell() As DataGridViewCell
    ''' <summary>セルに設定する値(初期値はセルの文字列)</summary>
    Public Property CellValue() As Object
End Class

''' <summary>
''' UserFormatCellEndEdit イベントのデータ。CellValue に編集終了時のセルの値を設定します。
''' </summary>
Public Class UserFormatCellEndEditEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Same shape as the begin-edit class: Cell is fixed here, and CellValue starts as the text
    ''' passed in but stays writable.
    ''' </summary>
    Public Sub New(ByVal cell As DataGridViewCell, ByVal text As String)
        Me.Cell = cell
        CellValue = text
    End Sub

    ''' <summary>対象のセル</summary>
    Public ReadOnly Property Cell() As DataGridViewCell
    ''' <summary>セルに設定する値(初期値はセルの文字列)</summary>
    Public Property CellValue() As Object
End Class
End Namespace

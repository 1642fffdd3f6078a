Namespace Forms
''' <summary>
''' CellUserEditError イベントのデータ
''' </summary>
Public Class CellUserEditErrorEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' The cell is stored as given; the constructor doesn't reject Nothing.
    ''' </summary>
    Public Sub New(ByVal cell As DataGridViewCell)
        Me.Cell = cell
    End Sub

    ''' <summary>利用者の編集でエラーになったセル</summary>
    Public ReadOnly Property Cell() As DataGridViewCell
End Class
End Namespace

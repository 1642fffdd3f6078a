Namespace Forms
''' <summary>
''' UserRowSelect イベントのデータ
''' </summary>
Public Class UserRowSelectEventArgs
    Inherits EventArgs

    Public Sub New(ByVal row As DataGridViewRow)
        selectedRow = row
    End Sub

    ''' <summary>選択された行</summary>
    Public ReadOnly Property selectedRow() As DataGridViewRow
End Class

''' <summary>
''' UserPreDeletingRow イベントのデータ。Cancel を True にすると行を削除しません。
''' </summary>
Public Class UserPreDeletingRowEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Public Sub New(ByVal row As DataGridViewRow)
        Me.Row = row
    End Sub

    ''' <summary>削除しようとしている行</summary>
    Public ReadOnly Property Row() As DataGridViewRow
End Class
End Namespace

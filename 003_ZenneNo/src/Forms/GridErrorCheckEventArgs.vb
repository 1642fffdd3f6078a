Namespace Forms
''' <summary>
''' CellErrorChecking イベントのデータ。Cancel を True にするとセルのエラーチェックを中止します。
''' </summary>
Public Class CellErrorCheckingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    ''' <summary>
    ''' All three values are stored as given and read-only; Cancel starts False through
    ''' CancelEventArgs, so the cell check goes ahead unless a handler sets it.
    ''' </summary>
    Public Sub New(ByVal cell As DataGridViewCell, ByVal grid As DataGridViewExBase, ByVal isUserInput As Boolean)
        Me.Cell = cell
        Me.Grid = grid
        ' IsUserInput is passed through unchanged, so handlers can treat a check caused by the
        ' user's own edit differently from other checks.
        Me.IsUserInput = isUserInput
    End Sub

    ''' <summary>対象のセル</summary>
    Public ReadOnly Property Cell() As DataGridViewCell
    ''' <summary>対象のグリッド</summary>
    Public ReadOnly Property Grid() As DataGridViewExBase
    ''' <summary>利用者の入力によるチェックか</summary>
    Public ReadOnly Property IsUserInput() As Boolean
End Class

''' <summary>
''' CellErrorChecked イベントのデータ。ErrorMessage に追加したメッセージがセルのエラーになります。
''' </summary>
Public Class CellErrorCheckedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Takes the same three values as CellErrorCheckingEventArgs; ErrorMessage is a new empty list
    ''' for each instance, so messages added for one cell never carry over to another.
    ''' </summary>
    Public Sub New(ByVal cell As DataGridViewCell, ByVal grid As DataGridViewExBase, ByVal isUserInput As Boolean)
        Me.Cell = cell
        Me.Grid = grid
        Me.IsUserInput = isUserInput
    End Sub

    ''' <summary>対象のセル</summary>
    Public ReadOnly Property Cell() As DataGridViewCell
    ''' <summary>対象のグリッド</summary>
    Public ReadOnly Property Grid() As DataGridViewExBase
    ''' <summary>利用者の入力によるチェックか</summary>
    Public ReadOnly Property IsUserInput() As Boolean
    ''' <summary>利用者が追加するエラーメッセージ</summary>
    Public ReadOnly Property ErrorMessage() As New List(Of String)
End Class

''' <summary>
''' RowErrorChecking イベントのデータ
''' </summary>
Public Class RowErrorCheckingEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Unlike the cell and grid checking args, this class derives from EventArgs, so a row check
    ''' offers no Cancel.
    ''' </summary>
    Public Sub New(ByVal row As DataGridViewRow, ByVal grid As DataGridViewExBase)
        Me.Row = row
        Me.Grid = grid
    End Sub

    ''' <summary>対象の行</summary>
    Public ReadOnly Property Row() As DataGridViewRow
    ''' <summary>対象のグリッド</summary>
    Public ReadOnly Property Grid() As DataGridViewExBase
End Class

''' <summary>
''' RowErrorChecked イベントのデータ。ErrorMessage に追加したメッセージが行のエラーになります。
''' </summary>
Public Class RowErrorCheckedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Row and grid are stored as given; ErrorMessage can't be reassigned but its list is mutable,
    ''' so handlers add messages to it instead of replacing it.
    ''' </summary>
    Public Sub New(ByVal row As DataGridViewRow, ByVal grid As DataGridViewExBase)
        Me.Row = row
        Me.Grid = grid
    End Sub

    ''' <summary>対象の行</summary>
    Public ReadOnly Property Row() As DataGridViewRow
    ''' <summary>対象のグリッド</summary>
    Public ReadOnly Property Grid() As DataGridViewExBase
    ''' <summary>利用者が追加するエラーメッセージ</summary>
    Public ReadOnly Property ErrorMessage() As New List(Of String)
End Class

''' <summary>
''' GridBeginErrorChecking イベントのデータ。Cancel を True にするとグリッドのエラーチェックを中止します。
''' </summary>
Public Class GridBeginErrorCheckingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

End Class

''' <summary>
''' GridEndErrorChecking イベントのデータ。Cancel を True にすると終了時のチェックを中止します。
''' </summary>
Public Class GridEndErrorCheckingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

End Class

''' <summary>
''' GridBeginErrorChecked イベントのデータ。ErrorMessage に追加したメッセージがグリッドのエラーになります。
''' </summary>
Public Class GridBeginErrorCheckedEventArgs
    Inherits EventArgs

    ''' <summary>利用者が追加するエラーメッセージ</summary>
    Public ReadOnly Property ErrorMessage() As New List(Of String)
End Class

''' <summary>
''' GridEndErrorChecked イベントのデータ。ErrorMessage に追加したメッセージがグリッドのエラーになります。
''' </summary>
Public Class GridEndErrorCheckedEventArgs
    Inherits EventArgs

    ''' <summary>利用者が追加するエラーメッセージ</summary>
    Public ReadOnly Property ErrorMessage() As New List(Of String)
End Class
End Namespace

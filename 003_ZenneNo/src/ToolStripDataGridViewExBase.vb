''' <summary>
''' ToolStrip上にDataGridViewを配置するためのホスト項目です
''' </summary>
Public Class ToolStripDataGridViewExBase
    Inherits ToolStripControlHost

    Public Sub New()
        ' Each instance hosts a new DataGridView of its own.
        MyBase.New(New DataGridView)
    End Sub

    ''' <summary>ホストしているDataGridView</summary>
    Public ReadOnly Property DataGridView() As DataGridView
        Get
            ' The cast holds because the host's Control is read-only and is the grid passed in
            ' New.
            Return DirectCast(Me.Control, DataGridView)
        End Get
    End Property
End Class

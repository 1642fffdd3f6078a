Namespace Forms.DataGridViewColumn
''' <summary>
''' DataGridViewExBase用のボタン列です
''' </summary>
<ToolboxBitmap(GetType(DataGridViewButtonColumn))>
Public Class DataGridViewButtonColumnExBase
    Inherits DataGridViewButtonColumn

    ''' <summary>ヘッダの表示位置（FormExBaseの初期化でヘッダセルに設定されます）</summary>
    <System.ComponentModel.Category("Extend - 表示"), _
     System.ComponentModel.Description("ヘッダの表示位置を設定します。"), _
     System.ComponentModel.DefaultValue(GetType(DataGridViewContentAlignment), "NotSet")> _
    Public Property AlignmentHead() As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet

    ''' <summary>
    ''' MyBase.Clone creates an instance of the runtime type, which is why the cast succeeds, but it
    ''' doesn't know AlignmentHead; without the next assignment a copy would revert to NotSet.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' Column copies are made through Clone, so the added property is copied here.
        Dim col As DataGridViewButtonColumnExBase = CType(MyBase.Clone(), DataGridViewButtonColumnExBase)
        col.AlignmentHead = Me.AlignmentHead
        ' The returned copy is a separate column, so changing its AlignmentHead later doesn't
        ' affect this one.
        Return col
    End Function
End Class
End Namespace

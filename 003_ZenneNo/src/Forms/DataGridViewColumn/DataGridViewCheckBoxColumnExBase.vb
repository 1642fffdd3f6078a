Namespace Forms.DataGridViewColumn
''' <summary>
''' DataGridViewExBase用のチェックボックス列です。IsMustCheckならば1行以上のチェックを必須とします
''' </summary>
<ToolboxBitmap(GetType(DataGridViewCheckBoxColumn))>
Public Class DataGridViewCheckBoxColumnExBase
    Inherits DataGridViewCheckBoxColumn

    ''' <summary>チェック必須（DataGridViewExBaseのエラーチェックで判定します）</summary>
    <System.ComponentModel.Category("Extend - 動作"), _
     System.ComponentModel.Description("1行以上のチェックを必須とする場合はTrueを設定します。"), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property IsMustCheck() As Boolean = False

    ''' <summary>ヘッダの表示位置（FormExBaseの初期化でヘッダセルに設定されます）</summary>
    <System.ComponentModel.Category("Extend - 表示"), _
     System.ComponentModel.Description("ヘッダの表示位置を設定します。"), _
     System.ComponentModel.DefaultValue(GetType(DataGridViewContentAlignment), "NotSet")> _
    Public Property AlignmentHead() As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet

    ''' <summary>
    ''' MyBase.Clone creates an instance of this runtime type, so the cast succeeds, but it copies
    ''' only base properties; skipping the assignments would make a copied column lose IsMustCheck.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' Column copies are made through Clone, so the added properties are copied here.
        Dim col As DataGridViewCheckBoxColumnExBase = CType(MyBase.Clone(), DataGridViewCheckBoxColumnExBase)
        ' Any property added to this class must also be copied here, or copies silently return to
        ' its default value.
        col.IsMustCheck = Me.IsMustCheck
        col.AlignmentHead = Me.AlignmentHead
        Return col
    End Function
End Class
End Namespace

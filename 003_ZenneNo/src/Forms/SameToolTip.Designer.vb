Namespace Forms
Partial Class SameToolTip
    Inherits System.ComponentModel.Component

    'プロパティの初期値は、各プロパティの DefaultValue 属性と同じ値です。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        Me.ShowAlign = ShowAlignList.BottomLeft
        Me.CornerSize = 15
        Me.IsCornerArc = False
        Me.ArrowHeight = 10
        Me.ArrowWidth = 10
        Me.BorderColor = System.Drawing.Color.Maroon
        Me.BorderSize = 2
        Me.BackColor = System.Drawing.Color.LavenderBlush
        Me.ForeColor = System.Drawing.Color.Maroon
        Me.Opacity = 0.9
    End Sub

End Class
End Namespace

Namespace Forms
    ''' <summary>
    ''' CustomProfessionalRendererの配色で描画できるToolStripです（FormExBaseの初期化でSetMyRendererが呼ばれます）
    ''' </summary>
    <System.Drawing.ToolboxBitmap(GetType(ToolStrip))> _
    Public Class ToolStripExBase
        Inherits ToolStrip

        ''' <summary>
        ''' Only runs the base constructor; the ToolStrip keeps its default renderer until
        ''' SetMyRenderer is called.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>独自レンダラーを使用するかどうか</summary>
        <ComponentModel.Category("Extend - 表示"), _
         ComponentModel.Description("独自のレンダラー(配色)を使用する場合はTrueを設定してください。"), _
         ComponentModel.DefaultValue(False)> _
        Public Property UseCustomRenderer() As Boolean = False

        ''' <summary>独自のレンダラーを設定します</summary>
        Public Sub SetMyRenderer()
            ' Does not read UseCustomRenderer; each call replaces the renderer with a new one
            ' whose colour table is a new CustomProfessionalRenderer.
            Me.Renderer = New ToolStripProfessionalRenderer(New CustomProfessionalRenderer)
        End Sub
    End Class
End Namespace

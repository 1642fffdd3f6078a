' An empty PictureBox subclass that shows the PictureBox toolbox icon.
Namespace Forms
    <System.Drawing.ToolboxBitmap(GetType(PictureBox))> _
    Public Class PictureBoxExBase
        Inherits PictureBox
    End Class
End Namespace

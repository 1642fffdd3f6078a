Imports System.Windows.Forms
Imports ZenneNo.Forms
Namespace Forms
    ''' <summary>
    ''' GroupBoxクラスの機能を拡張したコントロール
    ''' </summary>
    <ToolboxBitmap(GetType(GroupBox))>
    Public Class GroupBoxEx
        Inherits GroupBoxExBase

    End Class
End Namespace

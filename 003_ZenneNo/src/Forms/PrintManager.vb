Imports System.Drawing.Printing

Namespace Forms
    ''' <summary>
    ''' PrintDocumentを印刷プレビュー(PrintPreView)で表示し、プレビューの印刷メニューで印刷するコンポーネントです
    ''' </summary>
    Public Class PrintManager
        Inherits System.ComponentModel.Component

        ''' <summary>印刷するドキュメント</summary>
        Public Property Document() As PrintDocument

        ''' <summary>印刷プレビューを表示します。プレビューの印刷メニューでドキュメントを印刷します</summary>
        Public Sub ShowPreview()
            ' The Using block disposes the preview form after the user closes it.
            Using frm As New PrintPreView(Me.Document)
                ' Me.Document is read when the menu is clicked, so printing runs while the modal
                ' preview is still open, once per click.
                AddHandler frm.PrintMenuClick, Sub(sender, e) Me.Document.Print()
                frm.ShowDialog()
            End Using
        End Sub
    End Class
End Namespace

' Grid control whose only change to its base is a constructor giving read-only cells a Gainsboro
' background.
Imports System.Windows.Forms
Imports ZenneNo.Forms

Namespace Forms
    ''' <summary>
    ''' DataGridViewクラスの機能を拡張するコントロール
    ''' </summary>
    Public Class DataGridViewEx
        Inherits DataGridViewExBase
#Region "包括処理..."
        Public Sub New()
            MyBase.New()

            With MyDefaultCellStyleReadOnly
                .BackColor = Color.Gainsboro
            End With
        End Sub

#End Region

    End Class
End Namespace

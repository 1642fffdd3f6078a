' Holds the Japanese warning that data being edited will be discarded.
Namespace Consts
    Public Class MsgConsWarning
        ''' <summary>編集中のデータは破棄されます。よろしいですか？</summary>
        Public Const EditDataDiscard As String = "編集中のデータは破棄されます。よろしいですか？"
    End Class
End Namespace

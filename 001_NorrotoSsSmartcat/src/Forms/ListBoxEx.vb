Imports ZenneNo.Forms

Namespace Forms
    ''' <summary>
    ''' ListBoxを拡張するコントロール
    ''' </summary>
    Public Class ListBoxEx
        Inherits ListBoxExBase
#Region "コンストラクタ..."

#End Region
    End Class
End Namespace

' Boundary entity with one overridable auto-implemented string property, Comment.
Namespace Entity.BoundaryEntity
Public Class SSSI

#Region "SSSIメンバー定義"

    ''' <summary>備考を取得または設定します。</summary>
    Public Overridable Property Comment() As String

#End Region '/SSSIメンバー定義

End Class
End Namespace

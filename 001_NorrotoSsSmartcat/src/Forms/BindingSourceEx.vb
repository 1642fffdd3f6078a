' Thin subclass of ZenneNo's BindingSourceExBase whose three constructors pass their arguments
' straight to the matching base constructors.
Imports System.ComponentModel

Namespace Forms
Public Class BindingSourceEx
    Inherits ZenneNo.Forms.BindingSourceExBase

#Region "コンストラクタ"

    Sub New()
        MyBase.new()
    End Sub

    Sub New(ByVal dataSource As Object, ByVal dataMember As String)
        MyBase.new(dataSource, dataMember)
    End Sub

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

#End Region

End Class
End Namespace

Imports System.ComponentModel

Namespace Forms
    ''' <summary>
    ''' BindingSourceEx作成で使用する基底クラスです
    ''' </summary>
    Public Class BindingSourceExBase
        Inherits BindingSource

        ''' <summary>
        ''' Each constructor only forwards to the matching BindingSource constructor; the container
        ''' overload lets a designer container dispose the component.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal dataSource As Object, ByVal dataMember As String)
            MyBase.New(dataSource, dataMember)
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class
End Namespace

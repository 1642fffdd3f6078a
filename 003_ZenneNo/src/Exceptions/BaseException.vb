Namespace Exceptions
    ''' <summary>
    ''' アプリケーションが送出する例外の基本クラスです。
    ''' </summary>
    Public Class BaseException
        Inherits Exception

        ''' <summary>
        ''' Set once by either constructor and only read back through Flag; this class never acts on
        ''' the value itself.
        ''' </summary>
        Private ReadOnly _flag As Boolean

        ''' <summary>メッセージを指定して例外を作成します。</summary>
        Public Sub New(ByVal message As String, ByVal flag As Boolean)
            MyBase.New(message)
            _flag = flag
        End Sub

        ''' <summary>発生した例外を内部例外として包み、そのメッセージを引き継ぎます。</summary>
        Public Sub New(ByVal inner As Exception, ByVal flag As Boolean)
            ' The inner exception's Message becomes this message, so inner must not be Nothing;
            ' passing inner on keeps its stack trace reachable through InnerException.
            MyBase.New(inner.Message, inner)
            _flag = flag
        End Sub

        ''' <summary>作成時に指定されたフラグ</summary>
        Public ReadOnly Property Flag() As Boolean
            Get
                Return _flag
            End Get
        End Property
    End Class
End Namespace

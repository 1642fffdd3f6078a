' Holds a single auto-implemented message string for a form error.
Namespace Forms

    Public Class FormErrorInfo
        Public Property Msg() As String
    End Class

End Namespace

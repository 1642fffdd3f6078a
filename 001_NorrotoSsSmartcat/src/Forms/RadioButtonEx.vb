' Radio button control inheriting RadioButtonExBase with no added members.
Imports ZenneNo.Forms

Namespace Forms
    Public Class RadioButtonEx
        Inherits RadioButtonExBase
    End Class
End Namespace

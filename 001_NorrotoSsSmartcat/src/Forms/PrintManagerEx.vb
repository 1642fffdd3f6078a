' Print manager type inheriting PrintManager unchanged, with no own members.
Imports ZenneNo.Forms

Namespace Forms
    Public Class PrintManagerEx
        Inherits PrintManager

    End Class
End Namespace

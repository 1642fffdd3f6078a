' Message box type that adds nothing to MessageBoxExBase; all behavior is inherited.
Imports ZenneNo.Forms

Namespace Forms
    Public Class MyMsgBox
        Inherits MessageBoxExBase

    End Class
End Namespace

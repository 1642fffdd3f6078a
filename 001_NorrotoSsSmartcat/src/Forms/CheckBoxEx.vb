' Project-level check box with no behaviour beyond ZenneNo's CheckBoxExBase.
Namespace Forms
Public Class CheckBoxEx
    Inherits ZenneNo.Forms.CheckBoxExBase

End Class
End Namespace

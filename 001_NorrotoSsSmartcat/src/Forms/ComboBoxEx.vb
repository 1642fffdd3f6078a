' Project-level combo box adding nothing to ZenneNo's ComboBoxExBase.
Namespace Forms
Public Class ComboBoxEx
    Inherits ZenneNo.Forms.ComboBoxExBase

End Class
End Namespace

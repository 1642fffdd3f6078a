' Project-level checked list box adding nothing to ZenneNo's CheckedListBoxExBase.
Namespace Forms
Public Class CheckedListBoxEx
    Inherits ZenneNo.Forms.CheckedListBoxExBase

End Class
End Namespace

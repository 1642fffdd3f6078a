' Event data class deriving from EventArgs that adds no members of its own.
Namespace Forms
Public Class WaitWindowDoWorkEventArgs
    Inherits EventArgs

End Class
End Namespace

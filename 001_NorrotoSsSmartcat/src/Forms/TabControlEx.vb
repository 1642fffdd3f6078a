' Plain subclass of the Windows Forms TabControl with no added members.
Namespace Forms
    Public Class TabControlEx
        Inherits System.Windows.Forms.TabControl

    End Class
End Namespace

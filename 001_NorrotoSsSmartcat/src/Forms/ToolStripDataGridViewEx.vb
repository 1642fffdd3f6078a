Imports ZenneNo

Namespace Forms
    ''' <summary>
    ''' Declares no members of its own, so all behavior comes from ToolStripDataGridViewExBase.
    ''' </summary>
    Public Class ToolStripDataGridViewEx
        Inherits ToolStripDataGridViewExBase

    End Class
End Namespace

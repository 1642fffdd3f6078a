' Panel control adding nothing to the PanelExBase it inherits.
Imports Norroto.West

Namespace Forms
    Public Class PanelEx
        Inherits Core.Forms.PanelExBase

#Region "包括処理..."
#End Region
    End Class
End Namespace

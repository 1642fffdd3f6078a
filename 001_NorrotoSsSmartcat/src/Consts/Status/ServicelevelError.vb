' Declares a single public string constant, "9999", and nothing else.
Imports Norroto.Ss.Smartcat.Utility

Namespace Consts.Status
Public Class ServicelevelError
    Public Const timeSitei_Huka As String = "9999"

End Class
End Namespace

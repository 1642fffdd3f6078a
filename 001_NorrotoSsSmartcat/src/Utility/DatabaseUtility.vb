' Declares an empty utility class; its constructor region holds no code and the class has no
' members.
Imports QuaveTor
Imports Norroto.Ss.Smartcat.DataAccess
Imports Norroto.Ss.Smartcat.MyApplication
Imports Norroto.Ss.Smartcat.Errors.ExceptionHandlerEx
Imports Norroto.Ss.Smartcat.Define


Namespace Utility

    Public Class DatabaseUtility

#Region "Constructor"
#End Region 'Constructor

    End Class 'DatabaseUtility

End Namespace 'Norroto.Ss.Smartcat.Utility

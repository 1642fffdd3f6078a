' Declares three native archive-library entry points: one for its version, one for whether it is
' busy, and one that runs a command line into an output buffer.
Option Strict On
Option Explicit On

Imports ZenneNo.Utility
Imports ZenneNo.Utility.Comm

Namespace Utility

    Public Class Unlha32Utility
        Declare Function UnlhaGetVersion Lib "Unlha32.dll" () As UShort
        Declare Function UnlhaGetRunning Lib "Unlha32" () As Integer
        Declare Function Unlha Lib "Unlha32" (ByVal hWnd As Integer, ByVal szCmdLine As String, ByVal szOutPut As String, ByVal dwsize As Integer) As Integer
    End Class
End Namespace

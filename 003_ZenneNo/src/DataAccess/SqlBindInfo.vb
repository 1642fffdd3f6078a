Namespace DataAccess
''' <summary>
''' One named bind value. The name is the placeholder without its colon, e.g. CODE for :CODE.
''' </summary>
Public Class SqlBindInfo
    Public Property BindParamName As String
    Public Property BindParamValue As Object
End Class
End Namespace

Namespace DataAccess
''' <summary>
''' One named bind for array execution: BindParamValue holds one value per row, and BindDbType
''' gives the type every row is bound as.
''' </summary>
Public Class SqlBindArrayInfo
    Public Property BindParamName As String
    Public Property BindDbType As DbType
    Public ReadOnly Property BindParamValue As New List(Of Object)
End Class
End Namespace

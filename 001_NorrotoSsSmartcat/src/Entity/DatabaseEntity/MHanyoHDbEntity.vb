' Extends the MHanyoH base entity for the easy-search window. Each call to
' ReadEasySearchWindowParams builds a new parameter object with HanyoCode as the default result
' member and an empty list of search items.
Imports System.Collections.Generic
Imports Norroto.Ss.Smartcat.Entity.DatabaseEntityBase
Imports ZenneNo.Forms
Imports ZenneNo.Intfs

Namespace Entity.DatabaseEntity
Public Class MHanyoHDbEntity
    Inherits MHanyoHDbEntityBase
    Implements IEasySearchWindowParamsReader

    Public Function ReadEasySearchWindowParams() As EasySearchWindowCallParams _
      Implements IEasySearchWindowParamsReader.ReadEasySearchWindowParams
        Dim searchItems As New List(Of EasySearchWindowParamItems)
        Dim params As New EasySearchWindowCallParams

        With params
            .DefaultResultMember = "HanyoCode"
            .SetSearchItems(searchItems)
        End With

        Return params
    End Function

End Class
End Namespace

' Extends the LHanyoM base entity so it can supply easy-search window parameters. Each call to
' ReadEasySearchWindowParams builds a new parameter object whose default result member is
' MHanyoMUpdSeq, with an empty list of search items.
Imports System.Collections.Generic
Imports Norroto.Ss.Smartcat.Entity.DatabaseEntityBase
Imports ZenneNo.Forms
Imports ZenneNo.Intfs


Namespace Entity.DatabaseEntity
Public Class LHanyoMDbEntity
    Inherits LHanyoMDbEntityBase
    Implements IEasySearchWindowParamsReader

    Public Function ReadEasySearchWindowParams() As EasySearchWindowCallParams _
      Implements IEasySearchWindowParamsReader.ReadEasySearchWindowParams
        Dim searchItems As New List(Of EasySearchWindowParamItems)
        Dim params As New EasySearchWindowCallParams

        With params
            .DefaultResultMember = "MHanyoMUpdSeq"
            .SetSearchItems(searchItems)
        End With

        Return params
    End Function

End Class
End Namespace

' Extends the MHanyoM base entity with an overridable Mode string and supplies easy-search window
' parameters. Each call returns a new parameter object that defaults its result member to
' HanyoCode and has no search items. Mode is not read by that method.
Imports System
Imports System.Collections.Generic
Imports Norroto.Ss.Smartcat.Entity.DatabaseEntityBase
Imports ZenneNo.Forms
Imports ZenneNo.Intfs

Namespace Entity.DatabaseEntity
Public Class MHanyoMDbEntity
    Inherits MHanyoMDbEntityBase
    Implements IEasySearchWindowParamsReader

    Public Overridable Property Mode As String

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

' Base class whose subclasses turn a search entity into a print result through
' ReadPrintEntityList.
Namespace Manager
Public MustInherit Class PrintEntityManagerBase(Of searchEntity, resultEntitys)
    Public MustOverride Function ReadPrintEntityList(ByVal sEntity As searchEntity) As resultEntitys
End Class
End Namespace

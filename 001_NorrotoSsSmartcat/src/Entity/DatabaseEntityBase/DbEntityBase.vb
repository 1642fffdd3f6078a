' Empty project-level base deriving from ZenneNo.Entity.DatabaseEntityBase; the entity classes
' beside it inherit from it.
Namespace Entity.DatabaseEntityBase
Public Class DbEntityBase
    Inherits ZenneNo.Entity.DatabaseEntityBase

End Class
End Namespace

' Declares an empty class that holds no data and defines no members.
Namespace Forms

    Public Class ReadRecordInfo

    End Class

End Namespace

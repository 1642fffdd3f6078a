' Picture box control inheriting PictureBoxExBase with no added members.
Imports ZenneNo.Forms

Namespace Forms
    Public Class PictureBoxEx
        Inherits PictureBoxExBase

    End Class
End Namespace

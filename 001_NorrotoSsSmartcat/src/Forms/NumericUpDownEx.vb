' Numeric up-down control with no members of its own; it inherits NumericUpDownExBase unchanged.
Imports ZenneNo.Forms

Namespace Forms
    Public Class NumericUpDownEx
        Inherits NumericUpDownExBase

#Region "フィールド値規定..."
#End Region
#Region "プロパティ of Hide..."
#End Region ' プロパティ of Hide...
#Region "プロパティ・パラメタ検証..."
#End Region ' プロパティ・パラメタ検証...

    End Class
End Namespace

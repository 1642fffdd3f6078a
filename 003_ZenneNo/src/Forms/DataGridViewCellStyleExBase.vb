Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' DataGridView用の既定のスタイル群を定義するコンポーネント
    ''' </summary>
    ''' <remarks></remarks>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class DataGridViewCellStyleExBase

        Inherits System.Windows.Forms.DataGridViewCellStyle

    End Class

End Namespace

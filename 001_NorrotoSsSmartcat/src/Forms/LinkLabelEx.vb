' Link label adding one designer-visible string, SyoriInfo. This class only stores and returns it,
' and it starts as an empty string that matches its DefaultValue.
Imports System.ComponentModel
Namespace Forms
Public Class LinkLabelEx
    Inherits System.Windows.Forms.LinkLabel

#Region "処理の説明..."
    ''' <summary>
    ''' 処理の説明を取得または設定します。メニュー下部にこの文字列が表示されます。
    ''' </summary>
    <Browsable(True)> _
 <Category("Extend - 初期化")> _
 <Description("処理の説明を設定します。メニュー下部にこの文字列が表示されます。")> _
    <DefaultValue("")> _
    Public Property SyoriInfo() As String
        Get
            Return _syoriInfo
        End Get
        Set(ByVal value As String)
            _syoriInfo = value
        End Set
    End Property
    Private _syoriInfo As String = ""

#End Region

End Class
End Namespace

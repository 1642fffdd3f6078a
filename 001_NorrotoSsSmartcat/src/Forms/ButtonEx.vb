' Button that carries a SyoriInfo description text and writes an info log naming the button and
' its form whenever the base raises ClickBefore.
Imports System.ComponentModel
Imports Logger.LogWriterUtility

Namespace Forms
Public Class ButtonEx
    Inherits ZenneNo.Forms.ButtonExBase

#Region "処理の説明の定義"
#Region "処理の説明プロパティ"
    Private _syoriInfo As String = ""

    <Description("処理の説明を設定します。メニュー下部にこの文字列が表示されます。"),
      Category("Extend - 初期化"),
      DefaultValue(""),
      Browsable(True)>
    Public Property SyoriInfo() As String
        Get
            Return _syoriInfo
        End Get
        Set(ByVal value As String)
            _syoriInfo = value
        End Set
    End Property
#End Region
#End Region

    ' ログを記録する
    Private Sub ButtonEx_ClickBefore(ByVal sender As Object, ByVal e As ZenneNo.Forms.ButtonClickBeforeEventArgs) Handles MyBase.ClickBefore
        ' Requires the button to sit on a form: FindForm returns Nothing otherwise, and f.Text
        ' would throw.
        Dim f As System.Windows.Forms.Form = Me.FindForm
        Dim detail As Hashtable
        detail = LogAdd("画面名", f.Text, Nothing)
        detail = LogAdd("画面ID", f.Name, detail)
        LogInfo(Me.Text & "ボタン(" & Me.Name & ")が押下されました。", detail)
    End Sub

End Class
End Namespace

' Folder picker control that, on construction, points the base class's folder-path save directory
' at the application's user-setting folder; it adds nothing else.
Imports System.Windows.Forms
Imports ZenneNo.Forms
Namespace Forms
    ''' <summary>
    ''' FolderBrowserDialogを使用してフォルダパスを取得するコントロール
    ''' </summary>
    <ToolboxBitmap(GetType(FolderBrowserDialog))>
    Public Class FolderBrowserDialogEx
        Inherits FolderBrowserDialogExBase
#Region "包括処理・関数..."
        Public Sub New()
            MyBase.New()
            Me.FolderPathSaveDir = "\GaldenexSystem\SmartCat2\UserSetting"
        End Sub

#End Region

    End Class
End Namespace

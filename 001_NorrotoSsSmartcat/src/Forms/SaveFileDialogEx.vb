' File-save picker control that sets the base class's file-path save directory to the user-setting
' folder on construction. The override only forwards to the base to carry designer attributes, and
' its DefaultValue equals the constructor's value.
Imports System.ComponentModel
Imports ZenneNo.Forms

Namespace Forms
    Public Class SaveFileDialogEx
        Inherits SaveFileDialogExBase
#Region "包括処理・関数..."
        Public Sub New()
            MyBase.New()
            Me.FilePathSaveDir = "\GaldenexSystem\SmartCat2\UserSetting"
        End Sub

        <Category("Extend - 保存設定")>
        <Browsable(True)>
        <DefaultValue("\GaldenexSystem\SmartCat2\UserSetting")>
        <Description("ファイルパスの保存先フォルダのパス(ファイル名含まず)を設定します。相対パスでの設定も可能です。Ex.[ .\Sample ]と指定するとカレント直下のSampleフォルダが保存先となります。")>
        Public Overrides Property FilePathSaveDir As String
            Get
                Return MyBase.FilePathSaveDir
            End Get
            Set(value As String)
                MyBase.FilePathSaveDir = value
            End Set
        End Property
#End Region

    End Class
End Namespace

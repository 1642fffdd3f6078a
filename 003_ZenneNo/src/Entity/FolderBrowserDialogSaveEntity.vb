Namespace Entity

    ''' <summary>
    ''' フォルダ選択ダイアログで選択したフォルダパスの保存用エンティティ(XMLシリアライズ用)
    ''' </summary>
    Public Class FolderBrowserDialogSaveEntity

        ''' <summary>フォルダパス</summary>
        Public Property FolderPath As String

    End Class

End Namespace

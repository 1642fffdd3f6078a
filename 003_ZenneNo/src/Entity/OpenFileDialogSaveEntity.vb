Namespace Entity

    ''' <summary>
    ''' ファイルダイアログで選択したファイルパスの保存用エンティティ(XMLシリアライズ用)
    ''' </summary>
    Public Class OpenFileDialogSaveEntity

        ''' <summary>ファイルパス</summary>
        Public Property FilePath As String

    End Class

End Namespace

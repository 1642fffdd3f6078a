Namespace Utility

    ''' <summary>
    ''' アプリケーションの情報を取得するプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedApplication

        ''' <summary>実行中のプログラム(エントリアセンブリ)のバージョンを返します。</summary>
        Public Shared Function GetVersionForAssembly() As String
            Return System.Reflection.Assembly.GetEntryAssembly().GetName().Version.ToString()
        End Function

        ''' <summary>ApplicationDataフォルダ(末尾の区切り文字なし)を返します。</summary>
        Public Shared Function GetSpFolderApplicationData() As String
            ' This is the roaming per-user folder; join it with Path.Combine, since no separator
            ' ends it.
            Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        End Function

        ''' <summary>LocalApplicationDataフォルダ(末尾の区切り文字なし)を返します。</summary>
        Public Shared Function GetSpFolderLocalApplicationData() As String
            ' The non-roaming counterpart of the method above.
            Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        End Function

    End Class

End Namespace

''' <summary>
''' 標準のエラーリストに登録されたエラーを一覧表示する画面です（閉じるボタン・Esc・Enterで閉じます）
''' </summary>
Public Class MyErrorView

    ''' <summary>表示するエラーの一覧</summary>
    Public WriteOnly Property ErrorDataSource() As List(Of Forms.FormErrorInfo)
        Set(ByVal value As List(Of Forms.FormErrorInfo))
            ' Setting the source replaces any earlier list; the property is write-only, so the
            ' list cannot be read back here.
            lstError.DataSource = value
        End Set
    End Property

End Class

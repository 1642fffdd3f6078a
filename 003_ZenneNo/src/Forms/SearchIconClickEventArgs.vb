Namespace Forms
''' <summary>
''' SearchIconClick イベントのデータ
''' </summary>
Public Class SearchIconClickEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Holds the caller's list as it was passed; only its Count is read here.
    ''' </summary>
    Private _searchLinkControls As List(Of String)

    ''' <param name="searchLinkControls">検索アイコンに連動するコントロール名の一覧</param>
    Public Sub New(ByVal searchLinkControls As List(Of String))
        _searchLinkControls = searchLinkControls
    End Sub

    ''' <summary>検索アイコンに複数のコントロールが連動しているか</summary>
    Public ReadOnly Property isManySearchControl() As Boolean
        Get
            ' True only for two or more names; one name or an empty list gives False, and a
            ' Nothing list throws when this is read.
            Return _searchLinkControls.Count > 1
        End Get
    End Property
End Class
End Namespace

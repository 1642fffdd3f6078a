' Shared application state. It holds three database managers and an exception handler as settable
' properties, and Dispose releases whichever managers are set. Subclasses supply the app-data root
' and the user setting path. The control-value file path is built from that root.
Imports ZenneNo.Errors
Imports ZenneNo.DataAccess


Namespace MyApplication
''' <summary>各種PC系アプリケーション共通情報</summary>
Public MustInherit Class SharedInformationBase
    Implements IDisposable
    ''' <summary>pas_serverからのバックアップデータベースファイル　(Bakフォルダ内)</summary>
    Private _myDatabase As AbstractDataBaseManager = Nothing
    ''' <summary>pas_serverからのアップデータベースファイル　(Updfrom/toフォルダ内)</summary>
    Private _myDatabaseSecond As AbstractDataBaseManager = Nothing
    ''' <summary>読み込み用データベースファイル　(Bakフォルダ内)</summary>
    Private _myDatabaseThird As AbstractDataBaseManager = Nothing


    ''' <summary>
    ''' The handler is only stored here; Dispose does not release it.
    ''' </summary>
    Private _myExHandler As ExceptionHandler = Nothing

    ''' <summary>
    ''' The setter does not dispose a manager it replaces, so the old one stays the caller's to
    ''' release.
    ''' </summary>
    Public Property MyDatabase() As AbstractDataBaseManager
        Get
            Return Me._myDatabase
        End Get
        Set(ByVal value As AbstractDataBaseManager)
            Me._myDatabase = value
        End Set
    End Property
    Public Property MyDatabaseSecond() As AbstractDataBaseManager
        Get
            Return Me._myDatabaseSecond
        End Get
        Set(ByVal value As AbstractDataBaseManager)
            Me._myDatabaseSecond = value
        End Set
    End Property
    Public Property MyDatabaseThird() As AbstractDataBaseManager
        Get
            Return Me._myDatabaseThird
        End Get
        Set(ByVal value As AbstractDataBaseManager)
            Me._myDatabaseThird = value
        End Set
    End Property
    Public Property MyExHandler() As ExceptionHandler
        Get
            Return Me._myExHandler
        End Get
        Set(ByVal value As ExceptionHandler)
            Me._myExHandler = value
        End Set
    End Property
    ''' <summary>
    ''' Each manager is disposed only if set, so unset slots are skipped without error.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Me._myDatabase IsNot Nothing Then Me._myDatabase.Dispose()
        If Me._myDatabaseSecond IsNot Nothing Then Me._myDatabaseSecond.Dispose()
        If Me._myDatabaseThird IsNot Nothing Then Me._myDatabaseThird.Dispose()
    End Sub
    ''' <summary>
    ''' コントロール管理用のファイルパスです
    ''' </summary>
    Public ReadOnly Property ControlValueManagementPath() As String
        Get
            ' TrimEnd avoids a doubled separator, so a root of "C:\App\" or "C:\App" both give
            ' "C:\App\ZenneNoControlValues.xml".
            Return Me.GetAppDataRoot.TrimEnd("\"c) & "\ZenneNoControlValues.xml"
        End Get
    End Property
    ''' <summary>
    ''' AppData参照用のローカルパスを返します
    ''' </summary>
    Public MustOverride Function GetAppDataRoot() As String
    ''' <summary>
    ''' 利用者設定用スナップショットのパスを指定します
    ''' AppDataRootを利用する必要はありません。
    ''' </summary>
    Public MustOverride Function GetUserSettingPath() As String
End Class
End Namespace

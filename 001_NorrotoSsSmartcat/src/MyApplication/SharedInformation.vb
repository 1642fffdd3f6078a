' Keeps one set of application settings: the database type and connection values, the PostgreSQL
' and Oracle managers, the exception handler and the folders used for work files. The setters for
' the managers and the handler also copy each value into the matching base-class property, so code
' that only knows the base type sees the same objects. The constructor reads the executable path
' once to set the Sp and Ex mode flags, and GetAppDataRoot2 later uses the Ex flag to choose a
' folder. Every work path starts from GetAppDataRoot, which a non-empty PathUserSetting replaces
' entirely.
Imports System.Windows.Forms
Imports ZenneNo.Definition
Imports ZenneNo.Errors
Imports ZenneNo.Utility
Imports ZenneNo.Utility.Comm
Imports Norroto.Ss.Smartcat.DataAccess
Imports Norroto.Ss.Smartcat.Errors
Imports Norroto.Ss.Smartcat.Errors.ExceptionHandlerEx

Namespace MyApplication
    '/// <summary>
    '/// 共通情報クラス
    '/// </summary>
    Public Class SharedInformation
        Inherits ZenneNo.MyApplication.SharedInformationBase
        '==========================================================================================
        ' Attribute
        '==========================================================================================
#Region "Attribute"
        '---------------------------------------------
        ' DB情報
        '--------------------------------------------
        Private _dbType As String

        ''' <summary>
        ''' Each setter also pushes its manager or handler into the base class; these fields read as
        ''' Nothing until the setter runs.
        ''' </summary>
        Private _myPostgres As MyPostgresManager = Nothing
        Private _myOracle As MyOracleManager = Nothing
        Private _myExHandler As ExceptionHandlerEx = Nothing
        ''' <summary>
        ''' Empty means no override; GetAppDataRoot and GetAppDataRoot2 then build the default
        ''' folder under local application data.
        ''' </summary>
        Private _pathUserSetting As String = ""

        ''' <summary>
        ''' Folder constants start with a backslash so they can be appended directly to a root path
        ''' that has no trailing separator.
        ''' </summary>
        Public Const APP_DATA_COMPANY As String = "\GaldenexSystem"
        Public Const APP_DATA_SYSTEM1 As String = "\SlipPrintSystem"
        Public Const APP_DATA_SYSTEM2 As String = "\SmartCat2"
        Public Const APP_DATA_SYSTEM_EX As String = "\ExSPS"
        Public Const APP_DATA_USER_SETTING As String = "\UserSetting"
        ''' <summary>
        ''' Spells out, in one string, APP_DATA_COMPANY, APP_DATA_SYSTEM2 and APP_DATA_USER_SETTING
        ''' joined together.
        ''' </summary>
        Public Const USER_SETTING_DIR As String = "\GaldenexSystem\SmartCat2\UserSetting"
        Public Const APP_CSV_WORK_DIR As String = "\CsvWork"
        ''' <summary>
        ''' A file name with no leading backslash, unlike the folder constants;
        ''' GetCsvImpWorkFilePath adds the separator itself.
        ''' </summary>
        Public Const APP_CSV_WORK_FILE As String = "Import_CsvWork.csv"
        Public Const BARCODE_IMAGE_WORK_DIR As String = "\BarCodeImage"
        Public Const MASTERPACK_WORK_DIR As String = "\MasterPack"
        ''' <summary>
        ''' GetAppConfigFilePath looks for this file next to the executable, not under the AppData
        ''' root.
        ''' </summary>
        Public Const APP_CONFIG_FILE As String = "SmartCat.Config.xml"

        Private _dbUserName As String = ""
        Private _dbPassWord As String = ""
        Private _dbName As String = ""
        Private _dbUserName_Nomal As String = ""
        Private _dbAddress As String = ""
        Private _dbPort As String = ""
        Private _applicationFolderPath As String = ""
#End Region
        '==========================================================================================
        ' Constructor
        '==========================================================================================
        Public Sub New()
            ' A case-insensitive suffix test on the full executable path, so C:\App\ToolSp.exe
            ' sets IsSpMode. A path can end with only one of sp.exe and ex.exe, so at most one
            ' flag is true.
            If Application.ExecutablePath.ToLower().EndsWith("sp.exe") Then
                _isSpMode = True
            Else
                _isSpMode = False
            End If
            ' Both flags are set only here and have no setters, so they stay fixed for the life of
            ' the object.
            If Application.ExecutablePath.ToLower().EndsWith("ex.exe") Then
                _isExSps = True
            Else
                _isExSps = False
            End If
        End Sub
        '==========================================================================================
        ' Property
        '==========================================================================================
#Region "DB情報"

        ''' <summary>
        ''' The setter stores any string unchecked; only "1" and "2" are recognised by IsPostgres
        ''' and IsOracle.
        ''' </summary>
        Public Property DbType() As String
            Get
                Return Me._dbType
            End Get
            Set(ByVal Value As String)
                Me._dbType = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting this also replaces the base-class MyDatabase, and the one-argument
        ''' PgEntityManagerPub constructor reads it, so assign it before creating such managers.
        ''' </summary>
        Public Property MyPostgres() As MyPostgresManager
            Get
                Return Me._myPostgres
            End Get
            Set(ByVal Value As MyPostgresManager)
                Me._myPostgres = Value
                ' Mirrors the manager into the base-class MyDatabase, so code working through
                ' SharedInformationBase uses the same PostgreSQL object.
                MyBase.MyDatabase = Value
            End Set
        End Property

        Public Property MyOracle() As MyOracleManager
            Get
                Return Me._myOracle
            End Get
            Set(ByVal Value As MyOracleManager)
                Me._myOracle = Value
                ' The Oracle manager is mirrored into the base class as its second database.
                MyBase.MyDatabaseSecond = Value
            End Set
        End Property
#End Region

#Region "例外ハンドラ"
        '---------------------------------------------
        ' 例外ハンドラ
        '--------------------------------------------
        Public Property MyExHandler() As ExceptionHandlerEx
            Get
                Return Me._myExHandler
            End Get
            Set(ByVal Value As ExceptionHandlerEx)
                Me._myExHandler = Value
                ' Keeps the base-class handler in step with this typed one.
                MyBase.MyExHandler = Value
            End Set
        End Property
#End Region '例外ハンドラExHandler
#Region "設定フォルダーパス"
        Public Property PathUserSetting() As String
            Get
                Return Me._pathUserSetting
            End Get
            Set(ByVal Value As String)
                ' A trailing backslash is trimmed so that appended constants never double it, e.g.
                ' D:\Settings\ becomes D:\Settings. Value must not be Nothing, because TrimEnd is
                ' called on it.
                Me._pathUserSetting = Value.TrimEnd("\"c)
            End Set
        End Property
        '-------------------------------------------------------------------------------------
        'AppData作業用ルートディレクトリ
        '-------------------------------------------------------------------------------------
        Public Overrides Function GetAppDataRoot() As String
            ' A non-empty PathUserSetting replaces the whole default root, so the CSV, barcode,
            ' master-pack and user-setting folders all move under it.
            If String.IsNullOrEmpty(PathUserSetting) Then
                Return SharedApplication.GetSpFolderLocalApplicationData() & APP_DATA_COMPANY & APP_DATA_SYSTEM2
            Else
                Return PathUserSetting
            End If

        End Function
        Public Function GetAppDataRoot1() As String
            ' Always the APP_DATA_SYSTEM1 folder under local application data; neither
            ' PathUserSetting nor the Ex flag plays a part.
            Return SharedApplication.GetSpFolderLocalApplicationData() & APP_DATA_COMPANY & APP_DATA_SYSTEM1
        End Function
        Public Function GetAppDataRoot2() As String
            ' Same as GetAppDataRoot, except that with no override the Ex executable gets
            ' APP_DATA_SYSTEM_EX instead of APP_DATA_SYSTEM2.
            If String.IsNullOrEmpty(PathUserSetting) Then
                If IsExSps Then
                    Return SharedApplication.GetSpFolderLocalApplicationData() & APP_DATA_COMPANY & APP_DATA_SYSTEM_EX
                Else
                    Return SharedApplication.GetSpFolderLocalApplicationData() & APP_DATA_COMPANY & APP_DATA_SYSTEM2
                End If
            Else
                Return PathUserSetting
            End If
        End Function
        '-------------------------------------------------------------------------------------
        'ユーザー設定ディレクトリ
        '-------------------------------------------------------------------------------------
        Public Overrides Function GetUserSettingPath() As String
            ' Follows the PathUserSetting override, so with an override of D:\Settings this gives
            ' D:\Settings\UserSetting.
            Return GetAppDataRoot() & APP_DATA_USER_SETTING
        End Function

        Public Overridable Function GetAppConfigFilePath() As String
            ' AppDomain BaseDirectory normally ends with a directory separator, so the file name
            ' is appended without one.
            Return System.AppDomain.CurrentDomain.BaseDirectory & APP_CONFIG_FILE
        End Function
#End Region
#Region "データベースユーザー"
        '-------------------------------------------------------------------------------------
        ' DB User
        '-------------------------------------------------------------------------------------
        Public Property DbUserName() As String
            Get
                Return Me._dbUserName
            End Get
            Set(ByVal Value As String)
                Me._dbUserName = Value
            End Set
        End Property
        '-------------------------------------------------------------------------------------
        ' DB Pass
        '-------------------------------------------------------------------------------------
        Public Property DbPassWord() As String
            Get
                Return Me._dbPassWord
            End Get
            Set(ByVal Value As String)
                Me._dbPassWord = Value
            End Set
        End Property
        '-------------------------------------------------------------------------------------
        ' DB Name
        '-------------------------------------------------------------------------------------
        Public Property DbName() As String
            Get
                Return Me._dbName
            End Get
            Set(ByVal Value As String)
                Me._dbName = Value
            End Set
        End Property
        '-------------------------------------------------------------------------------------
        ' DB User
        '-------------------------------------------------------------------------------------
        Public Property DbUserName_Nomal() As String
            Get
                Return Me._dbUserName_Nomal
            End Get
            Set(ByVal Value As String)
                Me._dbUserName_Nomal = Value
            End Set
        End Property
        '-------------------------------------------------------------------------------------
        ' DB Address
        '-------------------------------------------------------------------------------------
        Public Property DbAddress() As String
            Get
                Return Me._dbAddress
            End Get
            Set(ByVal Value As String)
                Me._dbAddress = Value
            End Set
        End Property
        '-------------------------------------------------------------------------------------
        ' DB Port
        '-------------------------------------------------------------------------------------
        Public Property DbPort() As String
            Get
                Return Me._dbPort
            End Get
            Set(ByVal Value As String)
                Me._dbPort = Value
            End Set
        End Property
#End Region
#Region "アプリケーションフォルダー"
        '-------------------------------------------------------------------------------------
        ' Application Folder Path
        '-------------------------------------------------------------------------------------
        Public Property ApplicationFolderPath() As String
            Get
                Return Me._applicationFolderPath
            End Get
            Set(ByVal Value As String)
                Me._applicationFolderPath = Value
            End Set
        End Property

#End Region
#Region "Shared Methods"
        '-------------------------------------------------------------------------------------
        ' CSV作業中ファイル取得
        '-------------------------------------------------------------------------------------
        Public Function GetCsvImpWorkFilePath() As String
            ' With a root R this gives R\CsvWork\Import_CsvWork.csv.
            Return GetAppDataRoot() & APP_CSV_WORK_DIR & "\" & APP_CSV_WORK_FILE
        End Function
        '-------------------------------------------------------------------------------------
        ' Barcode作業中ディレクトリ取得
        '-------------------------------------------------------------------------------------
        Public Function GetBarcodeImageWorkDirPath() As String
            ' Ends with a backslash so callers can append a file name directly; the master-pack
            ' path does the same.
            Return GetAppDataRoot() & BARCODE_IMAGE_WORK_DIR & "\"
        End Function

        '-------------------------------------------------------------------------------------
        ' MasterPack作業中ディレクトリ取得
        '-------------------------------------------------------------------------------------
        Public Function GetMasterPackWorkDirPath() As String
            Return GetAppDataRoot() & MASTERPACK_WORK_DIR & "\"
        End Function

        '-------------------------------------------------------------------------------------
        ' Get Postgres Flag
        '-------------------------------------------------------------------------------------
        Public ReadOnly Property IsPostgres() As Boolean
            Get
                ' _dbType "1" means PostgreSQL and "2" means Oracle; any other value, including
                ' Nothing when unset, makes both IsPostgres and IsOracle false.
                Return Me._dbType = "1"
            End Get
        End Property

        '-------------------------------------------------------------------------------------
        ' Get Oracle Flag
        '-------------------------------------------------------------------------------------
        Public ReadOnly Property IsOracle() As Boolean
            Get
                Return Me._dbType = "2"
            End Get
        End Property

        '-------------------------------------------------------------------------------------
        ' Get Sp.exeだったらtrue
        '-------------------------------------------------------------------------------------
        Private _isSpMode As Boolean = False
        ''' <summary>
        ''' Reads the flag the constructor set from the executable name.
        ''' </summary>
        Public ReadOnly Property IsSpMode() As Boolean
            Get
                Return _isSpMode
            End Get
        End Property

        '-------------------------------------------------------------------------------------
        ' Get Ex.exeだったらtrue
        '-------------------------------------------------------------------------------------
        Private _isExSps As Boolean = False
        Public ReadOnly Property IsExSps() As Boolean
            Get
                Return _isExSps
            End Get
        End Property

#End Region  'Shared Methods
    End Class 'SharedInformation
End Namespace 'Norroto.Ss.Smartcat.MyApplication

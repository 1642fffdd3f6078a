' Carries application settings as strings: auto-login, a shipping-base code and password, and At-
' and Sk-prefixed import, export, trigger, retention, warning and logging options. Almost every
' property is a plain store with no parsing, so numeric settings such as the timer interval or
' retention days stay text and are converted wherever they are read. The exception is
' SyukaKyotenPasswd. Its setter runs the value through TripleDes.DecryptString and keeps the
' result, so the getter returns decrypted text rather than the value that was set. Empty input or
' a failed decryption leaves an empty password.
Imports Norroto.Ss.Smartcat.Utility

Namespace Entity
Public Class WkEntityConfigFile

#Region " クラス変数の定義 "
    ' ユーザー
    Private _autoLogin As String
    Private _syukaKyotenCode As String
    ''' <summary>
    ''' Holds the decrypted password, not the text passed to the setter; "" stands for both no
    ''' password and a failed decryption.
    ''' </summary>
    Private _syukaKyotenPasswd As String

    ''' <summary>
    ''' The At-prefixed folder, pattern and trigger settings below are raw text; nothing here checks
    ''' that a path exists or that an extension has a leading dot.
    ''' </summary>
    Private _atImport As String
    Private _atPrint As String
    ''' <summary>
    ''' Seconds according to the property doc, but kept as a string; "30", "" or "abc" are all
    ''' accepted unchanged and must be converted by the reader.
    ''' </summary>
    Private _atTimerInterval As String
    Private _atImpDir As String
    Private _atImpWorkDir As String
    Private _atBkDir As String
    Private _atErrDir As String
    Private _atImpPat As String
    Private _atFileForm As String
    Private _atTriggerName As String
    Private _atTriggerExt As String
    Private _atTargetExt As String

    '運賃関連
    Private _atUnchinSksCode As String
    ''' <summary>
    ''' Stored independently of _atUnchinSksCode; no rule here ties the two together or requires one
    ''' when the other is set.
    ''' </summary>
    Private _atUnchinSksCodeEda As String
    Private _atUnchinKanriBango As String

    'データ更新
    Private _atFileChk As String
    Private _atErrOut As String
    ''' <summary>
    ''' A number of days according to the property doc, again held as text.
    ''' </summary>
    Private _atDltDate As String

    ' 【A-Track】取込件数が多い場合に警告する
    Private _atWarningImp As String

    ' 【A-Track】取込単位（定期便で追加）
    Private _atImpUnit As String

    '【A-Track】取込履歴を参照する期間（週間）
    Private _impHisDate As String

    '【A-Track】Log書出フラグ
    Private _atWritelogFlg As String

    ' 【A-Track】「ユーザー設定.xml」の出力パス（定期便で追加）
    Private _pathUserSetting As String

    ' 【A-Track】エクスポートの出力先（標準フォルダ）（定期便で追加）
    Private _atExportFolder As String

    ' 【Smooth-Cat】エクスポートの出力先（標準フォルダ）（定期便で追加）
    Private _skExportFolder As String
#End Region

#Region " プロパティの定義 "
#Region "  ユーザー"
    ''' <summary>
    ''' 自動ログインフラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AutoLogin() As String
        Get
            ' The flag is text, so which strings count as switched on is decided by the code that
            ' reads it.
            Return _autoLogin
        End Get
        Set(ByVal value As String)
            _autoLogin = value
        End Set
    End Property

    ''' <summary>
    ''' 出荷拠点コード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SyukaKyotenCode() As String
        Get
            Return _syukaKyotenCode
        End Get
        Set(ByVal value As String)
            _syukaKyotenCode = value
        End Set
    End Property

    ''' <summary>
    ''' 出荷拠点パスワード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SyukaKyotenPasswd() As String
        Get
            ' Returns the decrypted text kept by the setter; writing this value back through the
            ' setter would run it through DecryptString again rather than store it as it is.
            Return _syukaKyotenPasswd
        End Get
        Set(ByVal value As String)

            ' VB string comparison treats Nothing as equal to "", so a null value also falls
            ' through to the Else branch and stores "".
            If value <> "" Then
                ' Any exception from decryption is caught below and turned into an empty password,
                ' so this setter itself doesn't throw for a bad value.
                Try
                    ' 複合化
                    _syukaKyotenPasswd = TripleDes.DecryptString(value, Nothing, Nothing)
                Catch ex As Exception
                    ' 複合化失敗なら空にする
                    _syukaKyotenPasswd = ""
                End Try
            Else
                ' Empty input clears any previously decrypted password instead of keeping it.
                _syukaKyotenPasswd = ""
            End If
        End Set
    End Property
#End Region
    ''' <summary>
    ''' 【A-Track】取込フォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtImport() As String
        Get
            Return _atImport
        End Get
        Set(ByVal value As String)
            ' Each At setter stores its text verbatim with no trimming, so trailing separators or
            ' spaces in a folder path reach the readers unchanged.
            _atImport = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】PDF出力先
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtPrint() As String
        Get
            Return _atPrint
        End Get
        Set(ByVal value As String)
            _atPrint = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】処理周期（秒）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtTimerInterval() As String
        Get
            Return _atTimerInterval
        End Get
        Set(ByVal value As String)
            ' No range check: "0" or a negative string is accepted here.
            _atTimerInterval = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】取込対象フォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtImpDir() As String
        Get
            Return _atImpDir
        End Get
        Set(ByVal value As String)
            _atImpDir = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】取込作業フォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtImpWorkDir() As String
        Get
            Return _atImpWorkDir
        End Get
        Set(ByVal value As String)
            ' AtImpDir, AtImpWorkDir, AtBkDir and AtErrDir are independent strings; nothing here
            ' stops two of them naming the same folder.
            _atImpWorkDir = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】取込バックアップフォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtBkDir() As String
        Get
            Return _atBkDir
        End Get
        Set(ByVal value As String)
            _atBkDir = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】取込エラーフォルダ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtErrDir() As String
        Get
            Return _atErrDir
        End Get
        Set(ByVal value As String)
            _atErrDir = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】取込対象ファイルパターン
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtImpPat() As String
        Get
            Return _atImpPat
        End Get
        Set(ByVal value As String)
            ' The pattern text is stored as given; how any wildcards in it are matched is left to
            ' the reader.
            _atImpPat = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】取込対象ファイル形式
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtFileForm() As String
        Get
            Return _atFileForm
        End Get
        Set(ByVal value As String)
            _atFileForm = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】起動トリガーファイル名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtTriggerName() As String
        Get
            Return _atTriggerName
        End Get
        Set(ByVal value As String)
            ' The trigger name and extension are kept separately, and no combined file name is
            ' built here.
            _atTriggerName = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】起動トリガー拡張子
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtTriggerExt() As String
        Get
            Return _atTriggerExt
        End Get
        Set(ByVal value As String)
            _atTriggerExt = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】取込対象拡張子
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtTargetExt() As String
        Get
            Return _atTargetExt
        End Get
        Set(ByVal value As String)
            _atTargetExt = value
        End Set
    End Property

    ''' <summary>
    ''' Paired with AtUnchinSksCodeEda below; both are free text with no format check.
    ''' </summary>
    Public Property AtUnchinSksCode() As String
        Get
            Return _atUnchinSksCode
        End Get
        Set(ByVal value As String)
            _atUnchinSksCode = value
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from AtUnchinSksCode; setting one never changes the other.
    ''' </summary>
    Public Property AtUnchinSksCodeEda() As String
        Get
            Return _atUnchinSksCodeEda
        End Get
        Set(ByVal value As String)
            _atUnchinSksCodeEda = value
        End Set
    End Property
    ' 【A-Track】運賃管理番号
    Public Property AtUnchinKanriBango() As String
        Get
            Return _atUnchinKanriBango
        End Get
        Set(ByVal value As String)
            _atUnchinKanriBango = value
        End Set
    End Property
    
    ''' <summary>
    ''' 【A-Track】ファイルチェック区分
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtFileChk() As String
        Get
            Return _atFileChk
        End Get
        Set(ByVal value As String)
            ' Kept as text, so the values that count as valid are defined by the code that reads
            ' it.
            _atFileChk = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】エラー行出力フラグ(不要だが)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtErrOut() As String
        Get
            Return _atErrOut
        End Get
        Set(ByVal value As String)
            _atErrOut = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】削除対象日付（日）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtDltDate() As String
        Get
            Return _atDltDate
        End Get
        Set(ByVal value As String)
            ' Days as text; "" is stored like any other value, with no default applied here.
            _atDltDate = value
        End Set
    End Property


    ''' <summary>
    ''' 【A-Track】取込件数が多い場合に警告する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtWarningImp() As String
        Get
            Return _atWarningImp
        End Get
        Set(ByVal value As String)
            ' Text as well; no threshold or default value is set here.
            _atWarningImp = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】取込単位（定期便で追加）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtImpUnit() As String
        Get
            Return _atImpUnit
        End Get
        Set(ByVal value As String)
            _atImpUnit = value
        End Set
    End Property
    ''' <summary>
    ''' 【A-Track】取込履歴を参照する期間（週間）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ImpHisDate() As String
        Get
            Return _impHisDate
        End Get
        Set(ByVal value As String)
            ' Weeks according to the doc, with no conversion done here, so "2" stays the string
            ' "2".
            _impHisDate = value
        End Set
    End Property
    ''' <summary>
    ''' 【A-Track】ログ書出フラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AtWritelogFlg() As String
        Get
            Return _atWritelogFlg
        End Get
        Set(ByVal value As String)
            ' A text flag like AutoLogin; its meaning is decided by the reader.
            _atWritelogFlg = value
        End Set
    End Property
    
    ''' <summary>
    ''' 【A-Track】「ユーザー設定.xml」の出力パス（定期便で追加）
    ''' </summary>
    ''' <value>パス</value>
    ''' <returns>パス</returns>
    ''' <remarks></remarks>
    Public Property PathUserSetting() As String
        Get
            Return _pathUserSetting
        End Get
        Set(ByVal value As String)
            ' Stored as given; nothing here creates the folder or checks that the path can be
            ' written.
            _pathUserSetting = value
        End Set
    End Property

    ''' <summary>
    ''' 【A-Track】エクスポートの出力先（標準フォルダ）（定期便で追加）
    ''' </summary>
    ''' <value>パス</value>
    ''' <returns>パス</returns>
    ''' <remarks></remarks>
    Public Property AtExportFolder() As String
        Get
            Return _atExportFolder
        End Get
        Set(ByVal value As String)
            ' Independent of SkExportFolder; the two export targets may differ or coincide.
            _atExportFolder = value
        End Set
    End Property

    ''' <summary>
    ''' 【Smooth-Cat】エクスポートの出力先（標準フォルダ）（定期便で追加）
    ''' </summary>
    ''' <value>パス</value>
    ''' <returns>パス</returns>
    ''' <remarks></remarks>
    Public Property SkExportFolder() As String
        Get
            Return _skExportFolder
        End Get
        Set(ByVal value As String)
            ' Free text like AtExportFolder, with no path check.
            _skExportFolder = value
        End Set
    End Property
#End Region
End Class
End Namespace

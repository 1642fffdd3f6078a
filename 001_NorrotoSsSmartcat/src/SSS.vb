' Runs one update pass on a service-level master table and then sends the support desk a
' diagnostic archive. On Execute, the form checks its input and connects to PostgreSQL, falling
' back to Oracle. It asks the user to confirm if the program seems unused, then runs the
' before-update checks and writes the before-update history. Next it loads header and detail rows
' from the chosen pattern XML (validated against an XSD), runs the update SQL, the after-update
' checks and the after-update history. Finally it collects environment and table data into an
' archive and either mails it or opens the mail client. SharedInfo carries the connection settings
' and managers between the steps, and any failed step logs a message and closes the form.
Imports System.Text
Imports System.Net.Mail
Imports System.IO
Imports System.Xml
Imports Norroto.Ss.Smartcat.Utility

''' <summary>
''' Handles its own Load and FormClosed events, so it is used as a form; the database managers it
''' holds live from a successful ConnectDatabase until FormClosed closes them.
''' </summary>
Public Class SSS

    Private Const RESULT_OK As String = "OK"

    '-----------------------
    'サポートセンター
    '-----------------------
    Private Const SUPPORT_TEL As String = "0120-000-000"

    ''' <summary>
    ''' Used twice: to read pattern XML files from disk and to turn the text back into bytes for
    ''' parsing in ConvXmlToDs, so pattern files are expected in Shift_JIS.
    ''' </summary>
    Dim myEnc As Encoding = Encoding.GetEncoding("Shift_JIS")

    '-----------------------
    'スキーマファイル名
    '-----------------------
    Private Const FILENAME_HANYO_MST_XSD As String = "HanyoMst.xsd"

    '-----------------------------------------------------------
    'スキーマファイル(XSD)パス
    '-----------------------------------------------------------
    Dim myHanyoMstXsd As String = My.Application.Info.DirectoryPath & "\Xsd\" & FILENAME_HANYO_MST_XSD

    '--------------------
    'テーブル名
    '--------------------
    Dim myTable() As String = _
        New String() {"SERVICE_LEVEL"}

    ' パターン用フォルダ名
    Dim XML_FOLDER_NAME As String = "PATTERN"

    'メール制御ファイル
    Dim NO_MAIL_DEBUG As String = "\NoMail.txt"

    'コンパクトコレクト(A4縦)削除制御ファイル
    Dim NO_DELETE_COMPACT_KORE_A4TATE As String = "\NoDeleteComKoreA4Tate.txt"

    ''' <summary>
    ''' Set only when ConnectDatabase opens PostgreSQL and is also published as
    ''' SharedInfo.MyPostgres; it is reset to Nothing when that attempt fails and closed in
    ''' FormClosed.
    ''' </summary>
    Private _pgMgr As Norroto.Ss.Smartcat.DataAccess.MyPostgresManager

    ''' <summary>
    ''' Tried only after the PostgreSQL attempt fails; it is published as SharedInfo.MyOracle and
    ''' closed in FormClosed.
    ''' </summary>
    Private _oraMgr As Norroto.Ss.Smartcat.DataAccess.MyOracleManager

    ''' <summary>システム現在時刻文字列</summary>
   Private _SysDate As String = Now.ToString("yyyyMMddHHmmss")

   ''' <summary>
   ''' Set by ExecKanriBat to a yyyyMMddHHmmss stamp, an underscore and the company name, and read
   ''' by GetMailBody, so the mail body must be built after the archive step to name the right file.
   ''' </summary>
   Private _KekkaFileName As String = ""

    'メール送信設定
    Private Const SMTP_HOST As String = "smtp.mail.example"
    ''' <summary>
    ''' The sender and recipient constants feed the MailMessage in SendMail; the recipient address
    ''' is also the target of the mailto link in StartMailer.
    ''' </summary>
    Private Const FROM_MAIL_ADDRESS As String = "sender@mail.example"
    Private Const FROM_MAIL_NAME As String = "test"
    Private Const TO_MAIL_ADDRESS As String = "support@mail.example"
    Private Const TO_MAIL_NAME As String = "test"

    ''' <summary>
    ''' Builds the text for a failure dialog: when context is given it comes first, followed by a
    ''' blank line and then the fixed support text. Nothing skips the context part, but an empty
    ''' string still adds the two line breaks.
    ''' </summary>
    Private Function FatalErrorMessage(Optional ByVal ins As String = Nothing) As String
        Dim sb As New StringBuilder
        If Not ins Is Nothing Then
            sb.AppendLine(ins)
            sb.AppendLine()
        End If

        sb.AppendLine("エラーが発生しました。")
        sb.AppendLine("お手数ですがサポートデスク(0120-000-000)までお問い合わせください。")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Same layout as FatalErrorMessage with different fixed text; btnExec1_Click uses it when the
    ''' user stops at the last-use question instead of after an error.
    ''' </summary>
    Private Function CancelMessage(Optional ByVal ins As String = Nothing) As String
        Dim sb As New StringBuilder
        If Not ins Is Nothing Then
            sb.AppendLine(ins)
            sb.AppendLine()
        End If

        sb.AppendLine("サポートデスクにてスマートCatを確認させてください。")
        sb.AppendLine("お手数ですがサポートデスク(0120-000-000)までご連絡ください。")

        Return sb.ToString
    End Function

    ''' <summary>
    '''  作業用フォルダパスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function WorkDirectoryKanriBat() As String
        ' Depends on txtInstallPath, which ConnectDatabase may fill in by auto-detection, so this
        ' path is only meaningful after connecting.
        Return Me.txtInstallPath.Text & "\GetDataSC"
    End Function

    ''' <summary>
    ''' The ExSps flag is checked first, so it wins over isShort; otherwise isShort picks the short
    ''' name over the full one.
    ''' </summary>
    Private Function ServiceName(Optional ByVal isShort As Boolean = False) As String
        If SharedInfo.IsExSps Then
            Return "エキスプレス送り状発行システム"
        End If
        If isShort Then
            Return "スマートCat"
        End If
        Return "スマートCat（イージー出荷）"
    End Function

    ''' <summary>
    ''' ExSps is checked before SpMode, so with both flags set the tag is "(EX)"; with neither set
    ''' the tag is empty and the subject has no marker.
    ''' </summary>
    Private Function ServiceTag() As String
        If SharedInfo.IsExSps Then
            Return "(EX)"
        End If
        If SharedInfo.IsSpMode Then
            Return "(SP)"
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' With SP mode and company name "ABC", this gives the fixed prefix followed by "(SP)]ABC".
    ''' </summary>
    Private Function GetMailSubject() As String
        Return "[サービスレベル入替え実行結果" & ServiceTag() & "]" & Me.txtCompanyName.Text
    End Function

    ''' <summary>
    ''' The attachment name in the text comes from _KekkaFileName plus ".lzh", so this must run
    ''' after ExecKanriBat has set that field, as both SendMail and StartMailer do.
    ''' </summary>
    Private Function GetMailBody() As String
        Dim sb As New StringBuilder
        sb.AppendLine(ServiceName(False) & "配達時間帯指定区分変更対応マニュアルを参考に")
        sb.AppendLine("結果ファイル [" + _KekkaFileName + ".lzh] を添付し、")
        sb.AppendLine("メールをお送りいただけますようお願い申し上げます。")
        sb.AppendLine()
        sb.AppendLine("宛先・件名・本文はそのまま送信してください。")
        sb.AppendLine()
        sb.AppendLine("作業は以上で終了です。")
        sb.AppendLine()
        sb.AppendLine("ご協力、誠にありがとうございました。")
        sb.AppendLine()


        Return sb.ToString()
    End Function

   ''' <summary>パターンフォルダボタン押下（パターンフォルダをセットし、該当XMLをコンボボックスにセット）</summary>
    Private Sub btnPatternFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPatternFolder.Click
        '***フォルダ選択ダイアログ表示***
        Me.fbdPattern.ShowDialog(False, Me)

        'パターンフォルダ未設定（フォルダ選択キャンセル）
        If String.IsNullOrEmpty(Me.txtPatternFolder.Text.ToString()) Then
            ' An empty folder text leaves no pattern to choose, so the combo is locked.
            Me.cmbPattern.Enabled = False
            'パターンファイル名セット
        ElseIf Me.SetPatternFileName(1) Then
            Me.cmbPattern.Enabled = True
        Else
            ' Mode 1 records errors for a missing folder or a folder with no XML files, so they
            ' are shown here before the combo is locked.
            Me.MyErrorShow()
            Me.cmbPattern.Enabled = False
        End If
        ' Runs the text box's own check in every branch, so its error state matches the folder
        ' that is now shown.
        Me.txtPatternFolder.ErrorCheck()
    End Sub

   ''' <summary>実行ボタン押下（メイン処理実行）</summary>
   Private Sub btnExec1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExec1.Click

      ' The steps below run in a fixed order; each one relies on state left by the one before it:
      ' the connection, the before-update list, the XML lists and then the archive path.
      LogMessageUtility.InfoMessage("処理を開始します。", False)

      '***必須チェック***
      If Not BodyErrorCheck() Then
         ' Invalid input stops the run before any database work, so nothing is changed.
         Me.MyErrorShow()
         Exit Sub
      End If

      ' Collects the archive paths produced by ExecKanriBat; SendMail attaches them and
      ' StartMailer opens their folders.
      Dim kanriListResult As New List(Of String)
      _SysDate = Now.ToString("yyyyMMddHHmmss")

      '***データベース接続オープン***
      If Not ConnectDatabase() Then
         ' A failed connection closes the form; FormClosed then releases whichever manager was
         ' opened.
         LogMessageUtility.InfoMessage(FatalErrorMessage("接続に失敗しました。"), True)
         Me.Close()
         Exit Sub
      End If

        LogMessageUtility.InfoMessage("インストール先:" & txtInstallPath.Text, False)

      '***最終送り状発行日取得***
      If Not CheckLastHakoDate() Then
         ' The user answered No at the last-use question, so the run stops without changes and
         ' asks them to contact support.
         LogMessageUtility.InfoMessage(CancelMessage(), True)
         Me.Close()
         Exit Sub
      End If

      '***実行前チェックSQL***
      Dim lHHanyoMList As New List(Of Entity.DatabaseEntity.LHanyoMDbEntity)
      ' lHHanyoMList is passed ByRef and filled with the before-update rows; the history step
      ' below writes them out.
      If Not CheckSqlBefore(lHHanyoMList) Then
         LogMessageUtility.InfoMessage(FatalErrorMessage("実行前チェック処理で問題が発生しました。"), True)
         Me.Close()
         Exit Sub
      End If

      '***更新履歴(更新前)実行SQL***
      If Not ExecuteRirekiSql(lHHanyoMList) Then
         ' ExecuteRirekiSql reads the first list entry, so it needs the before-check to have added
         ' at least one row.
         LogMessageUtility.InfoMessage(FatalErrorMessage("更新履歴(更新前)実行処理で問題が発生しました。"), True)
         Me.Close()
         Exit Sub
      End If

      '***XML取得***
      Dim hanyoHList As New List(Of Entity.DatabaseEntity.MHanyoHDbEntity)
      ' The before-update list is replaced with a new one after its history pass so that
      ' CheckSqlAfter fills a fresh list with after-update rows only; reusing it would put both
      ' sets into the second history pass.
      Dim hanyoMList As New List(Of Entity.DatabaseEntity.MHanyoMDbEntity)
      '旧○○コードリスト初期化
      lHHanyoMList = New List(Of Entity.DatabaseEntity.LHanyoMDbEntity)

      'リストからXMLファイル抽出
      If Not GetXMLfile(hanyoHList, hanyoMList) Then
         LogMessageUtility.InfoMessage(FatalErrorMessage("汎用マスタリスト取得処理で問題が発生しました。"), True)
         Me.Close()
         Exit Sub
      End If

      '***実行SQL***
      Try
         ' ExecuteSql returns True once its loop finishes, so a failing statement reaches this
         ' point only as an exception; the catch logs the details before showing the dialog.
         If Not ExecuteSql(hanyoHList, hanyoMList) Then
            LogMessageUtility.InfoMessage(FatalErrorMessage("実行処理で問題が発生しました。"), True)
            Me.Close()
            Exit Sub
         End If
      Catch ex As Exception
         LogMessageUtility.ErrorMessage(LogMessageUtility.GetBaseExceptionInfo(ex, ""), False)
         LogMessageUtility.InfoMessage(FatalErrorMessage("実行処理で問題が発生しました。"), True)
         Me.Close()
         Exit Sub
      End Try

      '***実行後チェックSQL***
      If Not CheckSqlAfter(lHHanyoMList) Then
         LogMessageUtility.InfoMessage(FatalErrorMessage("実行後チェック処理で問題が発生しました。"), True)
         Me.Close()
         Exit Sub
      End If

      '***更新履歴(更新後)実行SQL***
      If Not ExecuteRirekiSql(lHHanyoMList) Then
         LogMessageUtility.InfoMessage(FatalErrorMessage("更新履歴(更新後)実行処理で問題が発生しました。"), True)
         Me.Close()
         Exit Sub
      End If

      Try
         ' The wait window is closed on both the success path and the catch path, so it never
         ' stays open when the form closes.
         Me.btnExec1.WaitWindowLoad()
         '***管理情報収集バッチの起動***
         kanriListResult.Add(ExecKanriBat())
         Me.btnExec1.WaitWindowClose()
      Catch ex As Exception
         LogMessageUtility.ErrorMessage(LogMessageUtility.GetBaseExceptionInfo(ex, ""), False)
         Me.btnExec1.WaitWindowClose()
         LogMessageUtility.InfoMessage(FatalErrorMessage("管理情報収集処理で問題が発生しました。"), True)
         Me.Close()
         Exit Sub
      End Try

      'メール自動送信可能モードか
      Dim isAllowAutoSendMailMode As Boolean = _
          System.IO.File.Exists(Application.StartupPath & "\AllowSendMail.txt")
      ' The mere presence of AllowSendMail.txt beside the executable picks direct SMTP sending;
      ' without it the mail client is opened for the user to send by hand.
      If isAllowAutoSendMailMode Then
         '***メール送信***
         If Not SendMail(kanriListResult) Then
            LogMessageUtility.InfoMessage(FatalErrorMessage("実行結果メール送信処理で問題が発生しました。"), True)
            Me.Close()
            Exit Sub
         End If
      Else
         '**メーラー起動処理**
         StartMailer(kanriListResult)
      End If

      ' Reached only when every step succeeded; the button is relabeled and the panel disabled
      ' before the form closes.
      LogMessageUtility.InfoMessage("処理が終了しました。", True)
      btnExec1.Text = "処理が終了しました。"
      pnlExec1.Enabled = False
      Me.Close()

   End Sub

   ''' <summary>メインフォームクローズ</summary>
   Private Sub SSS_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
      ' Each manager is non-Nothing only if its connection opened; exceptions from Close are
      ' swallowed so that form closing always finishes.
      Try
         'データベース接続クローズ
         If Not _oraMgr Is Nothing Then
            _oraMgr.Close()
            _oraMgr = Nothing
         End If
         If Not _pgMgr Is Nothing Then
            _pgMgr.Close()
            _pgMgr = Nothing
         End If
      Catch ex As Exception
         '何もしない
      End Try
   End Sub

   ''' <summary>メインフォームロード</summary>
   Private Sub SSS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

      ' Both managers start unset so that FormClosed closes only what ConnectDatabase actually
      ' opens in this session.
      Me._pgMgr = Nothing
      Me._oraMgr = Nothing


      Me.txtCompanyName.Text = String.Empty

        ' The pattern folder defaults to the PATTERN folder under the application directory; mode
        ' 0 fills the combo without adding error messages at startup.
        Me.fbdPattern.FolderPathSaveDir = _
            My.Application.Info.DirectoryPath & "\" & Me.XML_FOLDER_NAME
        Me.txtPatternFolder.Text = _
            My.Application.Info.DirectoryPath & "\" & Me.XML_FOLDER_NAME
        '***パターンフォルダパス取得***
        If String.IsNullOrEmpty(Me.txtPatternFolder.Text.ToString()) Then
            Me.cmbPattern.Enabled = False
            'パターンファイル名セット
            'パターンファイルが存在する場合
        ElseIf Me.SetPatternFileName(0) Then
            Me.cmbPattern.Enabled = True
        Else
            Me.cmbPattern.Enabled = False
        End If

      ' An empty install path makes ConnectDatabase search the known install locations.
      Me.txtInstallPath.Text = String.Empty

      Me.txtDbUser.Text = String.Empty
      Me.txtDbPassword.Text = String.Empty
      Me.txtDbName.Text = String.Empty
      Me.txtDbHost.Text = String.Empty
      Me.txtDbPort.Text = String.Empty

      ' SP mode appends a suffix to the title.
      Me.Text = ServiceName(False) & "サービスレベル入替え対応ツール"
      If SharedInfo.IsSpMode Then
         Me.Text = Me.Text & "　セキュリティーパッケージ版"
      End If

      Dim sb As New StringBuilder
      sb.AppendLine()
      sb.AppendLine(ServiceName(True) + "をご契約の法人名を入力してください。")
      sb.AppendLine()
      sb.AppendLine("※ご契約法人名がわからない場合は、")
      sb.AppendLine("サンプル急便の営業担当にご確認いただくか")
      sb.AppendLine("ご自身の会社名を入力してください。")
      Me.lblInfo.Text = sb.ToString()

      ' Holding Shift while the form loads reveals the option panel with the database connection
      ' fields; otherwise ConnectDatabase uses whatever SharedInfo already holds.
      If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
         Me.pnlOption.Visible = True
      End If
   End Sub

   ''' <summary>接続オプションチェック</summary>
   Private Sub chkSkipPostgres_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipPostgres.CheckedChanged
      ' When checked, ConnectDatabase skips PostgreSQL and the Oracle path reads the DB name field
      ' as a connection string and ignores host and port, so the label changes and those two
      ' fields are disabled.
      Dim field As Forms.CheckBoxEx = DirectCast(sender, Forms.CheckBoxEx)
      If field.Checked Then
         Me.lblDbName.Text = "DB接続文字列"
         Me.txtDbName.ControlSetting.ViewItemName = "DB接続文字列"
         Me.txtDbHost.Enabled = False
         Me.txtDbPort.Enabled = False
      Else
         Me.lblDbName.Text = "DB名"
         Me.txtDbName.ControlSetting.ViewItemName = "DB名"
         Me.txtDbHost.Enabled = True
         Me.txtDbPort.Enabled = True
      End If
   End Sub

   ''' <summary>パターン選択変更（パターンXMLの説明を表示）</summary>
   Private Sub cmbPattern_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPattern.SelectedValueChanged
      ' Re-reads and parses the selected pattern XML on every change and shows the COMMENT of the
      ' first 説明 row, or blank if there is none.
      Dim sb As New StringBuilder
      If String.IsNullOrEmpty(Me.cmbPattern.Text) Then
         Me.lblXmlInfo.Text = ""
         Exit Sub
      End If

      Dim commentList As New List(Of Entity.BoundaryEntity.SSSI)
      GetXMLfileComment(commentList)
      If commentList.Count > 0 Then
         Me.lblXmlInfo.Text = commentList(0).Comment
      Else
         Me.lblXmlInfo.Text = ""
      End If
   End Sub


   ''' <summary>パターンファイル名をコンボボックスへセットする</summary>
   ''' <returns>True:正常終了; False:異常終了</returns>
   Private Function SetPatternFileName(ByVal pMode As Integer) As Boolean
      ' pMode selects the caller: 0 at load (silent), 1 from the folder button (errors reported),
      ' 2 from BodyErrorCheck (errors reported, but the list and selection are left as they are).
      ' For example, mode 2 with an existing folder and three listed items returns True without
      ' touching the combo.
      Dim spidx As Integer = 0

      '***エラーメッセージクリア***
      Me.MyErrorClear()
      '***コンボボックスの選択解除***
      If pMode <> 2 Then
         ' Modes 0 and 1 clear the selection first, so a failed rebuild leaves nothing selected.
         Me.cmbPattern.SelectedIndex = -1
      End If
      'パターンフォルダの存在チェック
      If Not My.Computer.FileSystem.DirectoryExists(Me.txtPatternFolder.Text) Then
         If pMode <> 0 Then
            ' Only modes 1 and 2 report the missing folder; mode 0 fails silently.
            Me.MyErrorAdd("指定されたフォルダが存在しません。", Me.txtPatternFolder)
         End If
         Return False
      End If
      '***コンボボックスへの設定***
      If pMode <> 2 Then
         ' Only modes 0 and 1 rebuild the list; mode 2 checks only that the folder exists and that
         ' the list already has items.
         Me.cmbPattern.Items.Clear()
         ' DropDownList stops the user from typing a name, so GetXMLfile only opens files that
         ' were listed.
         Me.cmbPattern.DropDownStyle = ComboBoxStyle.DropDownList
         Dim filename As String
         For Each filename In System.IO.Directory.GetFiles(Me.txtPatternFolder.Text, "*.xml", SearchOption.TopDirectoryOnly)
            ' Items are appended in the order GetFiles returns them, with the extension stripped;
            ' GetXMLfile adds ".xml" back when opening the file.
            Me.cmbPattern.Items.Insert(spidx, System.IO.Path.GetFileNameWithoutExtension(filename))
            spidx = spidx + 1
         Next
      End If
      'コンボボックスにアイテムが存在した場合
      If Me.cmbPattern.Items.Count > 0 Then
         'コンボアイテムの1行目を設定
         If pMode <> 2 Then
            ' Selecting the first item raises SelectedValueChanged, which shows that file's
            ' description.
            Me.cmbPattern.SelectedIndex = 0
         End If
      Else
         If pMode <> 0 Then
            ' Modes 1 and 2 report an empty folder; mode 0 returns False quietly.
            Me.MyErrorAdd("指定したフォルダに[ XML ]ファイルが存在しません。", Me.btnPatternFolder)
         End If
         Return False
      End If

      Return True

   End Function


   ''' <summary>データベースに接続する</summary>
   ''' <returns>True:正常終了; False:異常終了</returns>
   Private Function ConnectDatabase() As Boolean
      ' Tries PostgreSQL first; any failure in that block, including the deliberate throw for the
      ' skip checkbox, moves on to an Oracle attempt. It returns True if either connection opens,
      ' setting SharedInfo.DbType to "1" or "2" and storing the manager in SharedInfo.
      Dim result As Boolean
      '***PostgreSQL接続***
      Dim myBefore As String = Me.txtInstallPath.Text
      ' Typed credentials replace the SharedInfo values; with an empty user field the existing
      ' SharedInfo values are kept for host, name and port.
      If Me.txtDbUser.Text.Length > 0 Then
         SharedInfo.DbUserName = Me.txtDbUser.Text
         SharedInfo.DbPassWord = Me.txtDbPassword.Text
         SharedInfo.DbName = Me.txtDbName.Text
         SharedInfo.DbAddress = Me.txtDbHost.Text
         SharedInfo.DbPort = Me.txtDbPort.Text
      End If

      LogMessageUtility.InfoMessage("PosgreSQLに繋ぎます", False)
      Try
         ' オプション項目を設定
         SharedInfo.DbUserName = Me.txtDbUser.Text
         SharedInfo.DbPassWord = Me.txtDbPassword.Text
         ' Throwing here sends control straight to the catch, so a checked box means only Oracle
         ' is tried.
         If Me.chkSkipPostgres.Checked Then
            Throw New Exception()
         End If

         'インストール場所がわからない時の探索パスを設置
         Dim suffix As String = "\SmartCat.exe"
         ' Each probed executable varSn maps to folder pathn below; SP and ExSps modes replace the
         ' first three candidates with their own locations.
         Dim varS1 As String = "C:\YSmartCat\SmartCat3" & suffix
         Dim varS2 As String = "C:\YSmartCat\SmartCat2" & suffix
         Dim varS3 As String = "C:\Program Files (x86)\NORROTO\SmartCat2" & suffix
         Dim varS4 As String = "C:\Program Files\NORROTO\SmartCat2" & suffix
         If SharedInfo.IsSpMode Then
            varS1 = "C:\YSmartCat\SmartCat2" & suffix
            varS2 = "C:\Program Files (x86)\NORROTO\SmartCat2" & suffix
            varS3 = "C:\Program Files\NORROTO\SmartCat2" & suffix
         ElseIf SharedInfo.IsExSps Then
            suffix = "\ExSPS.exe"
            varS1 = "C:\YSmartCat\ExSPS" & suffix
            varS2 = "C:\Program Files (x86)\NORROTO\ExSPS" & suffix
            varS3 = "C:\Program Files\NORROTO\ExSPS" & suffix
         End If

        ' These folders are what txtInstallPath gets when the matching executable probe succeeds;
        ' for example, if only varS2 exists the install path becomes path2.
        Dim path1 As String = "C:\YSmartCat\SmartCat3"
        Dim path2 As String = "C:\YSmartCat\SmartCat2"
        Dim path3 As String = "C:\Program Files (x86)\NORROTO\SmartCat2"
        Dim path4 As String = "C:\Program Files\NORROTO\SmartCat2"
        If SharedInfo.IsSpMode Then
            path1 = "C:\YSmartCat\SmartCat2"
            path2 = "C:\Program Files (x86)\NORROTO\SmartCat2"
            path3 = "C:\Program Files\NORROTO\SmartCat2"
        ElseIf SharedInfo.IsExSps Then
            path1 = "C:\YSmartCat\ExSPS"
            path2 = "C:\Program Files (x86)\NORROTO\ExSPS"
            path3 = "C:\Program Files\NORROTO\ExSPS"
        End If

        'インストール先が空でないかつインストール先が存在しない場合クリア
        If Not String.IsNullOrEmpty(Me.txtInstallPath.Text) AndAlso Not Directory.Exists(Me.txtInstallPath.Text) Then
            ' A typed path that does not exist is discarded so that auto-detection runs instead.
            Me.txtInstallPath.Text = String.Empty
        End If
        '空の場合テキストのカレントディレクトリで存在するディレクトリを探知する
        If String.IsNullOrEmpty(Me.txtInstallPath.Text) Then
            ' Select Case True takes the first probe that exists; if none exists the application's
            ' own folder is used.
            Select Case True
               Case File.Exists(varS1)
                  Me.txtInstallPath.Text = path1
               Case File.Exists(varS2)
                  Me.txtInstallPath.Text = path2
               Case File.Exists(varS3)
                  Me.txtInstallPath.Text = path3
               Case File.Exists(varS4)
                  Me.txtInstallPath.Text = path4
                Case Else
                    Me.txtInstallPath.Text = My.Application.Info.DirectoryPath
            End Select

        End If

        ' A trailing backslash is removed, so "C:\Dir\" becomes "C:\Dir" before other code appends
        ' to it.
        SharedInfo.ApplicationFolderPath = Me.txtInstallPath.Text.TrimEnd("\"c)
            _pgMgr = New DataAccess.MyPostgresManager

            Try
                ' If the first open fails and the manager reports UseConnectText, the open is
                ' retried once with NoDecrypt set; otherwise the exception goes to the outer catch
                ' and on to Oracle.
                _pgMgr.MyOpen(SharedInfo)
            Catch ex As Exception
                If Not _pgMgr.UseConnectText Then
                    Throw
                End If
                _pgMgr.NoDecrypt = True
                _pgMgr.MyOpen(SharedInfo)
            End Try

            LogMessageUtility.InfoMessage("接続成功しました", False)

            ' DbType is "1" here and "2" on the Oracle path.
            SharedInfo.DbType = "1"

            'データベース接続マネージャをクラス変数へ設定
            SharedInfo.MyPostgres = Me._pgMgr

            ' Copies the SharedInfo values back into the fields so the form shows the settings the
            ' connection was opened with.
            Me.txtDbUser.Text = SharedInfo.DbUserName
            Me.txtDbPassword.Text = SharedInfo.DbPassWord
            Me.txtDbName.Text = SharedInfo.DbName
            Me.txtDbHost.Text = SharedInfo.DbAddress
            Me.txtDbPort.Text = SharedInfo.DbPort

            Dim sbCon As New StringBuilder
            sbCon.Append("接続DB: ").AppendLine("PostgreSQL")
            sbCon.Append("接続先アドレス: ").AppendLine(SharedInfo.DbAddress)
            sbCon.Append("接続先ポート: ").AppendLine(SharedInfo.DbPort)
            sbCon.Append("データベース名: ").AppendLine(SharedInfo.DbName)
            sbCon.Append("DBユーザ: ").AppendLine(SharedInfo.DbUserName)
            ' The password is masked in the log, while the other settings are written as they are.
            sbCon.Append("DBパスワード: ").AppendLine("*** 非表示 ***")

            LogMessageUtility.InfoMessage(sbCon.ToString, False)
            result = True
        Catch ex As Exception
            LogMessageUtility.InfoMessage("接続失敗しました", False)
            ' On failure the manager is dropped and the install path restored before jumping to
            ' the Oracle attempt.
            Me._pgMgr = Nothing
            '***Oracle接続へ引き継ぐため接続するディレクトリを戻す***
            Me.txtInstallPath.Text = myBefore
            GoTo L_OraConnect
        Finally
        End Try
        ' Reached only after a successful PostgreSQL open, so result is True here.
        Return result
L_OraConnect:
        ' With an empty user field the Oracle credentials are cleared rather than left over from
        ' the PostgreSQL attempt.
        If Me.txtDbUser.Text.Length > 0 Then
            SharedInfo.DbUserName = Me.txtDbUser.Text
            SharedInfo.DbPassWord = Me.txtDbPassword.Text
            SharedInfo.DbName = Me.txtDbName.Text
        Else
            SharedInfo.DbUserName = String.Empty
            SharedInfo.DbPassWord = String.Empty
            SharedInfo.DbName = String.Empty
        End If

      '***Oracle接続***
      LogMessageUtility.InfoMessage("Oracleに繋ぎます", False)
      Try
            'インストール場所がわからない時の探索パスを設置
            Dim suffix As String = "\SmartCat.exe"
            ' Oracle has two candidate locations; varS1 maps to path3 and varS2 to path4.
            Dim varS1 As String = "C:\Program Files (x86)\NORROTO\SmartCat" & suffix
            Dim varS2 As String = "C:\Program Files\NORROTO\SmartCat" & suffix
            Dim path3 As String = "C:\Program Files (x86)\NORROTO\SmartCat"
            Dim path4 As String = "C:\Program Files\NORROTO\SmartCat"

            'インストール先が空でないかつインストール先が存在しない場合クリア
            If Not String.IsNullOrEmpty(Me.txtInstallPath.Text) AndAlso Not Directory.Exists(Me.txtInstallPath.Text) Then
                Me.txtInstallPath.Text = String.Empty
            End If

            '空の場合テキストのカレントディレクトリで存在するディレクトリを探知する
            If String.IsNullOrEmpty(Me.txtInstallPath.Text) Then
                Select Case True
                    Case File.Exists(varS1)
                        Me.txtInstallPath.Text = path3
                    Case File.Exists(varS2)
                        Me.txtInstallPath.Text = path4
                    Case Else
                        Me.txtInstallPath.Text = My.Application.Info.DirectoryPath
                End Select

            End If

            ' The path is trimmed the same way as on the PostgreSQL path before the Oracle manager
            ' is created.
            SharedInfo.ApplicationFolderPath = Me.txtInstallPath.Text.TrimEnd("\"c)
            _oraMgr = New DataAccess.MyOracleManager
         ' No retry here; a failure goes straight to the catch and the method returns False.
         _oraMgr.MyOpen(SharedInfo)

         ' Writes the trimmed folder back into the field so later steps such as
         ' WorkDirectoryKanriBat use the same folder.
         Me.txtInstallPath.Text = SharedInfo.ApplicationFolderPath


         LogMessageUtility.InfoMessage("接続成功しました", False)

         SharedInfo.DbType = "2"

         'データベース接続マネージャをクラス変数へ設定
         SharedInfo.MyOracle = Me._oraMgr

         Me.txtDbUser.Text = SharedInfo.DbUserName
         Me.txtDbPassword.Text = SharedInfo.DbPassWord
         Me.txtDbName.Text = SharedInfo.DbName
         ' Host and port are cleared because the Oracle connection does not use them.
         Me.txtDbHost.Text = String.Empty
         Me.txtDbPort.Text = String.Empty

         Dim sbCon As New StringBuilder
         sbCon.Append("接続DB: ").AppendLine("Oracle")
         sbCon.Append("DBユーザ: ").AppendLine(SharedInfo.DbUserName)
         sbCon.Append("DBパスワード: ").AppendLine("*** 非表示 ***")
         sbCon.Append("接続文字列: ").AppendLine(SharedInfo.DbName)

         LogMessageUtility.InfoMessage(sbCon.ToString, False)
            result = True
        Catch ex As Exception
            LogMessageUtility.InfoMessage("接続失敗しました", False)
            Me._oraMgr = Nothing
            ' Both attempts failed, so the jump lands on the final Return False.
            GoTo L_ConnectEnd
        Finally
        End Try
        Return result
L_ConnectEnd:
      Return False
   End Function

   ''' <summary>最終送り状発行日チェック</summary>
   ''' <returns>True:処理継続; False:処理中断</returns>
   Private Function CheckLastHakoDate() As Boolean
      ' Reads the last issue date from the connected database. If the date is older than one
      ' month, or cannot be parsed, the user is asked to confirm the program has been unused; Yes
      ' continues and any other answer stops the run.
      Dim func As Boolean = False
      '***最終送り状発行日取得***
      LogMessageUtility.InfoMessage("最終送り状発行日を取得します", False)

      Dim lastDate As String = String.Empty
      ' Only the manager matching the current connection flag supplies the date.
      If SharedInfo.IsPostgres Then
         Dim pgEntityManager As New Manager.DatabaseEntityManagerBase.PgEntityManagerPub(SharedInfo)
         lastDate = pgEntityManager.GetHakoDate()
      End If
      If SharedInfo.IsOracle Then
         Dim oraEntityManager As New Manager.DatabaseEntityManagerBase.OraEntityManagerPub(SharedInfo)
         lastDate = oraEntityManager.GetHakoDate()
      End If

      LogMessageUtility.InfoMessage("最終送り状発行日: " & ZenneNo.Utility.SharedFormat.DateYmdF(lastDate), False)
      Dim checkDate As DateTime

      Try
         ' A value DateTime.Parse cannot read, such as when no date comes back, is handled like an
         ' old date: the user gets the same question.
         checkDate = DateTime.Parse(lastDate)
      Catch ex As Exception
         LogMessageUtility.InfoMessage("最終送り状発行日の日付変換に失敗しました", False)
         Dim sb As New StringBuilder
         Dim srvName As String = Me.ServiceName(True)
         sb.AppendLine("こちらの" & srvName & "は1カ月以上ご利用が無いようです。")
         sb.AppendLine("・正しければ「はい」")
         sb.AppendLine("・誤っていれば「いいえ」を押してください。")
         ' Yes allows the run to continue even though no date could be read.
         If ZenneNo.Forms.MessageBoxExBase.ShowQues(sb.ToString, True) <> DialogResult.Yes Then
            Return False
         Else
            Return True
         End If
      Finally
      End Try

      ' The cutoff is now minus one month; a last date 40 days ago asks the question, while one 20
      ' days ago continues without asking.
      Dim chkMonth As DateTime = DateTime.Now.AddMonths(-1)
      If checkDate < chkMonth Then
         Dim sb As New StringBuilder
         Dim srvName As String = Me.ServiceName(True)
         sb.AppendLine("こちらの" & srvName & "は1カ月以上ご利用が無いようです。")
         sb.AppendLine("・正しければ「はい」")
         sb.AppendLine("・誤っていれば「いいえ」を押してください。")
         If ZenneNo.Forms.MessageBoxExBase.ShowQues(sb.ToString, True) <> DialogResult.Yes Then
            Return func
         End If
      End If

      Return True
   End Function

   ''' <summary>実行前チェックSQL発行し、更新前Ｌ汎用マスタ用リストに追加</summary>
   ''' <param name="lHanyoMList">更新前Ｌ汎用マスタ用リスト</param>
   ''' <returns>True:正常終了; False:異常終了</returns>
   Private Function CheckSqlBefore(ByRef lHanyoMList As List(Of Entity.DatabaseEntity.LHanyoMDbEntity)) As Boolean

      '***実行前チェック処理***
        Dim func As Boolean = False
        ' Runs each before-check statement in order through GetRowSql with status "0" and adds the
        ' rows to the ByRef list; the first False stops the loop and fails the step.
        LogMessageUtility.InfoMessage("実行前チェック処理をおこないます", False)

        ' The statements come from SqlCheckUtility; the after-check uses GetAfterCheckSql with
        ' status "1" in the same way.
        Dim sqlList As List(Of String) = Utility.SqlCheckUtility.GetBeforeCheckSql()

        If SharedInfo.IsPostgres Then
            Dim pgEntityManager As New Manager.DatabaseEntityManagerBase.PgEntityManagerPub(SharedInfo)
            For idx As Integer = 0 To sqlList.Count - 1
                LogMessageUtility.InfoMessage(LogMessageUtility.Processing(idx + 1, sqlList.Count), False)
                ' Status "0" marks these rows as before-update, which ExecuteRirekiSql compares
                ' against MstDataStatKbn when it logs the step.
                func = pgEntityManager.GetRowSql(sqlList(idx), "0", lHanyoMList)
                If Not func Then
                    Return False
                End If
            Next
        End If

      If SharedInfo.IsOracle Then
         Dim oraEntityManager As New Manager.DatabaseEntityManagerBase.OraEntityManagerPub(SharedInfo)
            For idx As Integer = 0 To sqlList.Count - 1
                LogMessageUtility.InfoMessage(LogMessageUtility.Processing(idx + 1, sqlList.Count), False)
                func = oraEntityManager.GetRowSql(sqlList(idx), "0", lHanyoMList)
                If Not func Then
                    Return False
                End If
            Next
      End If

        Return True
   End Function

   ''' <summary>実行SQL発行</summary>
   ''' <param name="hanyoHList">新汎用ヘッダマスタリスト</param>
   ''' <param name="hanyoMList">新汎用明細マスタリスト</param>
   ''' <returns>True:正常終了; False:異常終了</returns>
   Private Function ExecuteSql( _
       ByVal hanyoHList As List(Of Entity.DatabaseEntity.MHanyoHDbEntity), _
       ByVal hanyoMList As List(Of Entity.DatabaseEntity.MHanyoMDbEntity)) As Boolean

      '***実行処理***
      LogMessageUtility.InfoMessage("実行処理をおこないます", False)
      ' Turns the header and detail lists from the pattern XML into statements and runs them one
      ' by one in order on the connected database.
      Dim func As Boolean = False

      ' The statement list depends only on the two lists, so an empty pattern produces no
      ' statements.
      Dim sqlList As List(Of String) = Utility.SqlExecuteUtility.GetSql(hanyoHList, hanyoMList)

      If SharedInfo.IsPostgres Then
         Dim pgEntityManager As New Manager.DatabaseEntityManagerBase.PgEntityManagerPub(SharedInfo)
         For idx As Integer = 0 To sqlList.Count - 1
            ' Return values are not inspected; a failing statement reaches btnExec1_Click as an
            ' exception.
            pgEntityManager.ExecuteSql(sqlList(idx))
         Next
      End If

      If SharedInfo.IsOracle Then
         Dim oraEntityManager As New Manager.DatabaseEntityManagerBase.OraEntityManagerPub(SharedInfo)
         For idx As Integer = 0 To sqlList.Count - 1
            oraEntityManager.ExecuteSql(sqlList(idx))
         Next
      End If

      Return True

   End Function

   ''' <summary>実行後チェックSQL発行し、更新後Ｌ汎用マスタ用リストに追加</summary>
   ''' <param name="lHanyoMList">更新後Ｌ汎用マスタ用リスト</param>
   ''' <returns>True:正常終了; False:異常終了</returns>
   Private Function CheckSqlAfter(ByRef lHanyoMList As List(Of Entity.DatabaseEntity.LHanyoMDbEntity)) As Boolean
      ' Mirrors CheckSqlBefore with the after-check statements and status "1", stopping at the
      ' first False.
      Dim func As Boolean = False
      '***実行後チェック処理***
      LogMessageUtility.InfoMessage("実行後チェック処理をおこないます", False)

      Dim sqlList As List(Of String) = Utility.SqlCheckUtility.GetAfterCheckSql()

      If SharedInfo.IsPostgres Then
         Dim pgEntityManager As New Manager.DatabaseEntityManagerBase.PgEntityManagerPub(SharedInfo)
         For idx As Integer = 0 To sqlList.Count - 1
            LogMessageUtility.InfoMessage(LogMessageUtility.Processing(idx + 1, sqlList.Count), False)
            ' Status "1" lets ExecuteRirekiSql log this list as the after-update pass.
            func = pgEntityManager.GetRowSql(sqlList(idx), "1", lHanyoMList)
            If Not func Then
               Return False
            End If
         Next
      End If

      If SharedInfo.IsOracle Then
         Dim oraEntityManager As New Manager.DatabaseEntityManagerBase.OraEntityManagerPub(SharedInfo)
         For idx As Integer = 0 To sqlList.Count - 1
            LogMessageUtility.InfoMessage(LogMessageUtility.Processing(idx + 1, sqlList.Count), False)
            func = oraEntityManager.GetRowSql(sqlList(idx), "1", lHanyoMList)
            If Not func Then
               Return False
            End If
         Next
      End If

      Return True
   End Function

   ''' <summary>コンパクトコレクト(A4縦)レポート削除SQL発行</summary>
   ''' <returns>True：正常終了; False:異常終了</returns>
   Private Function DeleteComKoreA4Tate() As Boolean
      ' Set for each check statement; any row returned by a check ends the method with False.
      Dim hasComKoreA4Tate As Boolean = False '処理中かどうか
      '***コンパクトコレクト(A4縦)レポート削除処理***
        LogMessageUtility.InfoMessage("コンパクトコレクト(A4縦)処理をおこないます", False)

        'Postgres(通常版)以外は処理対象外
        If Not SharedInfo.IsPostgres OrElse SharedInfo.IsSpMode OrElse SharedInfo.IsExSps Then
            LogMessageUtility.InfoMessage("処理対象外です", False)
            Return True
        End If

        ' NoDeleteComKoreA4Tate.txt beside the executable also skips the work and returns True.
        If System.IO.File.Exists(Application.StartupPath + NO_DELETE_COMPACT_KORE_A4TATE) Then
            LogMessageUtility.InfoMessage("NoDeleteComKoreA4Tate.txtの指定によりコンパクトコレクト(A4縦)処理をキャンセルしました", False)
            Return True
        End If

        Dim sqlList As List(Of String)
        Dim pgEntityManager As New Manager.DatabaseEntityManagerBase.PgEntityManagerPub(SharedInfo)

        'コンパクトコレクト（A4縦）レポート使用中かのチェック
        sqlList = Utility.SqlCheckUtility.GetSqlCheckUseComKoreA4Tate()
        For idx As Integer = 0 To sqlList.Count - 1
            LogMessageUtility.InfoMessage(LogMessageUtility.Processing(idx + 1, sqlList.Count), False)
            ' Phase one: the report must not be in use; the delete below runs only if every check
            ' returns no rows.
            hasComKoreA4Tate = pgEntityManager.HasRowBySql(sqlList(idx))
            If hasComKoreA4Tate Then
                '本件使用中ならエラー
                LogMessageUtility.InfoMessage(FatalErrorMessage("コンパクトコレクト(A4縦)レポートが使用中です。"), True)
                Return False
            End If
        Next

        'コンパクトコレクト（A4縦）レポート削除実行
        sqlList = Utility.SqlExecuteUtility.GetSqlDeleteComKoreA4Tate()
        ' Phase two runs every delete statement in order.
        For idx As Integer = 0 To sqlList.Count - 1
            pgEntityManager.ExecuteSql(sqlList(idx))
        Next

        'コンパクトコレクト（A4縦）レポート削除後のチェック
        sqlList = Utility.SqlCheckUtility.GetSqlCheckDeleteComKoreA4TateAfter()
        For idx As Integer = 0 To sqlList.Count - 1
            LogMessageUtility.InfoMessage(LogMessageUtility.Processing(idx + 1, sqlList.Count), False)
            ' Phase three: any remaining row means the delete did not take effect, which is
            ' reported as a failure.
            hasComKoreA4Tate = pgEntityManager.HasRowBySql(sqlList(idx))
            If hasComKoreA4Tate Then
                'コンパクトコレクト（A4縦）レポートが存在していればエラー
                LogMessageUtility.InfoMessage(FatalErrorMessage("コンパクトコレクト(A4縦)レポート削除後のチェックに失敗しました。"), True)
                Return False
            End If
        Next

        Return True
   End Function

   ''' <summary>汎用キー採番実行SQL発行</summary>
   ''' <param name="lHanyoMList">更新後Ｌ汎用マスタ用リスト</param>
   ''' <returns>True:正常終了; False:異常終了</returns>
   Private Function ExecuteKeySaibanSql(ByVal lHanyoMList As List(Of Entity.DatabaseEntity.LHanyoMDbEntity)) As Boolean
      Dim func As Boolean = False
      LogMessageUtility.InfoMessage("汎用キー採番実行処理をおこないます", False)

      ' Builds statements from the given list and runs each one on the connected database; it
      ' returns True once the loop finishes.
      Dim sqlList As List(Of String) = Utility.SqlExecuteUtility.GetKeySaibanSql(lHanyoMList)

      If SharedInfo.IsPostgres Then
         Dim pgEntityManager As New Manager.DatabaseEntityManagerBase.PgEntityManagerPub(SharedInfo)
         For idx As Integer = 0 To sqlList.Count - 1
            pgEntityManager.ExecuteSql(sqlList(idx))
         Next
      End If

      If SharedInfo.IsOracle Then
         Dim oraEntityManager As New Manager.DatabaseEntityManagerBase.OraEntityManagerPub(SharedInfo)
         For idx As Integer = 0 To sqlList.Count - 1
            oraEntityManager.ExecuteSql(sqlList(idx))
         Next
      End If

      Return True
   End Function

   ''' <summary>更新履歴(更新前)or(更新後)実行SQL発行</summary>
   ''' <param name="lHanyoMList">更新後Ｌ汎用マスタ用リスト</param>
   ''' <returns>True:正常終了; False:異常終了</returns>
   Private Function ExecuteRirekiSql(ByVal lHanyoMList As List(Of Entity.DatabaseEntity.LHanyoMDbEntity)) As Boolean
      ' The list must hold at least one entry, since the first entry's MstDataStatKbn decides
      ' whether this is logged as the before ("0") or after pass.
      If lHanyoMList(0).MstDataStatKbn = "0" Then
         LogMessageUtility.InfoMessage("更新履歴(更新前)実行処理をおこないます", False)
      Else
         LogMessageUtility.InfoMessage("更新履歴(更新後)実行処理をおこないます", False)
      End If
      Dim func As Boolean = False

      ' GetLSql turns every entry of the list into history statements, which run in order.
      Dim sqlList As List(Of String) = Utility.SqlExecuteUtility.GetLSql(lHanyoMList)

      If SharedInfo.IsPostgres Then
         Dim pgEntityManager As New Manager.DatabaseEntityManagerBase.PgEntityManagerPub(SharedInfo)
         For idx As Integer = 0 To sqlList.Count - 1
            pgEntityManager.ExecuteSql(sqlList(idx))
         Next
      End If

      If SharedInfo.IsOracle Then
         Dim oraEntityManager As New Manager.DatabaseEntityManagerBase.OraEntityManagerPub(SharedInfo)
         For idx As Integer = 0 To sqlList.Count - 1
            oraEntityManager.ExecuteSql(sqlList(idx))
         Next
      End If

      Return True
   End Function

   ''' <summary>必須チェック</summary>
   ''' <returns>True:エラー無し; False:エラー有り</returns>
   Private Function BodyErrorCheck() As Boolean
      'エラーメッセージクリア
      Me.MyErrorClear()
      'フォーム上の必須チェック
      If Not Me.MyErrorCheck(Me) Then
         ' The form-wide check runs first; the rules below add only one message each, because each
         ' one returns at its first failure.
         Return False
      End If

      ' An empty folder is reported against the folder button, because the path is set through the
      ' dialog.
      If String.IsNullOrEmpty(Me.txtPatternFolder.Text) Then
         Me.MyErrorAdd("パターンフォルダを指定してください。", Me.btnPatternFolder)
         Return False
      End If
      ' Mode 2 confirms the folder still exists and the combo has items, without changing the
      ' selection.
      If Not SetPatternFileName(2) Then
         Return False
      End If

      ' A typed user means custom connection settings: PostgreSQL needs password, name, host and
      ' port, while the Oracle-only mode needs just the password because the name field holds the
      ' connection string. With no user, those fields must all be empty.
      If Not String.IsNullOrEmpty(Me.txtDbUser.Text) Then
         If Not Me.chkSkipPostgres.Checked Then
            'DBパスワード
            If String.IsNullOrEmpty(Me.txtDbPassword.Text) Then
               Me.MyErrorAdd("DBパスワードは入力必須です。", Me.txtDbPassword)
               Return False
            End If
            'DB名
            If String.IsNullOrEmpty(Me.txtDbName.Text) Then
               Me.MyErrorAdd("DB名は入力必須です。", Me.txtDbName)
               Return False
            End If
            'DBホスト
            If String.IsNullOrEmpty(Me.txtDbHost.Text) Then
               Me.MyErrorAdd("DBホストは入力必須です。", Me.txtDbHost)
               Return False
            End If
            'DBポート
            If String.IsNullOrEmpty(Me.txtDbPort.Text) Then
               Me.MyErrorAdd("DBポートは入力必須です。", Me.txtDbPort)
               Return False
            End If
         Else
            ' In the Oracle-only mode host and port are disabled, so only the password is checked
            ' here.
            If String.IsNullOrEmpty(Me.txtDbPassword.Text) Then
               Me.MyErrorAdd("DBパスワードは入力必須です。", Me.txtDbPassword)
               Return False
            End If
         End If
      Else
         If Not Me.chkSkipPostgres.Checked Then
            'DBパスワード
            If Not String.IsNullOrEmpty(Me.txtDbPassword.Text) Then
               ' For example, an empty user with a filled password fails here with the
               ' invalid-value message.
               Me.MyErrorAdd("不正です。", Me.txtDbPassword)
               Return False
            End If
            'DB名
            If Not String.IsNullOrEmpty(Me.txtDbName.Text) Then
               Me.MyErrorAdd("不正です。", Me.txtDbName)
               Return False
            End If
            'DBホスト
            If Not String.IsNullOrEmpty(Me.txtDbHost.Text) Then
               Me.MyErrorAdd("不正です。", Me.txtDbHost)
               Return False
            End If
            'DBポート
            If Not String.IsNullOrEmpty(Me.txtDbPort.Text) Then
               Me.MyErrorAdd("不正です。", Me.txtDbPort)
               Return False
            End If
         Else
            'DBパスワード
            If Not String.IsNullOrEmpty(Me.txtDbPassword.Text) Then
               ' With no user in the Oracle-only mode, only password and name are checked, because
               ' host and port cannot be edited.
               Me.MyErrorAdd("不正です。", Me.txtDbPassword)
               Return False
            End If
            'DB名
            If Not String.IsNullOrEmpty(Me.txtDbName.Text) Then
               Me.MyErrorAdd("不正です。", Me.txtDbName)
               Return False
            End If
         End If

      End If

      ' Passing every rule means ConnectDatabase gets either a full set of typed settings or none.
      Return True
   End Function

   ''' <summary>リストからXMLファイル抽出</summary>
   ''' <param name="hanyoHList">新汎用ヘッダマスタリスト</param>
   ''' <param name="hanyoMList">新汎用明細マスタリスト</param>
   ''' <returns>True:正常終了; False:異常終了</returns>
   Private Function GetXMLfile( _
       ByRef hanyoHList As List(Of Entity.DatabaseEntity.MHanyoHDbEntity), _
       ByRef hanyoMList As List(Of Entity.DatabaseEntity.MHanyoMDbEntity)) As Boolean

      'パターンファイル名取得
      Dim PAfilePath As String = Me.txtPatternFolder.Text & "\" & Me.cmbPattern.Text & ".xml"

      ' The file name is the combo text plus ".xml", so the path matches the listing made in
      ' SetPatternFileName.
      Dim sXml As String = System.IO.File.ReadAllText(PAfilePath, myEnc)
      Dim sXsd As String = myHanyoMstXsd
      ' Parsing uses the XSD schema, so the 汎用ヘッダ and 汎用明細 tables have the columns read below.
      Dim ds As DataSet = ConvXmlToDs(sXml, sXsd)

      '***汎用ヘッダマスタリスト整形***
      For iRow As Integer = 0 To ds.Tables("汎用ヘッダ").Rows.Count - 1

         ' Every header row becomes one entity appended to the ByRef list; DBNull values become
         ' empty strings through ToString.
         Dim MHebi As New Entity.DatabaseEntity.MHanyoHDbEntity
         With ds.Tables("汎用ヘッダ").Rows(iRow)
            MHebi.HanyoCode = .Item("HANYO_CODE").ToString
            MHebi.AddDateTime = .Item("ADD_DATE_TIME").ToString
            MHebi.UpdDateTime = .Item("UPD_DATE_TIME").ToString
            MHebi.HanyoName = .Item("HANYO_NAME").ToString
         End With
         hanyoHList.Add(MHebi)

      Next

      '***汎用明細マスタリスト整形***
      For iRow As Integer = 0 To ds.Tables("汎用明細").Rows.Count - 1

         ' Every detail row becomes one entity; numeric and float columns are passed as text to
         ' the ToString-suffixed properties, which do any conversion.
         Dim mMeisai As New Entity.DatabaseEntity.MHanyoMDbEntity
         With ds.Tables("汎用明細").Rows(iRow)
            mMeisai.HanyoCode = .Item("HANYO_CODE").ToString
            mMeisai.HanyoKeyToString = .Item("HANYO_KEY").ToString
            mMeisai.AddDateTime = .Item("ADD_DATE_TIME").ToString
            mMeisai.UpdDateTime = .Item("UPD_DATE_TIME").ToString
            mMeisai.Key1Char = .Item("KEY1_CHAR").ToString
            mMeisai.Key2Char = .Item("KEY2_CHAR").ToString
            mMeisai.Key3Char = .Item("KEY3_CHAR").ToString
            mMeisai.Key1NumberToString = .Item("KEY1_NUMBER").ToString
            mMeisai.Key2NumberToString = .Item("KEY2_NUMBER").ToString
            mMeisai.Key3NumberToString = .Item("KEY3_NUMBER").ToString
            mMeisai.Naiyo1Char = .Item("NAIYO1_CHAR").ToString
            mMeisai.Naiyo2Char = .Item("NAIYO2_CHAR").ToString
            mMeisai.Naiyo3Char = .Item("NAIYO3_CHAR").ToString
            mMeisai.Naiyo4Char = .Item("NAIYO4_CHAR").ToString
            mMeisai.Naiyo5Char = .Item("NAIYO5_CHAR").ToString
            mMeisai.Naiyo1NumberToString = .Item("NAIYO1_NUMBER").ToString
            mMeisai.Naiyo2NumberToString = .Item("NAIYO2_NUMBER").ToString
            mMeisai.Naiyo3NumberToString = .Item("NAIYO3_NUMBER").ToString
            mMeisai.Naiyo4NumberToString = .Item("NAIYO4_NUMBER").ToString
            mMeisai.Naiyo5NumberToString = .Item("NAIYO5_NUMBER").ToString
            mMeisai.Naiyo1FloatToString = .Item("NAIYO1_FLOAT").ToString
            mMeisai.Naiyo2FloatToString = .Item("NAIYO2_FLOAT").ToString
            mMeisai.Naiyo3FloatToString = .Item("NAIYO3_FLOAT").ToString
            mMeisai.Naiyo4FloatToString = .Item("NAIYO4_FLOAT").ToString
            mMeisai.Naiyo5FloatToString = .Item("NAIYO5_FLOAT").ToString
            mMeisai.Naiyo1Kbn = .Item("NAIYO1_KBN").ToString
            mMeisai.Naiyo2Kbn = .Item("NAIYO2_KBN").ToString
            mMeisai.Naiyo3Kbn = .Item("NAIYO3_KBN").ToString
            mMeisai.Naiyo4Kbn = .Item("NAIYO4_KBN").ToString
            mMeisai.Naiyo5Kbn = .Item("NAIYO5_KBN").ToString
         End With
         hanyoMList.Add(mMeisai)

      Next

      ' Only True is returned; read and parse failures surface as exceptions from ReadAllText and
      ' ConvXmlToDs.
      Return True

   End Function

    ''' <summary>リストからXMLファイルのコメントを抽出</summary>
    ''' <param name="hanyoMList">コメントセット用リスト</param>
    Private Sub GetXMLfileComment( _
        ByRef hanyoMList As List(Of Entity.BoundaryEntity.SSSI))

        'パターンファイル名取得
        Dim PAfilePath As String = Me.txtPatternFolder.Text & "\" & Me.cmbPattern.Text & ".xml"

        ' Reads the selected pattern file in the same way as GetXMLfile, so a description shows
        ' for the same file that Execute will apply.
        Dim sXml As String = System.IO.File.ReadAllText(PAfilePath, myEnc)
        Dim sXsd As String = myHanyoMstXsd
        Dim ds As DataSet = ConvXmlToDs(sXml, sXsd)

        ' A pattern without a 説明 table simply adds nothing, and the label is then cleared by the
        ' caller.
        If Not ds.Tables.Contains("説明") Then
            Return
        End If

        If ds.Tables("説明").Rows.Count > 0 Then
                For iRow As Integer = 0 To ds.Tables("説明").Rows.Count - 1
                    Dim MHebi As New Entity.BoundaryEntity.SSSI
                    With ds.Tables("説明").Rows(iRow)
                        ' Without a COMMENT column each row still adds an entry with an empty
                        ' comment.
                        If ds.Tables("説明").Columns.Contains("COMMENT") Then
                            MHebi.Comment = .Item("COMMENT").ToString
                        Else
                            MHebi.Comment = ""
                        End If
                    End With
                    hanyoMList.Add(MHebi)
                Next
        End If

    End Sub

    ''' <summary>XMLをDataSetに変換処理</summary>
    Public Function ConvXmlToDs( _
        ByVal aStrXml As String, _
        ByVal aStrXsdPath As String _
        ) As DataSet

        ' The text is turned back into Shift_JIS bytes so the reader decodes it with the same
        ' encoding it was read with.
        Dim byteData As Byte() = _
            myEnc.GetBytes(aStrXml)

        Dim resultDs As DataSet
        Dim memoryStream As New IO.MemoryStream(byteData)
        ' The reader is closed in Finally whether or not parsing succeeds.
        Dim textReader As New XmlTextReader(memoryStream)
        ' With no resolver, references to external DTDs or entities in the pattern file are not
        ' fetched.
        textReader.XmlResolver = Nothing

        resultDs = New DataSet
        Try
            ' The schema is loaded before the data so ReadXml fills the tables and column types
            ' the XSD defines, rather than inferring them.
            resultDs = New DataSet
            'XSDをDataSetに読み込む
            resultDs.ReadXmlSchema(aStrXsdPath)

            'XMLをDataSetに読み込む
            resultDs.ReadXml(textReader)

            Return resultDs

        Catch ex As Exception
            ' Any schema or data error is rethrown wrapped in BaseException.
            Throw New ZenneNo.Exceptions.BaseException(ex, True)
        Finally
            textReader.Close()
        End Try

    End Function

    ''' <summary>管理バッチを実行</summary>
    Private Function ExecKanriBat() As String
        ' Builds a diagnostic archive: it creates a work folder named after _KekkaFileName, writes
        ' system info, copies files and tables, adds logs and the company name, compresses the
        ' folder, deletes it, and returns the archive path.
        Dim getInfoUtility As New Utility.GetInfoUtility(SharedInfo)

        Dim zipFileFullPath As String
        Dim kanriResult As String = ""
        zipFileFullPath = String.Empty
        Me._KekkaFileName = DateTime.Now.ToString("yyyyMMddHHmmss") & "_" & Me.txtCompanyName.Text

        '***作業用フォルダ作成***
        If Not getInfoUtility.CreateWorkFolder(Me.WorkDirectoryKanriBat(), Me._KekkaFileName) Then
            ' Throws when the work folder cannot be created, so the caller reports the failure.
            Throw New Exception("作業用フォルダの作成に失敗しました。" & Me.WorkDirectoryKanriBat())
        End If

        ' The maximum of 24 matches the number of argument-free WaitWindowSetPgBarMaximum calls
        ' that follow, one after each collection step.
        btnExec1.WaitWindowSetPgBarMaximum(24)

        'pcdata.txt
        getInfoUtility.getInfoShell("cmd", "/c ver", "pcdata.txt")
        ' System information and file listings are written to pcdata.txt; the table copies further
        ' down log to sqllog.txt.
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoShell("cmd", "/c set", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoShell("ipconfig", "/all", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoShell("cscript", "C:\Windows\System32\Printing_Admin_Scripts\ja-JP\prnmngr.vbs -l", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()

        getInfoUtility.getInfoDir(Me.txtInstallPath.Text, "/s", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoCopy(Me.txtInstallPath.Text & "\*.xml", "Apath", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoCopy(Me.txtInstallPath.Text & "\*.txt", "Apath", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDir("%Dpath%", "/s", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoCopy("%Dpath%\UserSetting\*.xml", "DpathUser", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoCopy("%Dpath%\*.xml", "Dpath", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoCopy("%Dpath%\*.txt", "Dpath", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoCopy("%Dpath%\*.log", "Dpath", "pcdata.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        ' Each table is exported to its own CSV file in the work folder.
        getInfoUtility.getInfoDatacopy("m_hanyo_h", "m_hanyo_h.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("m_hanyo_m", "m_hanyo_m.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("m_kyoten", "m_kyoten.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("m_okurijo_waku_h", "m_okurijo_waku_h.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("m_okurijo_waku_m", "m_okurijo_waku_m.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("m_torikomi_henkan", "m_torikomi_henkan.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("l_syuka_siji_imp", "l_syuka_siji_imp.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("l_okurijo_hako", "l_okurijo_hako.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("l_okurijo_hako_m", "l_okurijo_hako_m.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("l_syuka_yotei_strk", "l_syuka_yotei_strk.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()
        getInfoUtility.getInfoDatacopy("t_okurijo_hako", "t_okurijo_hako.csv", "sqllog.txt")
        Me.btnExec1.WaitWindowSetPgBarMaximum()

        ' Also stores the result of one statistics query as its own CSV.
        getInfoUtility.getCsvBySql(Utility.SqlCheckUtility.GetSqlStatisticsByTimeKbn(), "statistics_by_time_kbn.csv")
        Me.btnExec1.WaitWindowSetPgBarMaximum()

        'log
        getInfoUtility.CopyLog(Application.StartupPath & "\log")

        ' The company name is stored in the archive as well as in the archive file name.
        getInfoUtility.CreateFileCompanyName(Me.txtCompanyName.Text)

        '***作業用フォルダ圧縮***
        zipFileFullPath = getInfoUtility.wkFolderArc()

        '***作業用フォルダ削除***
        getInfoUtility.DeleteWorkFolder()

        ' The caller adds this path to kanriListResult, which SendMail attaches and StartMailer
        ' uses to open the folder.
        Return zipFileFullPath
    End Function


   ''' <summary>作業フォルダ移動</summary>
   Private Sub MoveWorkDirectory()
      My.Computer.FileSystem.MoveDirectory(Me.WorkDirectoryKanriBat(), Me.txtInstallPath.Text & "\GetDataSC", True)
   End Sub

   ''' <summary>メール送信</summary>
   Private Function SendMail(ByVal attachments As List(Of String)) As Boolean

      ' Any failure while building or sending the message is caught below, so the caller only sees
      ' False.
      Try
         ' The host comes from the constant; no port or credentials are set on the client.
         Dim smtpClient As New System.Net.Mail.SmtpClient

         Dim suc As New StringBuilder

         Using mess As New MailMessage

            ' The constants are reached through Me, which Visual Basic allows for constants.
            mess.From = New System.Net.Mail.MailAddress(Me.FROM_MAIL_ADDRESS, Me.FROM_MAIL_NAME)

            smtpClient.Host = Me.SMTP_HOST
            mess.Subject = Me.GetMailSubject()
            mess.Body = Me.GetMailBody()
            mess.To.Add(New System.Net.Mail.MailAddress(Me.TO_MAIL_ADDRESS, Me.TO_MAIL_NAME))
            ' Every path in the list becomes an attachment; a path that does not exist throws and
            ' ends in the catch.
            For Each fName As String In attachments
                mess.Attachments.Add(New System.Net.Mail.Attachment(fName))
            Next

            ' The message is logged before Send, so the log records the attempt even if sending
            ' then fails.
            LoggingMail(mess)

            ' Disposing the message at End Using also releases the attachment files.
            smtpClient.Send(mess)
         End Using
      Catch ex As Exception
         ' Each failure gets its own log file named after this method plus a timestamp down to the
         ' millisecond, so repeated failures do not overwrite each other.
         Dim errLogPath As String = Application.StartupPath & "\" & System.Reflection.MethodBase.GetCurrentMethod.Name & "_" & Now.ToString("yyyyMMddHHmmssfff") & ".log"
         Using sw As New StreamWriter(errLogPath, False)
            sw.WriteLine(Utility.LogMessageUtility.GetBaseExceptionInfo(ex, ""))
            sw.Close()
         End Using

         Dim sb As New StringBuilder
         sb.AppendLine("メール送信時にエラーが発生しました。確認してください。")
         sb.AppendLine("※アプリケーションフォルダにエラーログを出力済")
         ZenneNo.Forms.MessageBoxExBase.ShowWarning(sb.ToString())
         ' The warning has already been shown here, and the caller adds its own fatal message
         ' before closing.
         Return False
      End Try

      Return True

   End Function

    ''' <summary>
    ''' Appends one block per message to SendMailLog.log, with recipients, subject, sender, body and
    ''' attachment names.
    ''' </summary>
    Private Sub LoggingMail(ByRef msg As MailMessage)
        ' Opened in append mode, so blocks from earlier runs are kept.
        Dim logPath As String = Application.StartupPath & "\SendMailLog.log"
        Using sw As New StreamWriter(logPath, True)
            sw.WriteLine("---- MAIL START ----")
            sw.WriteLine("処理日時: " & Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))
            For Each a In msg.To
                sw.WriteLine("TO: " & a.DisplayName & "<" & a.Address & ">")
            Next
            For Each a In msg.CC
                sw.WriteLine("CC: " & a.DisplayName & "<" & a.Address & ">")
            Next
            For Each a In msg.Bcc
                sw.WriteLine("BCC: " & a.DisplayName & "<" & a.Address & ">")
            Next
            sw.WriteLine("件名: " & msg.Subject)
            sw.WriteLine("From: " & msg.From.DisplayName & "<" & msg.From.Address & ">")
            sw.WriteLine("本文: ")
            sw.WriteLine(msg.Body)
            If msg.Attachments.Count > 0 Then
                sw.WriteLine("添付ファイル: ")
                For Each a In msg.Attachments
                    sw.WriteLine(a.Name)
                Next
            End If
            sw.WriteLine("---- MAIL E N D ----")
        End Using
    End Sub
    ''' <summary>
    ''' メーラーを起動する
    ''' </summary>
    ''' <param name="attachments">添付ファイルパス一覧</param>
    ''' <remarks></remarks>
    Private Sub StartMailer(ByVal attachments As List(Of String))
        ' Opens the folders holding the attachments, then launches the default mail client with a
        ' mailto link filled with the recipient, subject and body; the user attaches the archive
        ' and sends it by hand.
        Dim sendParam As StringBuilder
        Dim folderPaths As New List(Of String)
        ' Attachments in the same folder open it only once.
        For Each filePath As String In attachments
            Dim dirPath As String = System.IO.Path.GetDirectoryName(filePath)
            If Not folderPaths.Exists(Function(x) x = dirPath) Then
                folderPaths.Add(dirPath)
            End If
        Next
        ' Folders are opened even when NoMail.txt cancels the mail client, so the archive can
        ' still be found.
        For Each folderPath As String In folderPaths
            System.Diagnostics.Process.Start(folderPath)
        Next
        'メール送信オプション
        If System.IO.File.Exists(String.Concat(Application.StartupPath, NO_MAIL_DEBUG)) Then
            LogMessageUtility.InfoMessage("NoMail.txtの指定によりメーラー起動をキャンセルしました", False)
            Return
        End If

        'レジストリに対象エントリが存在するかのチェック
        Try
            ' Without a mailto entry under HKEY_CLASSES_ROOT there is no handler for the link, so
            ' the launch is skipped with a log entry.
            Dim mailtoKey As String = "mailto"
            Dim regKey As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(mailtoKey, False)
            ' The key is opened read-only and closed right away, because only its presence
            ' matters.
            If regKey Is Nothing Then
                LogMessageUtility.InfoMessage("mailtoのレジストリキーが存在しないのでメーラー起動をキャンセルしました", False)
                Return
            End If
            regKey.Close()
        Catch ex As System.Exception
            LogMessageUtility.ErrorMessage("レジストリ参照で例外が発生したのでメーラー起動をキャンセルしました", False)
            LogMessageUtility.ErrorMessage(LogMessageUtility.GetBaseExceptionInfo(ex, ""), False)
            Return
        End Try

        'メール情報の設定
        sendParam = New StringBuilder
        'メーラー起動パラメタを設定
        sendParam.Append("mailto:")
        ' The recipient goes in unescaped; subject and body are escaped below.
        sendParam.Append(Me.TO_MAIL_ADDRESS)

        '件名      
        sendParam.Append("?subject=")
        ' The subject contains the company name typed by the user, so it is escaped as data.
        sendParam.Append(Uri.EscapeDataString(GetMailSubject()))

        '本文設定
        sendParam.Append("&body=")
        sendParam.Append(Uri.EscapeDataString(GetMailBody()))

        ' The full link, including the escaped body, is written to the log.
        LogMessageUtility.InfoMessage("メーラー起動パラメータ: " & sendParam.ToString(), False)
        Try
            ' Subject and body are already encoded with EscapeDataString, so '&', '?' and '#'
            ' in the company name or body stay part of the text.
            System.Diagnostics.Process.Start(sendParam.ToString())
        Catch ex As System.ComponentModel.Win32Exception
            ' A Win32Exception, such as when no program can handle the link, is logged and the run
            ' continues to its normal end.
            LogMessageUtility.ErrorMessage(LogMessageUtility.GetBaseExceptionInfo(ex, ""), False)
        Catch ex As System.Exception
            ' Other exceptions propagate to btnExec1_Click, which does not catch around this call.
            Throw
        End Try
    End Sub
End Class

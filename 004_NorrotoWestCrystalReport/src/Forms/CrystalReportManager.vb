' Manages printing of Crystal Reports with printer settings stored per access key in an XML file.
' Preview and Print first run PrintInit, which checks the key and loads the stored settings
' through ReadPrintSetting. It checks them against the printers installed on the machine and opens
' the print dialog to set them again when they are missing or no longer match. The resulting
' printer, paper size, paper source, orientation and margins are then written into the report's
' PrintOptions. The loaded settings live in the shared _readPrintSetting object, and _previewRpt
' holds the report while a preview window is open so that printing from that window reaches
' PrintForDialog.
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms
Imports ZenneNo.Forms
Imports ZenneNo.Intfs
Imports ZenneNo.Print
Imports ZenneNo.Utility
Imports Norroto.West.CrystalReport.EnumType
Imports System.Text
Imports System.IO

Namespace Forms

  ''' <summary>
  ''' クリスタルレポート印刷管理クラス
  ''' </summary>
  ''' <remarks></remarks>
  <System.Drawing.ToolboxBitmap(GetType(CrystalReportViewer))> _
  Public Class CrystalReportManager
    Inherits System.ComponentModel.Component
    Implements IPrintOrderDialogMngArgs

#Region "プロパティデフォルト値定数"

    ''' <summary>
    ''' Each initial value here must match the DefaultValue attribute of its property, or the
    ''' designer will treat the default as a changed value and serialize it.
    ''' </summary>
    Private _settingModePaperSize As CrptPrintSettingType = CrptPrintSettingType.PrinterDefault
    Private _settingModePaperSource As CrptPrintSettingType = CrptPrintSettingType.PrinterDefault
    Private _settingModePaperOrientation As Boolean = False
    Private _settingModePaperMargin As Boolean = False
    Private _programPaperSize As PaperSize = PaperSize.DefaultPaperSize
    Private _programPaperSource As PaperSource = PaperSource.Auto
    Private _programPaperOrientation As CrptPaperOrientation = CrptPaperOrientation.Tate
    Private _printSettingAccessKey As String = ""
    Private _printSettingSaveDirMode As PrintSettingSaveDirModeList = PrintSettingSaveDirModeList.LocalApplicationData
    Private _printSettingSaveDir As String = ""
    Private _printSettingSaveFilePf As String = "PrintInfo"
    Private _replacePrinterNameToFind As String = ""
    ''' <summary>
    ''' Nothing, not an empty string, is the default, because MyPrintSettingDeSerialize uses Nothing
    ''' to mean the replacement text should be picked automatically from the installed printer
    ''' names.
    ''' </summary>
    Private _replacePrinterNameToText As String = Nothing
    Private _isPrintStartMsg As Boolean = True
    Private _isPrintEndMsg As Boolean = True
    Private _isPrintStartMsgBtnYes As Boolean = True
    Private _showPrintOrderDialog As Boolean = True
    Private _printSettingSubTitle As String = ""
    ''' <summary>
    ''' Number of report margin units per centimetre, used only by GetMarginSize.
    ''' </summary>
    Private _marginValue As Integer = 567

#End Region

#Region "印刷設定プロパティ"

    ''' <summary>
    ''' When this is PrinterDefault, ReadPrintSetting overwrites the stored paper size with the
    ''' default paper size of the selected printer each time it reads the settings.
    ''' </summary>
    <ComponentModel.Category("Extend - 設定方法")> _
    <Description("用紙サイズの設定方法を選択します。")> _
    <DefaultValue(GetType(CrptPrintSettingType), "PrinterDefault")> _
    <Browsable(True)> _
    Public Property SettingModePaperSize() As CrptPrintSettingType
      Get
        Return _settingModePaperSize
      End Get
      Set(ByVal value As CrptPrintSettingType)
        _settingModePaperSize = value
      End Set
    End Property

    <ComponentModel.Category("Extend - 設定方法")> _
    <Description("給紙方法の設定方法を選択します。")> _
    <DefaultValue(GetType(CrptPrintSettingType), "PrinterDefault")> _
    <Browsable(True)> _
    Public Property SettingModePaperSource() As CrptPrintSettingType
      Get
        Return _settingModePaperSource
      End Get
      Set(ByVal value As CrptPrintSettingType)
        _settingModePaperSource = value
      End Set
    End Property

    ''' <summary>
    ''' When this is False, ReadPrintSetting always replaces the stored orientation with
    ''' ProgramPaperOrientation, so a saved user choice has no effect.
    ''' </summary>
    <ComponentModel.Category("Extend - 設定方法")> _
    <Description("印刷の向きの設定方法を選択します。ユーザーが変更可能とする場合はTrueを設定します")> _
    <DefaultValue(False)> _
    <Browsable(True)> _
    Public Property SettingModePaperOrientation() As Boolean
      Get
        Return _settingModePaperOrientation
      End Get
      Set(ByVal value As Boolean)
        _settingModePaperOrientation = value
      End Set
    End Property

    <ComponentModel.Category("Extend - 設定方法")> _
    <Description("余白の設定方法を選択します。ユーザーが変更可能とする場合はTrueを設定します")> _
    <DefaultValue(False)> _
    <Browsable(True)> _
    Public Property SettingModePaperMargin() As Boolean
      Get
        Return _settingModePaperMargin
      End Get
      Set(ByVal value As Boolean)
        _settingModePaperMargin = value
      End Set
    End Property

    <ComponentModel.Category("Extend - プログラムからの固定設定")> _
    <Description("[ SettingModePaperSize = Program ]を指定された場合に使用される用紙サイズを設定します")> _
    <DefaultValue(GetType(PaperSize), "DefaultPaperSize")> _
    <Browsable(True)> _
    Public Property ProgramPaperSize() As PaperSize
      Get
        Return _programPaperSize
      End Get
      Set(ByVal value As CrystalDecisions.Shared.PaperSize)
        _programPaperSize = value
      End Set
    End Property

    <ComponentModel.Category("Extend - プログラムからの固定設定")> _
    <Description("[ SettingModePaperSize = Program ]を指定された場合に使用される給紙方法を設定します")> _
    <DefaultValue(GetType(PaperSource), "Auto")> _
    <Browsable(True)> _
    Public Property ProgramPaperSource() As PaperSource
      Get
        Return _programPaperSource
      End Get
      Set(ByVal value As PaperSource)
        _programPaperSource = value
      End Set
    End Property

    <ComponentModel.Category("Extend - プログラムからの固定設定")> _
    <Description("初期値として使用される印刷の向きを設定します。")> _
    <DefaultValue(GetType(CrptPaperOrientation), "Tate")> _
    <Browsable(True)> _
    Public Property ProgramPaperOrientation() As CrptPaperOrientation
      Get
        Return _programPaperOrientation
      End Get
      Set(ByVal value As CrptPaperOrientation)
        _programPaperOrientation = value
      End Set
    End Property

    ''' <summary>
    ''' Part of the settings file name, and PrintInit and ShowPrintDialog refuse to run while it is
    ''' empty; for example, the prefix "PrintInfo" with the key "Sales" gives PrintInfoSales.xml.
    ''' </summary>
    <ComponentModel.Category("Extend - 保存設定")> _
    <Description("印刷設定の保存情報へのアクセスキーを設定します。この文字列を使用して印刷設定情報の保存、読込を行います。")> _
    <DefaultValue("")> _
    <Browsable(True)> _
    Public Property PrintSettingAccessKey() As String
      Get
        Return _printSettingAccessKey
      End Get
      Set(ByVal value As String)
        _printSettingAccessKey = value
      End Set
    End Property

    ''' <summary>印刷設定情報を保存するフォルダが置かれる場所を設定します</summary>
    Public Enum PrintSettingSaveDirModeList
      ''' <summary>設定されたフォルダへのパスを指定する場合を選択します</summary>
      Normal
      ''' <summary>該当ユーザのアプリケーションデータフォルダ(\Application Data)を指定する場合を選択します</summary>
      ApplicationData
      ''' <summary>該当ユーザのアプリケーションデータフォルダ(\Local Settings\Application Data)を指定する場合を選択します</summary>
      LocalApplicationData
      ''' <summary>自身のプログラムが置かれているフォルダを指定する場合を選択します</summary>
      MyProgram
      ''' <summary>Normal の別名</summary>
      CustomAbsolute = Normal
      ''' <summary>ApplicationData の別名</summary>
      SpecialFolderApplicationData = ApplicationData
      ''' <summary>LocalApplicationData の別名</summary>
      SpecialFolderLocalApplicationData = LocalApplicationData
      ''' <summary>MyProgram の別名</summary>
      ApplicationStartUpPath = MyProgram
    End Enum

    <ComponentModel.Category("Extend - 保存設定")> _
    <Description("印刷設定保存先フォルダのモードを設定します。ここで...UserName\Local Settings\Application Dataなどを保存先として指定できます。")> _
    <DefaultValue(GetType(PrintSettingSaveDirModeList), "LocalApplicationData")> _
    <Browsable(True)> _
    Public Overridable Property PrintSettingSaveDirMode() As PrintSettingSaveDirModeList
      Get
        Return _printSettingSaveDirMode
      End Get
      Set(ByVal value As PrintSettingSaveDirModeList)
        _printSettingSaveDirMode = value
      End Set
    End Property

    <ComponentModel.Category("Extend - 保存設定")> _
    <Description("印刷設定の保存先フォルダのパス(ファイル名含まず)を設定します。相対パスでの設定も可能です。Ex.[ .\Sample ]と指定するとカレント直下のSampleフォルダが保存先となります。")> _
    <DefaultValue("")> _
    <Browsable(True)> _
    Public Overridable Property PrintSettingSaveDir() As String
      Get
        Return _printSettingSaveDir
      End Get
      Set(ByVal value As String)
        _printSettingSaveDir = value
      End Set
    End Property

    <ComponentModel.Category("Extend - 保存設定")> _
    <Description("印刷設定の保存先ファイル名のプリフィックスを指定します。実際に保存されるファイル名は、[ PrintSettingSaveFilePf ]プロパティ + [ PrintSettingAccessKey ]プロパティ + [ .xml ]です。")> _
    <DefaultValue("PrintInfo")> _
    <Browsable(True)> _
    Public Property PrintSettingSaveFilePf() As String
      Get
        Return _printSettingSaveFilePf
      End Get
      Set(ByVal value As String)
        _printSettingSaveFilePf = value
      End Set
    End Property

    ''' <summary>
    ''' The value is used as a .NET regular expression pattern, and it is applied to the stored
    ''' printer name only after the settings have been loaded from the file.
    ''' </summary>
    <ComponentModel.Category("Extend - 保存設定")> _
    <Description("[ 正規表現 ] 主に公開アプリケーションなどで「リダイレクトされた･･･」などの文字列を考慮するために使用します。このプロパティに指定された文字は、[ ReplacePrinterNameToText ]で指定された文字又は、デフォルトのプリンタ名一覧から類似した名称を自動選別した内容で置き換えられます。")> _
    <DefaultValue("")> _
    <Browsable(True)> _
    Public Property ReplacePrinterNameToFind() As String
      Get
        Return _replacePrinterNameToFind
      End Get
      Set(ByVal value As String)
        _replacePrinterNameToFind = value
      End Set
    End Property

    <ComponentModel.Category("Extend - 保存設定")> _
    <Description("ReplacePrinterNameToFindで見つかったプリンタ名の置換文字を指定します。")> _
    <DefaultValue(CType(Nothing, String))> _
    <Browsable(True)> _
    Public Property ReplacePrinterNameToText() As String
      Get
        Return _replacePrinterNameToText
      End Get
      Set(ByVal value As String)
        _replacePrinterNameToText = value
      End Set
    End Property

    <ComponentModel.Category("Extend - 動作")> _
    <Description("印字開始時に自動的にメッセージを表示する場合はTrueを設定してください")> _
    <DefaultValue(True)> _
    <Browsable(True)> _
    Public Property IsPrintStartMsg() As Boolean
      Get
        Return _isPrintStartMsg
      End Get
      Set(ByVal value As Boolean)
        _isPrintStartMsg = value
      End Set
    End Property

    <ComponentModel.Category("Extend - 動作")> _
    <Description("印字終了時に自動的にメッセージを表示する場合はTrueを設定してください")> _
    <DefaultValue(True)> _
    <Browsable(True)> _
    Public Property IsPrintEndMsg() As Boolean
      Get
        Return _isPrintEndMsg
      End Get
      Set(ByVal value As Boolean)
        _isPrintEndMsg = value
      End Set
    End Property

    <ComponentModel.Category("Extend - 動作")> _
    <Description("印字開始時のメッセージボタンで[ はい ]を標準で選択する場合はTrueを設定してください")> _
    <DefaultValue(True)> _
    <Browsable(True)> _
    Public Property IsPrintStartMsgBtnYes() As Boolean
      Get
        Return _isPrintStartMsgBtnYes
      End Get
      Set(ByVal value As Boolean)
        _isPrintStartMsgBtnYes = value
      End Set
    End Property

    <ComponentModel.Category("Extend - 動作")> _
    <Description("プレビューからの印字時に印刷オプション画面を表示する場合はTrueを設定してください")> _
    <DefaultValue(True)> _
    <Browsable(True)> _
    Public Overridable Property ShowPrintOrderDialog() As Boolean _
    Implements IPrintOrderDialogMngArgs.ShowPrintOrderDialog
      Get
        Return _showPrintOrderDialog
      End Get
      Set(ByVal value As Boolean)
        _showPrintOrderDialog = value
      End Set
    End Property

    <ComponentModel.Category("Extend - その他")> _
    <Description("印刷設定画面にサブタイトルを設定します")> _
    <DefaultValue("")> _
    <Browsable(True)> _
    Public Property PrintSettingSubTitle() As String
      Get
        Return _printSettingSubTitle
      End Get
      Set(ByVal value As String)
        _printSettingSubTitle = value
      End Set
    End Property

    <ComponentModel.Category("Extend - その他")> _
    <Description("余白１cmあたりの数値を設定します。このプロパティはレポートの余白単位が不明のため仕方なく実装している内容です。")> _
    <DefaultValue(567)> _
    <Browsable(True)> _
    Public Overridable Property MarginValue() As Integer
      Get
        Return _marginValue
      End Get
      Set(ByVal value As Integer)
        _marginValue = value
      End Set
    End Property

#End Region

#Region "内部使用プロパティ"

    ''' <summary>
    ''' Returns the printer name from whatever settings were loaded or set most recently, so it
    ''' reflects the last read or dialog result and not a live query.
    ''' </summary>
    Public ReadOnly Property PrinterName As String _
    Implements IPrintOrderDialogMngArgs.PrinterName
      Get
        Return _readPrintSetting.MyPrinterName
      End Get
    End Property

    ''' <summary>
    ''' Called back through the dialog interface while a preview is open, so _previewRpt is the
    ''' report currently shown; the copies, collation and page range come from the print order
    ''' dialog.
    ''' </summary>
    Public Function PrintForDialog(ByVal setting As PrintOrderSetting) _
    As Boolean Implements IPrintOrderDialogMngArgs.PrintForDialog
      With setting
        Return Me.Print(_previewRpt, .NCopies, .isCollated, .OrderPageStart, .OrderPageEnd)
      End With
    End Function

    ''' <summary>
    ''' Shared by every method below; MyPrintSettingDeSerialize replaces this object outright, while
    ''' the print dialog receives it by reference.
    ''' </summary>
    Protected _readPrintSetting As New CrystalReportPrintSetting

#End Region

#Region "public methods"

    ''' <summary>
    ''' Set only for as long as the preview window is modal, so that PrintForDialog can print the
    ''' report being previewed.
    ''' </summary>
    Dim _previewRpt As ReportClass = Nothing

    ''' <summary>クリスタルレポートをプレビューする</summary>
    ''' <remarks></remarks>
    Public Function Preview(ByVal rpt As CrystalDecisions.CrystalReports.Engine.ReportClass) _
    As Boolean

      Return Me.Preview(rpt, Nothing)
    End Function

    ''' <summary>クリスタルレポートをプレビューする</summary>
    ''' <param name="data">Gridへソースを表示する場合にそのデータソースを渡す。</param>
    ''' <remarks></remarks>
    Public Function Preview(ByVal rpt As CrystalDecisions.CrystalReports.Engine.ReportClass, ByVal data As IEnumerable) _
    As Boolean

      ' Printer settings are applied before the viewer opens, so the preview is laid out for the
      ' configured printer and paper; if the user cancels setup, no window is shown.
      If Not PrintInit(rpt) Then
        Return False
      End If

      Using f As New CrystalReportViewForm()
        f.rptViewer.ReportSource = rpt
        ' Must be assigned before ShowDialog, because printing from inside the viewer goes back
        ' through PrintForDialog, which reads this field.
        _previewRpt = rpt

        f.ReportManager = Me

        If (Not data Is Nothing) Then
          f.SetGridViewDataSource(data)
        End If
        f.ShowDialog()

        ' Cleared once the modal window closes, so a later PrintForDialog call cannot reach a
        ' report that is no longer shown.
        _previewRpt = Nothing
      End Using
      Return True
    End Function

    ''' <summary>クリスタルレポートを印刷する</summary>
    ''' <remarks></remarks>
    Public Function Print(ByVal rpt As CrystalDecisions.CrystalReports.Engine.ReportClass) As Boolean
      ' Prints one collated copy, and the page range 0 to 0 tells Crystal Reports to print all
      ' pages.
      Return Me.Print(rpt, 1, True, 0, 0)
    End Function

    ''' <summary>クリスタルレポートを印刷する</summary>
    ''' <remarks></remarks>
    Public Function Print(ByVal rpt As CrystalDecisions.CrystalReports.Engine.ReportClass, _
                          ByVal nCopies As Integer, _
                          ByVal collated As Boolean, _
                          ByVal startPageN As Integer, _
                          ByVal endPageN As Integer) _
    As Boolean


      ' The confirmation comes before PrintInit, so answering No skips both the settings check and
      ' any setup dialog.
      If Me.IsPrintStartMsg Then
        Dim ret As Windows.Forms.DialogResult = _
          MessageBoxExBase.ShowQues( _
            Core.EnumType.MsgEnumQuestion.PrintExec, _
            Not Me.IsPrintStartMsgBtnYes)
        If (ret = DialogResult.No) Then Return False
      End If

      ' PrintInit reads the settings with re-setting enabled, so missing or outdated settings send
      ' the user to the print dialog before anything is printed.
      If Not PrintInit(rpt) Then
        Return False
      End If

      rpt.PrintToPrinter(nCopies, collated, startPageN, endPageN)

      If Me.IsPrintEndMsg Then
        MessageBoxExBase.ShowInformation( _
            Core.EnumType.MsgEnumInformation.PrintEnd)
      End If

      Return True
    End Function

    ''' <summary>印刷設定ダイアログを表示する</summary>
    ''' <remarks></remarks>
    Public Function ShowPrintDialog() As Boolean Implements IPrintOrderDialogMngArgs.ShowPrintDialog
      ' The access key is checked first because the settings file name is built from it.
      If Not CheckAccessKey() Then
        Return False
      End If

      ' Loads the stored settings so the dialog opens with the previous choices; the silent, no
      ' re-setting mode keeps a failed read here from prompting again, and the dialog opens either
      ' way.
      ReadPrintSetting(False, False)

      ' The dialog receives the shared settings object, which is what MyPrintSettingSerialize
      ' writes out after OK.
      Using f As New CrystalReportPrintDialog(_readPrintSetting)
        f.SettingModePaperSize = SettingModePaperSize
        f.SettingModePaperSource = SettingModePaperSource
        f.SettingModePaperOrientation = SettingModePaperOrientation
        f.SettingModePaperMargin = SettingModePaperMargin
        f.ProgramPaperSize = ProgramPaperSize
        f.ProgramPaperSource = ProgramPaperSource
        f.ProgramPaperOrientation = ProgramPaperOrientation

        If (_printSettingSubTitle.Length > 0) Then
          ' The subtitle is wrapped in full-width parentheses and added to the dialog caption,
          ' e.g. "印刷設定（月次）".
          f.Text = f.Text & "（" & _printSettingSubTitle & "）"
        End If

        ' Cancelling leaves the file untouched and returns False, which TryPrintSetting reports as
        ' having no printer configured.
        If f.ShowDialog() <> DialogResult.OK Then
          Return False
        End If
      End Using

      MyPrintSettingSerialize()

      Return True
    End Function

#End Region

#Region "private methods"

    ''' <summary>
    ''' Returns the folder for the settings file, or an empty string when Normal mode has no folder
    ''' set; callers read the empty string as the program folder.
    ''' </summary>
    Private Function MyPrintSettingDirPath() As String
      Dim p As String = ""

      ' The current directory is set to the program folder first, so relative paths passed to
      ' GetFullPath, such as .\Sample, resolve there and not wherever the process was started.
      Environment.CurrentDirectory = Application.StartupPath
      Select Case _printSettingSaveDirMode
        Case PrintSettingSaveDirModeList.Normal
          '絶対、相対のどちらでもOK
          ' An empty value stores the file in the program folder.
          If Me.PrintSettingSaveDir = "" Then Return ""
          Return Path.GetFullPath(Me.PrintSettingSaveDir)
        Case PrintSettingSaveDirModeList.ApplicationData
          p = SharedApplication.GetSpFolderApplicationData()
        Case PrintSettingSaveDirModeList.LocalApplicationData
          p = SharedApplication.GetSpFolderLocalApplicationData()
        Case PrintSettingSaveDirModeList.MyProgram
          p = Application.StartupPath
      End Select

      ' In the special-folder and program modes, PrintSettingSaveDir is treated as a subfolder
      ' under the base folder, e.g. the program folder plus "Data" gives ...\Data.
      Return Path.GetFullPath(p & "\" & Me.PrintSettingSaveDir)
    End Function

    Private Function MyPrintSettingFullPath() As String
      Dim dirPath As String = MyPrintSettingDirPath()
      ' The empty result falls back to the bare file name, which GetFullPath resolves against the
      ' current directory that MyPrintSettingDirPath has just set to the program folder.
      If dirPath = "" Then Return Path.GetFullPath(MyPrintSettingFileName())
      Return dirPath & "\" & MyPrintSettingFileName()
    End Function

    Private Function MyPrintSettingFileName() As String
      '印刷情報設定保存ファイル名
      Return Me.PrintSettingSaveFilePf & Me.PrintSettingAccessKey & ".xml"
    End Function

    ''' <summary>
    ''' Checks that the settings folder exists and shows an error if it does not; the folder is
    ''' never created here, and the empty-path case counts as existing.
    ''' </summary>
    Private Function ExistsPrintSettingSaveDir() As Boolean
      '保存先固定
      If (Not MyPrintSettingDirPath() = "" AndAlso _
          Not IO.Directory.Exists(MyPrintSettingDirPath())) Then

        Dim incorrectPathMsg As New StringBuilder
        With incorrectPathMsg
          .Append("プリンタ情報の設定保存先が見つかりません。").Append(vbCrLf)
          .Append("保存先のパスが正しいか確認してください。").Append(vbCrLf)
          .Append(vbCrLf)
          .Append("保存先のパス：").Append(MyPrintSettingDirPath)
        End With

        MessageBox.Show(incorrectPathMsg.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
      End If
      Return True
    End Function

    ''' <summary>
    ''' Fills _readPrintSetting and checks it, handing each failure to TryPrintSetting, which either
    ''' gives up or sets everything again through the dialog. isReSetting allows that dialog, and
    ''' isMsg shows the failure message when it is not allowed.
    ''' </summary>
    Private Function ReadPrintSetting(ByVal isReSetting As Boolean, _
                                      ByVal isMsg As Boolean) As Boolean

      ' Marked as not read, so the flag stays False if the dialog has to fill in new settings.
      _readPrintSetting.IsReadComplete = False

      ' A missing file and an unreadable file are handled the same way; if the re-setting
      ' succeeds, the checks below run on the values entered in the dialog.
      If Not IO.File.Exists(MyPrintSettingFullPath()) OrElse Not MyPrintSettingDeSerialize() Then
        If Not TryPrintSetting(isReSetting, isMsg) Then Return False
      End If


      ' Looks for an installed printer whose name exactly equals the stored name; the comparison
      ' runs when ElementAtOrDefault enumerates the query below.
      Dim findPri = _
        (From p In Printing.PrinterSettings.InstalledPrinters.Cast(Of Object) _
         Where p.ToString() = _readPrintSetting.MyPrinterName)

      If findPri Is Nothing OrElse _
        (findPri.ElementAtOrDefault(0) Is Nothing OrElse _
         findPri.ElementAtOrDefault(0).ToString <> _readPrintSetting.MyPrinterName) Then
        If Not TryPrintSetting(isReSetting, isMsg) Then Return False
      End If

      With _readPrintSetting
        ' A PrintDocument pointed at the chosen printer provides that printer's default paper size
        ' and source as RawKind values, and these replace the stored ones when the mode is
        ' PrinterDefault.
        Using prt As New Printing.PrintDocument
          prt.PrinterSettings.PrinterName = .MyPrinterName
          If SettingModePaperSize = CrptPrintSettingType.PrinterDefault Then
            .MyPaperSize = prt.DefaultPageSettings.PaperSize.RawKind
          End If
          If SettingModePaperSource = CrptPrintSettingType.PrinterDefault Then
            .MyPaperSource = prt.DefaultPageSettings.PaperSource.RawKind
          End If
        End Using
      End With

      If Not SettingModePaperOrientation Then
        _readPrintSetting.MyPaperOrientation = ProgramPaperOrientation
      End If

      ' The final check also covers values just taken from the printer defaults, so the name and
      ' RawKind pairs must still match entries on the printer.
      If Not ExistsPrintInfo() Then
        If Not TryPrintSetting(isReSetting, isMsg) Then Return False
      End If

      Return True
    End Function

    ''' <summary>
    ''' Returns False right away when re-setting is not allowed; otherwise it explains why, opens
    ''' the print dialog and returns True only when the user confirms with OK.
    ''' </summary>
    Private Function TryPrintSetting(ByVal isReSetting As Boolean, _
                                     ByVal isMsg As Boolean) As Boolean

      If Not isReSetting Then
        If isMsg Then
          Dim infoMsg As New StringBuilder
          With infoMsg
            .Append("印刷設定情報の読み取りに失敗しました。").Append(vbCrLf)
            .Append(vbCrLf)
            .Append("[ 原因 ]").Append(vbCrLf)
            .Append("・初回設定のため、読み込みファイルが存在しない").Append(vbCrLf)
            .Append("・前回の読み込みファイルが存在しない又は破損している").Append(vbCrLf)
            .Append("・前回の設定情報とプリンタなどの設定情報が異なっている(指定プリンタが削除されたなど)").Append(vbCrLf)
            .Append(vbCrLf)
            .Append("保存パス：").Append(MyPrintSettingFullPath())
          End With

          MessageBox.Show(infoMsg.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Return False
      End If

      Dim reSettingMsg As New StringBuilder
      With reSettingMsg
        .Append("設定ファイルの読み込みに失敗しました。").Append(vbCrLf)
        .Append(vbCrLf)
        .Append("[ 原因 ]").Append(vbCrLf)
        .Append("・初回設定のため、読み込みファイルが存在しない").Append(vbCrLf)
        .Append("・前回の読み込みファイルが存在しない又は破損している").Append(vbCrLf)
        .Append("・前回の設定情報とプリンタなどの設定情報が異なっている(指定プリンタが削除されたなど)").Append(vbCrLf)
        .Append(vbCrLf)
        .Append("新しく設定を読み込むため、使用するプリンタ情報を設定してください。")
      End With

      MessageBox.Show(reSettingMsg.ToString(), "プリンタ設定", MessageBoxButtons.OK, MessageBoxIcon.Information)

      ' Cleared again before the dialog, because the nested ShowPrintDialog call reads the
      ' settings once more.
      _readPrintSetting.IsReadComplete = False
      If Not ShowPrintDialog() Then
        Dim errMsg As New StringBuilder
        With errMsg
          .Append("使用するプリンタが設定されていないため処理を中断します。")
        End With

        MessageBox.Show(errMsg.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
      End If

      Return True
    End Function

    ''' <summary>
    ''' Every read, write and print path depends on a non-empty key, because the key becomes part of
    ''' the settings file name.
    ''' </summary>
    Private Function CheckAccessKey() As Boolean
      If PrintSettingAccessKey = "" Then
        Dim accessKeyMsg As New StringBuilder
        With accessKeyMsg
          .Append("印刷設定へのアクセスキー[ PrintSettingAccessKeyプロパティ ]が設定されていません。").Append(vbCrLf)
          .Append("アクセスキーに値を設定してください。")
        End With

        MessageBox.Show(accessKeyMsg.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
      End If
      Return True
    End Function

    Private Function MyPrintSettingSerialize() As Boolean
      ' Does nothing unless the folder exists, showing the error from ExistsPrintSettingSaveDir.
      If Not ExistsPrintSettingSaveDir() Then Return False

      '印刷設定保存
      SharedIO.XmlSerialize(Me.MyPrintSettingFullPath(), GetType(CrystalReportPrintSetting), _readPrintSetting)
      Return True
    End Function

    ''' <summary>
    ''' Returns False when the folder is missing or deserialization throws; any exception leaves the
    ''' previous _readPrintSetting object in place.
    ''' </summary>
    Private Function MyPrintSettingDeSerialize() As Boolean
      If Not ExistsPrintSettingSaveDir() Then Return False

      Try
        '印刷設定読込
        _readPrintSetting = _
          CType( _
        SharedIO.XmlDeSerialize(Me.MyPrintSettingFullPath(), GetType(CrystalReportPrintSetting)), _
        CrystalReportPrintSetting)

      Catch ex As Exception
        Return False
      End Try

      ' Runs only after a successful load, so the name entered in the dialog is never rewritten.
      If _replacePrinterNameToFind <> "" Then
        Dim r As New Text.RegularExpressions.Regex(_replacePrinterNameToFind)
        Dim newValue As String = _replacePrinterNameToText

        ' With no replacement text set, the text matched in the first installed printer name that
        ' matches the pattern is used. For example, the pattern Class\d+ with the stored name
        ' "Printer Class001" and the installed name "Printer Class007" gives "Printer Class007".
        If (newValue Is Nothing) Then
          newValue = ""

          ' 仕方ないので以下のルールを適用。
          ' 例えば RICOH APSPC RPCS Class001　と　RICOH APSPC RPCS 　があったとすると
          ' リスト上部に表示される名前を優先
          ' これでうまくいかない場合は、ReplacePrinterNameToText　にテキストを設定してもらいます
          Dim printerNames As List(Of Object) = (From p In Printing.PrinterSettings.InstalledPrinters.Cast(Of Object)).ToList()
          Dim findPri As Text.RegularExpressions.Match
          For Each prn As Object In printerNames
            findPri = r.Match(prn.ToString)
            If (findPri.Success) Then
              newValue = findPri.Value
              Exit For
            End If
          Next
        End If

        ' If no installed printer matches, newValue stays empty and the matched part is simply
        ' removed from the stored name.
        _readPrintSetting.MyPrinterName = r.Replace(_readPrintSetting.MyPrinterName, newValue)
      End If
      Return True
    End Function

    ''' <summary>
    ''' Confirms that the stored printer is installed and that it offers a paper size and a paper
    ''' source whose names and RawKind values both match the stored ones; any mismatch returns False
    ''' so that setup runs again.
    ''' </summary>
    Private Function ExistsPrintInfo() As Boolean
      Dim isExistsPrinter As Boolean = False

      '該当のプリンタがインストールされているか確認
      For Each prnName As String In Printing.PrinterSettings.InstalledPrinters
        If _readPrintSetting.MyPrinterName = prnName Then
          isExistsPrinter = True
          Exit For
        End If
      Next

      If Not isExistsPrinter Then
        '指定プリンタが存在しないため再設定
        Return False
      End If

      '該当の給紙情報確認
      Dim isExistsPaperSize As Boolean = False
      Using prt As New Printing.PrintDocument
        prt.PrinterSettings.PrinterName = _readPrintSetting.MyPrinterName

        ' A paper size counts only when its name and its RawKind both match, so a size with a
        ' matching name but a different kind fails.
        For Each p As Printing.PaperSize In prt.PrinterSettings.PaperSizes
          If (_readPrintSetting.MyPaperSizeName = p.PaperName AndAlso _
            _readPrintSetting.MyPaperSize = p.RawKind) Then
            isExistsPaperSize = True
            Exit For
          End If
        Next
      End Using

      If Not isExistsPaperSize Then
        '指定用紙情報が存在しないため再設定
        Return False
      End If

      '該当の給紙方法情報確認
      Dim isExistsPaperSource As Boolean = False
      Using prt As New Printing.PrintDocument

        prt.PrinterSettings.PrinterName = _readPrintSetting.MyPrinterName

        For Each p As Printing.PaperSource In prt.PrinterSettings.PaperSources
          If (_readPrintSetting.MyPaperSourceName = p.SourceName AndAlso _
            _readPrintSetting.MyPaperSource = p.RawKind) Then
            isExistsPaperSource = True
            Exit For
          End If
        Next
      End Using
      If Not isExistsPaperSource Then
        '指定給紙方法が存在しないため再設定
        Return False
      End If

      Return True
    End Function

    ''' <summary>
    ''' Applies the loaded settings to the report; it returns False before touching the report if
    ''' the key is missing or the settings cannot be read or set again.
    ''' </summary>
    Private Function PrintInit(ByVal rpt As CrystalDecisions.CrystalReports.Engine.ReportClass) As Boolean
      If Not CheckAccessKey() Then
        Return False
      End If

      If Not ReadPrintSetting(True, True) Then
        Return False
      End If

      'プリンタ名設定
      rpt.PrintOptions.PrinterName = _readPrintSetting.MyPrinterName

      '用紙サイズ設定
      rpt.PrintOptions.PaperSize = CType(_readPrintSetting.MyPaperSize, CrystalDecisions.Shared.PaperSize)

      '給紙方法設定
      rpt.PrintOptions.PaperSource = CType(_readPrintSetting.MyPaperSource, CrystalDecisions.Shared.PaperSource)
      ' For a custom tray the enumerated PaperSource value alone is not enough, so the tray is
      ' found by name and passed as a CustomPaperSource that carries the stored RawKind.
      Using prt As New Printing.PrintDocument
        prt.PrinterSettings.PrinterName = _readPrintSetting.MyPrinterName

        For Each p As Object In prt.PrinterSettings.PaperSources
          Dim ps As Printing.PaperSource = CType(p, Printing.PaperSource)

          If ps.SourceName = _readPrintSetting.MyPaperSourceName Then
            If (ps.Kind = Printing.PaperSourceKind.Custom) Then
              Dim ps2 As New Printing.PaperSource
              ps2.RawKind = _readPrintSetting.MyPaperSource
              ps2.SourceName = _readPrintSetting.MyPaperSourceName

              rpt.PrintOptions.CustomPaperSource = ps2
            End If
            '該当なしなら上方指定どおりの設定
            Exit For
          End If
        Next

      End Using

      '用紙の向き設定
      If _readPrintSetting.MyPaperOrientation = CrptPaperOrientation.Tate Then
        rpt.PrintOptions.PaperOrientation = PaperOrientation.Portrait
      Else
        rpt.PrintOptions.PaperOrientation = PaperOrientation.Landscape
      End If

      '余白設定
      If _readPrintSetting.MyPaperUseMargin Then
        ' The margins are read from the report, changed and applied again as a whole through
        ' ApplyPageMargins.
        Dim margins As PageMargins = rpt.PrintOptions.PageMargins
        With margins
          .leftMargin = GetMarginSize(_readPrintSetting.MyPageMarginLeft)
          .rightMargin = GetMarginSize(_readPrintSetting.MyPageMarginRight)
          .topMargin = GetMarginSize(_readPrintSetting.MyPageMarginTop)
          .bottomMargin = GetMarginSize(_readPrintSetting.MyPageMarginBottom)
        End With
        rpt.PrintOptions.ApplyPageMargins(margins)
      End If

      Return True
    End Function

    ''' <summary>
    ''' The calculation is done in Decimal, and Convert.ToInt32 rounds to the nearest whole number,
    ''' with exact halves going to the even number. With 567, an input of 100 gives 567, 10 gives
    ''' 56.7 and so 57, and 250 gives 1417.5 and so 1418.
    ''' </summary>
    Private Function GetMarginSize(ByVal mm As Integer) As Integer
      Return Convert.ToInt32(_marginValue * 0.01D * mm) '計算結果
    End Function

#End Region

  End Class

End Namespace

' Extends the Crystal Reports manager for invoice output. It sets the default print-setting
' folder, writes a first-run printer setting file, and forces one-sided printing before print or
' preview. SetDefaultPrinterXML gets its path from MyPrintSettingFullPath, which joins
' MyPrintSettingDirPath and MyPrintSettingFileName; it then fills the inherited _readPrintSetting
' and serializes it to that path. PrintSettingSaveFilePf and PrintSettingAccessKey must be set
' before calling it, because the file name is built from them.
Imports Norroto.West
Imports ZenneNo.Utility

Imports Norroto.West.CrystalReport
Imports Norroto.West.CrystalReport.EnumType
Imports Norroto.West.CrystalReport.Forms

Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing

Namespace Forms
    ''' <summary>
    ''' CrystalReportの出力に関する機能を包括的に持つ拡張クラス
    ''' </summary>
    Public Class CrystalReportManagerEx
        Inherits CrystalReportManager


#Region "包括処理-イベントの定義"

        Public Sub New()
            MyBase.New()
            ' Matches the DefaultValue attribute below. Outside CustomAbsolute mode this folder is
            ' appended to a special-folder or executable-folder root.
            Me.PrintSettingSaveDir = "\GaldenexSystem\SmartCat2\UserSetting"
        End Sub

        ''' <summary>
        ''' Overridden only to carry designer attributes; both accessors pass straight to the base.
        ''' </summary>
        <CategoryAttribute("Extend - 保存設定")> _
        <BrowsableAttribute(True)> _
        <DescriptionAttribute("印刷設定の保存先フォルダのパス(ファイル名含まず)を設定します。相対パスでの設定も可能です。Ex.[ .\Sample ]と指定するとカレント直下のSampleフォルダが保存先となります。")> _
        <DefaultValueAttribute("\GaldenexSystem\SmartCat2\UserSetting")> _
        Public Overrides Property PrintSettingSaveDir() As String
            Get
                Return MyBase.PrintSettingSaveDir
            End Get
            Set(value As String)
                MyBase.PrintSettingSaveDir = value
            End Set
        End Property

        ''' <summary>
        ''' Returns at once when a setting file already exists, so a saved user choice is kept.
        ''' okurijyoSyubetu "0" picks paper name 発払い and "2" picks コレクト; other values keep whatever
        ''' paper name is already in _readPrintSetting. printerName serves as a substring for
        ''' finding the printer and as an exact match for the paper source.
        ''' </summary>
        Public Sub SetDefaultPrinterXML(ByVal okurijyoSyubetu As String, ByVal printerName As String)
            ' プリンタ名のデフォルト設定されているXMLが存在している場合は、ユーザー設定があるので処理をしない
            If System.IO.File.Exists(MyPrintSettingFullPath) Then
                Return
            End If
            ' Like with * on both ends is a contains test, and the first installed printer whose
            ' name includes printerName is used. Characters such as ?, # or [ in printerName act
            ' as pattern characters.
            Dim matchedPrinters As IEnumerable(Of Object) = (From p In PrinterSettings.InstalledPrinters Where p.ToString Like "*" & printerName & "*")
            ' If nothing matches, nothing is saved, so a later call can still write the
            ' defaults.
            If matchedPrinters IsNot Nothing AndAlso matchedPrinters.Any Then
                Using dm As New PrintDocument
                    dm.PrinterSettings.PrinterName = matchedPrinters.First.ToString

                    '------------------------ 
                    ' プリンタ 
                    '------------------------ 
                    _readPrintSetting.MyPrinterName = dm.PrinterSettings.PrinterName

                    '------------------------ 
                    ' 用紙サイズ 
                    '------------------------ 
                    If okurijyoSyubetu = ("0") Then
                        '発払い
                        _readPrintSetting.MyPaperSizeName = "発払い"
                    ElseIf okurijyoSyubetu = ("2") Then
                        'コレクト
                        _readPrintSetting.MyPaperSizeName = "コレクト"
                    End If

                    ' Stores the raw kind of the size whose name equals the chosen paper name;
                    ' with no match, MyPaperSize keeps its previous value.
                    For Each ps As Printing.PaperSize In dm.PrinterSettings.PaperSizes
                        If _readPrintSetting.MyPaperSizeName = ps.PaperName Then
                            _readPrintSetting.MyPaperSize = ps.RawKind
                        End If
                    Next

                    '------------------------ 
                    ' 給紙方法 
                    '------------------------ 
                    Dim paperSourceName As String = ""
                    ' This is an exact comparison, unlike the printer lookup. A printerName of
                    ' "SATO-2" can find a printer yet leaves the source name empty, so no paper
                    ' source is recorded.
                    If printerName = "Okabe" Then
                        paperSourceName = "連続ロール"
                    ElseIf printerName = "SATO" Then
                        paperSourceName = "標準"
                    End If

                    For Each pss As Printing.PaperSource In dm.PrinterSettings.PaperSources
                        If pss.SourceName = paperSourceName Then
                            _readPrintSetting.MyPaperSourceName = paperSourceName
                            _readPrintSetting.MyPaperSource = pss.RawKind
                        End If
                    Next

                    '------------------------ 
                    ' 向き 
                    '------------------------ 
                    _readPrintSetting.MyPaperOrientation = EnumType.CrptPaperOrientation.DMORIENT_PORTRAIT

                    _readPrintSetting.IsReadComplete = True

                    _readPrintSetting.MyPaperUseMargin = True
                End Using
            Else
                Return
            End If
            ' 印刷設定を保存
            SharedIO.XmlSerialize(Me.MyPrintSettingFullPath(), GetType(CrystalReportPrintSetting), _readPrintSetting)

        End Sub
#End Region

        ''' <summary>
        ''' 送り状を印刷します
        ''' </summary>
        ''' <param name="rpt">印刷するレポート</param>
        ''' <returns>印刷に成功したらTrue</returns>
        Public Function OkurijoPrint(ByVal rpt As ReportClass) As Boolean
            ' Simplex is set on the passed report object itself and stays on it after the base
            ' call.
            rpt.PrintOptions.PrinterDuplex = PrinterDuplex.Simplex

            Return MyBase.Print(rpt)

        End Function

        ''' <summary>
        ''' 送り状をプレビューします
        ''' </summary>
        ''' <param name="rpt">印刷するレポート</param>
        ''' <returns>印刷に成功したらTrue</returns>
        Public Function OkurijoPreview(ByVal rpt As ReportClass) As Boolean
            ' Same simplex setting as OkurijoPrint, then the base preview.
            rpt.PrintOptions.PrinterDuplex = PrinterDuplex.Simplex

            Return MyBase.Preview(rpt)

        End Function

        ''' <summary>
        ''' 送り状をプレビューします
        ''' </summary>
        ''' <param name="rpt">印刷するレポート</param>
        ''' <param name="data">レポートに渡すデータ</param>
        ''' <returns>印刷に成功したらTrue</returns>
        Public Function OkurijoPreview(ByVal rpt As ReportClass _
                                 , ByVal data As IEnumerable) As Boolean
            rpt.PrintOptions.PrinterDuplex = PrinterDuplex.Simplex

            Return MyBase.Preview(rpt, data)

        End Function

#Region "モジュール[SmartCat2Utilities] 改変"
        ''' <summary>
        ''' 印刷設定の保存先フォルダのパスを取得します
        ''' </summary>
        Private Function MyPrintSettingDirPath() As String
            Dim SpFolderPath = ""
            ' Changes the process-wide current directory to the executable folder, so a relative
            ' CustomAbsolute value such as ".\Sample" resolves under it.
            Environment.CurrentDirectory = Application.StartupPath

            ' CustomAbsolute returns early; each other listed mode chooses a root, and then root &
            ' "\" & PrintSettingSaveDir goes through GetFullPath.
            Select Case PrintSettingSaveDirMode
                Case CrystalReportManager.PrintSettingSaveDirModeList.CustomAbsolute
                    '絶対パスです
                    Return IO.Path.GetFullPath(Me.PrintSettingSaveDir)
                Case CrystalReportManager.PrintSettingSaveDirModeList.SpecialFolderApplicationData
                    'folder\applicationData
                    SpFolderPath = SharedApplication.GetSpFolderApplicationData()
                Case CrystalReportManager.PrintSettingSaveDirModeList.SpecialFolderLocalApplicationData
                    'folder\localApplicationData
                    SpFolderPath = SharedApplication.GetSpFolderLocalApplicationData()
                Case CrystalReportManager.PrintSettingSaveDirModeList.ApplicationStartUpPath
                    '実行ファイルフォルダです
                    SpFolderPath = Application.StartupPath
            End Select

            '相対パス仕様要求時
            Return IO.Path.GetFullPath(SpFolderPath & "\" & Me.PrintSettingSaveDir)
        End Function

        ''' <summary>
        ''' 印刷設定の保存先フォルダパスもメンバ変数から作成します
        ''' </summary>
        Private Function MyPrintSettingFullPath() As String
            Return MyPrintSettingDirPath() & "\" & MyPrintSettingFileName()

        End Function

        ''' <summary>
        ''' ファイル名をメンバ変数から作成します
        ''' </summary>
        Private Function MyPrintSettingFileName() As String
            ' Example: prefix "Print_" and key "A01" give "Print_A01.xml", which
            ' MyPrintSettingFullPath places in the resolved folder.
            Return PrintSettingSaveFilePf & PrintSettingAccessKey & ".xml"

        End Function

#End Region

    End Class
End Namespace

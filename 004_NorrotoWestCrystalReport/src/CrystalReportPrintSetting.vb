Imports Norroto.West.CrystalReport.EnumType

''' <summary>
''' クリスタルレポートの印刷設定。CrystalReportManager が XML で保存・読込します。
''' Unlike ZenneNo.Print.PrintSettingEx, the orientation is a CrptPaperOrientation and the margins
''' are four separate sides, so it stands alone. Nothing here is validated.
''' </summary>
<Serializable()> _
Public Class CrystalReportPrintSetting

    ''' <summary>Set by callers once settings were read or entered; nothing in this class sets it.</summary>
    Public Property IsReadComplete As Boolean = False

    ''' <summary>印刷プリンタ名</summary>
    Public Property MyPrinterName As String = ""

    ''' <summary>用紙サイズ(Printing.PaperSize.RawKind)</summary>
    Public Property MyPaperSize As Integer = 0

    ''' <summary>用紙サイズ名(Printing.PaperSize.PaperName)</summary>
    Public Property MyPaperSizeName As String = ""

    ''' <summary>給紙方法(Printing.PaperSource.RawKind)</summary>
    Public Property MyPaperSource As Integer = 0

    ''' <summary>給紙方法名(Printing.PaperSource.SourceName)</summary>
    Public Property MyPaperSourceName As String = ""

    ''' <summary>用紙の向き</summary>
    Public Property MyPaperOrientation As CrptPaperOrientation = CrptPaperOrientation.Tate

    ''' <summary>余白を設定するかどうか</summary>
    Public Property MyPaperUseMargin As Boolean = False

    ''' <summary>左余白(0.1mm 単位)</summary>
    Public Property MyPageMarginLeft As Integer = 0

    ''' <summary>右余白(0.1mm 単位)</summary>
    Public Property MyPageMarginRight As Integer = 0

    ''' <summary>上余白(0.1mm 単位)</summary>
    Public Property MyPageMarginTop As Integer = 0

    ''' <summary>下余白(0.1mm 単位)</summary>
    Public Property MyPageMarginBottom As Integer = 0

End Class

' A print-settings form that lets the user pick a printer, paper size, paper source, orientation
' and margins, then writes the choices into the CrystalReportPrintSetting given to the
' constructor. The caller sets the SettingMode* and Program* properties before Load reads them.
' Load sets which controls are enabled, fills the printer list and selects a printer; that
' selection runs InitPrintInfo, which loads the printer's paper sizes and sources. Each paper
' combo is preselected in order from the printer default, then the program value, then the saved
' setting, depending on the mode. OK copies the choices back and sets IsReadComplete, so the next
' dialog built on the same setting restores them.
Option Infer On

Imports ZenneNo.Forms
Imports Norroto.West.CrystalReport.EnumType
Imports System.Text
Imports System.Drawing.Printing

Public Class CrystalReportPrintDialog
    Inherits FormExBase

    '印刷設定モード（プリンター デフォルト)

    Private _settingModePaperSize As CrptPrintSettingType = CrptPrintSettingType.PrinterDefault
    ''' <summary>
    ''' Only User enables the paper source combo; PrinterDefault makes InitPrintInfo keep the
    ''' printer's default source.
    ''' </summary>
    Private _settingModePaperSource As CrptPrintSettingType = CrptPrintSettingType.PrinterDefault
    ''' <summary>
    ''' When True, the orientation group is enabled and Load restores the saved orientation once a
    ''' setting has been saved.
    ''' </summary>
    Private _settingModePaperOrientation As Boolean = False
    Private _settingModePaperMargin As Boolean = False

    'プログラムが行う印刷設定
    Private _programPaperSize As CrystalDecisions.Shared.PaperSize = CrystalDecisions.Shared.PaperSize.DefaultPaperSize
    ''' <summary>
    ''' Tried against the printer's sources unless the source mode is PrinterDefault.
    ''' </summary>
    Private _programPaperSource As CrystalDecisions.Shared.PaperSource = CrystalDecisions.Shared.PaperSource.Auto
    Private _programPaperOrientation As CrptPaperOrientation = CrptPaperOrientation.Tate


    '現在の印刷設定を格納するクラス
    Private _myPrintSetting As CrystalReportPrintSetting

    ''' <summary>
    ''' While True, InitPrintInfo returns at once, so binding the printer combo during Load does not
    ''' load paper lists before a printer is chosen.
    ''' </summary>
    Private _isInitPrinterName As Boolean = True

    ''' <summary>
    ''' The setting is kept, not copied, and btnOK_Click writes into it; the portrait and
    ''' zero-margin defaults here may be overwritten by Load.
    ''' </summary>
    Sub New(ByVal psetting As CrystalReportPrintSetting)
        InitializeComponent()
        _myPrintSetting = psetting
        optPaperOrientationTate.Checked = True
        txtPageMarginLeft.Text = "0"
        txtPageMarginRight.Text = "0"
        txtPageMarginTop.Text = "0"
        txtPageMarginBottom.Text = "0"

    End Sub


    Public Property SettingModePaperSize() As CrptPrintSettingType
        Get
            Return _settingModePaperSize
        End Get
        Set(ByVal Value As CrptPrintSettingType)
            _settingModePaperSize = Value
        End Set
    End Property
    Public Property SettingModePaperSource() As CrptPrintSettingType
        Get
            Return _settingModePaperSource
        End Get
        Set(ByVal Value As CrptPrintSettingType)
            _settingModePaperSource = Value
        End Set
    End Property
    Public Property SettingModePaperOrientation() As Boolean
        Get
            Return _settingModePaperOrientation
        End Get
        Set(ByVal Value As Boolean)
            _settingModePaperOrientation = Value
        End Set
    End Property
    Public Property SettingModePaperMargin() As Boolean
        Get
            Return _settingModePaperMargin
        End Get
        Set(ByVal Value As Boolean)
            _settingModePaperMargin = Value
        End Set
    End Property

    Public Property ProgramPaperSize() As CrystalDecisions.Shared.PaperSize
        Get
            Return _programPaperSize
        End Get
        Set(ByVal Value As CrystalDecisions.Shared.PaperSize)
            _programPaperSize = Value
        End Set
    End Property
    Public Property ProgramPaperSource() As CrystalDecisions.Shared.PaperSource
        Get
            Return _programPaperSource
        End Get
        Set(ByVal Value As CrystalDecisions.Shared.PaperSource)
            _programPaperSource = Value
        End Set
    End Property
    Public Property ProgramPaperOrientation() As CrptPaperOrientation
        Get
            Return _programPaperOrientation
        End Get
        Set(ByVal Value As CrptPaperOrientation)
            _programPaperOrientation = Value
        End Set
    End Property
  
    ''' <summary>
    ''' Returns False and leaves the selection unchanged when rawKind is not a RawKind in the
    ''' current list, so InitPrintInfo can try candidates in order and keep the last one that
    ''' matched.
    ''' </summary>
    Protected Friend Function SetPaperSize(ByVal rawKind As Integer) As Boolean
        If cmbPaperSize.IsValueMember(rawKind) = False Then
            Return False
        End If
        cmbPaperSize.SelectedValue = rawKind
        Return True
    End Function

    Protected Friend Function SetPaperSource(ByVal rawKind As Integer) As Boolean
        If cmbPaperSource.IsValueMember(rawKind) = False Then
            Return False
        End If
        cmbPaperSource.SelectedValue = rawKind
        Return True
    End Function

    ''' <summary>
    ''' Any value other than Landscape, including the default orientation, selects portrait.
    ''' </summary>
    Protected Friend Sub SetPaperOrientation(ByVal orientation As CrystalDecisions.Shared.PaperOrientation)
        If orientation = CrystalDecisions.Shared.PaperOrientation.Landscape Then
            optPaperOrientationYoko.Checked = True
        Else
            optPaperOrientationTate.Checked = True
        End If
    End Sub

    Private Sub CrystalReportPrintDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Set again here so the printer binding below cannot trigger InitPrintInfo.
        _isInitPrinterName = True

        '給紙設定の初期化
        InitPaperSizeStatus()
        InitPaperSourceStatus()

        '印刷の向き　設定
        grpPaperOrientation.Enabled = SettingModePaperOrientation

        '余白の設定
        grpPageMargin.Enabled = SettingModePaperMargin

        'プリンタコンボボックスの初期化
        Me.InitPrinterCombo()

        ' Cleared before the printer is selected, so the selection below fires
        ' SelectedIndexChanged and loads that printer's paper lists.
        _isInitPrinterName = False

        'プリンタ名　設定
        If _myPrintSetting.MyPrinterName.Length <> 0 AndAlso cmbPrinter.IsValueMember(_myPrintSetting.MyPrinterName) = True Then
            cmbPrinter.SelectedValue = _myPrintSetting.MyPrinterName
        Else
            Dim defName As String = ""
            ' A new PrintDocument reports the system default printer in its PrinterSettings.
            Using pDoc As New PrintDocument
                defName = pDoc.PrinterSettings.PrinterName
            End Using

            If cmbPrinter.IsValueMember(defName) Then
                cmbPrinter.SelectedValue = defName
            ElseIf cmbPrinter.Items.Count > 0 Then
                cmbPrinter.SelectedIndex = 0
            End If
        End If


        '用紙の向きの初期化
        If ProgramPaperOrientation = CrptPaperOrientation.Tate Then
            ' The program orientation applies first; the saved orientation replaces it only when
            ' the orientation group is enabled and a setting has been saved.
            optPaperOrientationTate.Checked = True
        Else
            optPaperOrientationYoko.Checked = True
        End If

        '印刷の向き　設定
        If SettingModePaperOrientation AndAlso _myPrintSetting.IsReadComplete = True Then
            If _myPrintSetting.MyPaperOrientation = CrptPaperOrientation.Tate Then
                optPaperOrientationTate.Checked = True
            Else
                optPaperOrientationYoko.Checked = True
            End If
        End If


        '余白の設定
        If SettingModePaperMargin AndAlso _myPrintSetting.IsReadComplete = True Then
            ' Saved margins are in 0.1 mm units and are shown in mm, so a stored 150 displays as
            ' 15.
            txtPageMarginLeft.Text = (_myPrintSetting.MyPageMarginLeft * 0.1).ToString
            txtPageMarginRight.Text = (_myPrintSetting.MyPageMarginRight * 0.1).ToString
            txtPageMarginTop.Text = (_myPrintSetting.MyPageMarginTop * 0.1).ToString
            txtPageMarginBottom.Text = (_myPrintSetting.MyPageMarginBottom * 0.1).ToString
        End If

    End Sub

    Private Sub cmbPrinter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPrinter.SelectedIndexChanged
        ' Runs on every printer change so the paper lists always belong to the selected printer.
        Me.InitPrintInfo()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If MyErrorCheck(Me) = False Then
            MyErrorShow()
            ' btnOK's DialogResult would close the dialog as OK; it stays open for the user to correct.
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If
        ' ValueMember is "Value", so SelectedValue is the printer name.
        _myPrintSetting.MyPrinterName = cmbPrinter.SelectedValue

        ' With no paper size selected, the previously saved size and name are kept.
        If cmbPaperSize.SelectedIndex >= 0 Then
            _myPrintSetting.MyPaperSize = cmbPaperSize.SelectedValue
            _myPrintSetting.MyPaperSizeName = cmbPaperSize.Text
        End If

        If cmbPaperSource.SelectedIndex >= 0 Then
            _myPrintSetting.MyPaperSource = cmbPaperSource.SelectedValue
            _myPrintSetting.MyPaperSourceName = cmbPaperSource.Text
        End If

        If optPaperOrientationTate.Checked = True Then
            _myPrintSetting.MyPaperOrientation = CrptPaperOrientation.Tate
        Else
            _myPrintSetting.MyPaperOrientation = CrptPaperOrientation.Yoko
        End If

        ' Records whether the margin group was enabled, not whether any margin is non-zero.
        _myPrintSetting.MyPaperUseMargin = grpPageMargin.Enabled

        '余白をミリから0.1ミリ単位へ変換
        _myPrintSetting.MyPageMarginLeft = CDec(txtPageMarginLeft.Text) * 10
        ' For example, 12.5 mm becomes 125. CDec raises an exception on text that is not a number,
        ' so such text must be rejected by the check at the top.
        _myPrintSetting.MyPageMarginRight = CDec(txtPageMarginRight.Text) * 10
        _myPrintSetting.MyPageMarginTop = CDec(txtPageMarginTop.Text) * 10
        _myPrintSetting.MyPageMarginBottom = CDec(txtPageMarginBottom.Text) * 10

        ' Tells the next Load and InitPrintInfo to restore these saved values.
        _myPrintSetting.IsReadComplete = True

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    End Sub

    ''' <summary>
    ''' Printers are bound as DictionaryEntry items whose Key and Value both hold the printer name;
    ''' the paper combos bind to PaperSize and PaperSource objects by RawKind.
    ''' </summary>
    Private Sub InitPrinterCombo()

        cmbPrinter.DisplayMember = "Value"
        cmbPrinter.ValueMember = "Value"
        cmbPaperSize.DisplayMember = "PaperName"
        cmbPaperSize.ValueMember = "RawKind"
        cmbPaperSource.DisplayMember = "SourceName"
        cmbPaperSource.ValueMember = "RawKind"


        Dim dicTempList As New List(Of DictionaryEntry)
        Dim pName As String
        Dim entry As DictionaryEntry
        For Each pName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            entry = New DictionaryEntry
            entry.Key = pName
            entry.Value = pName
            dicTempList.Add(entry)
        Next

        cmbPrinter.DataSource = dicTempList
        ' Binding a DataSource selects the first item, so the selection is cleared and Load
        ' decides which printer to pick.
        cmbPrinter.SelectedIndex = -1
    End Sub

    Private Sub InitPrintInfo()
        If _isInitPrinterName = True Then
            Exit Sub
        End If

        ' Resets the enabled states because the missing-size branch below may have enabled the
        ' paper controls for the previous printer.
        Me.InitPaperSizeStatus()
        Me.InitPaperSourceStatus()

        ' With no printer selected, both paper lists are cleared.
        If cmbPrinter.Items.Count <= 0 OrElse cmbPrinter.SelectedIndex = -1 Then
            cmbPaperSize.DataSource = Nothing
            cmbPaperSource.DataSource = Nothing
            Exit Sub
        End If

        Using pDoc As New PrintDocument
            ' Assigning the name makes DefaultPageSettings describe that printer's default size
            ' and source.
            pDoc.PrinterSettings.PrinterName = cmbPrinter.SelectedValue
            Dim defPaperSizeKind As Integer = pDoc.DefaultPageSettings.PaperSize.RawKind
            Dim defPaperSourceKind As Integer = pDoc.DefaultPageSettings.PaperSource.RawKind

            Dim paperSizes As New List(Of PaperSize)

            ' The sizes are copied into a List so the combo can bind to them.
            For Each ps As PaperSize In pDoc.PrinterSettings.PaperSizes
                paperSizes.Add(ps)
            Next


            cmbPaperSize.DataSource = paperSizes

            ' The printer default is selected first, so it stays selected when the later
            ' candidates are not on this printer.
            Me.SetPaperSize(defPaperSizeKind)
            If SettingModePaperSize <> CrptPrintSettingType.PrinterDefault Then
                If Me.SetPaperSize(ProgramPaperSize) = False Then

                    'プログラム指定の用紙サイズがプリンタに見つからない時の処理
                    If SettingModePaperSize = CrptPrintSettingType.Program Then

                        cmbPaperSize.Enabled = True
                        lblPaperSize.Enabled = True
                        grpPaper.Enabled = True

                        If _myPrintSetting.IsReadComplete AndAlso cmbPaperSize.IsValueMember(_myPrintSetting.MyPaperSize) Then
                            Me.SetPaperSize(_myPrintSetting.MyPaperSize)
                        Else

                            '用紙サイズを選択するように案内

                            Dim msg As New StringBuilder
                            msg.Append("選択されたプリンタにプログラムで使用する用紙サイズが見つかりませんでした。").Append(ControlChars.CrLf)
                            msg.Append("適切な用紙サイズを選択するか他のプリンターを指定してください。")
                            MessageBox.Show(msg.ToString, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        End If
                    End If
                End If

                ' In User mode the saved size replaces the program size; if this printer lacks it,
                ' SetPaperSize keeps the earlier choice.
                If _myPrintSetting.IsReadComplete AndAlso SettingModePaperSize = CrptPrintSettingType.User Then
                    Me.SetPaperSize(_myPrintSetting.MyPaperSize)
                End If
            End If

            Dim paperSources As New List(Of PaperSource)
            For Each ps As PaperSource In pDoc.PrinterSettings.PaperSources
                paperSources.Add(ps)
            Next

            cmbPaperSource.DataSource = paperSources
            Me.SetPaperSource(defPaperSourceKind)

            ' Paper sources use the same order (default, program, saved in User mode), but a
            ' missing program source gives no warning and unlocks nothing.
            If SettingModePaperSource <> CrptPrintSettingType.PrinterDefault Then
                Me.SetPaperSource(ProgramPaperSource)
                If _myPrintSetting.IsReadComplete AndAlso SettingModePaperSource = CrptPrintSettingType.User Then
                    Me.SetPaperSource(_myPrintSetting.MyPaperSource)
                End If
            End If
        End Using

    End Sub


    ''' <summary>
    ''' The size combo is enabled only in User mode, and the paper group is disabled only when both
    ''' combos are disabled, so this method and InitPaperSourceStatus must both run to get the group
    ''' state right.
    ''' </summary>
    Private Sub InitPaperSizeStatus()
        Dim enableFlag As Boolean = True
        If SettingModePaperSize <> CrptPrintSettingType.User Then
            enableFlag = False
        End If
        lblPaperSize.Enabled = enableFlag
        cmbPaperSize.Enabled = enableFlag

        If cmbPaperSize.Enabled = False AndAlso cmbPaperSource.Enabled = False Then
            grpPaper.Enabled = False
        Else
            grpPaper.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors InitPaperSizeStatus for the source combo; whichever of the two runs last sets the
    ''' group state.
    ''' </summary>
    Private Sub InitPaperSourceStatus()
        Dim enableFlag As Boolean = True
        If SettingModePaperSource <> CrptPrintSettingType.User Then
            enableFlag = False
        End If
        lblPaperSource.Enabled = enableFlag
        cmbPaperSource.Enabled = enableFlag

        If cmbPaperSize.Enabled = False AndAlso cmbPaperSource.Enabled = False Then
            grpPaper.Enabled = False
        Else
            grpPaper.Enabled = True
        End If
    End Sub

End Class

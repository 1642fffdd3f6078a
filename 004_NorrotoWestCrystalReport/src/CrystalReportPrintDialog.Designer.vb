Option Infer On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CrystalReportPrintDialog
    Inherits ZenneNo.Forms.FormExBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpPaper = New ZenneNo.Forms.GroupBoxExBase()
        Me.cmbPaperSource = New ZenneNo.Forms.ComboBoxExBase()
        Me.lblPaperSource = New ZenneNo.Forms.LabelExBase()
        Me.cmbPaperSize = New ZenneNo.Forms.ComboBoxExBase()
        Me.lblPaperSize = New ZenneNo.Forms.LabelExBase()
        Me.grpPaperOrientation = New ZenneNo.Forms.GroupBoxExBase()
        Me.optPaperOrientationYoko = New ZenneNo.Forms.RadioButtonExBase()
        Me.optPaperOrientationTate = New ZenneNo.Forms.RadioButtonExBase()
        Me.grpPageMargin = New ZenneNo.Forms.GroupBoxExBase()
        Me.txtPageMarginBottom = New ZenneNo.Forms.TextBoxExBase()
        Me.txtPageMarginRight = New ZenneNo.Forms.TextBoxExBase()
        Me.txtPageMarginTop = New ZenneNo.Forms.TextBoxExBase()
        Me.txtPageMarginLeft = New ZenneNo.Forms.TextBoxExBase()
        Me.LabelExBase9 = New ZenneNo.Forms.LabelExBase()
        Me.LabelExBase8 = New ZenneNo.Forms.LabelExBase()
        Me.LabelExBase6 = New ZenneNo.Forms.LabelExBase()
        Me.LabelExBase7 = New ZenneNo.Forms.LabelExBase()
        Me.grpPrinter = New ZenneNo.Forms.GroupBoxExBase()
        Me.cmbPrinter = New ZenneNo.Forms.ComboBoxExBase()
        Me.LabelExBase5 = New ZenneNo.Forms.LabelExBase()
        Me.btnOK = New ZenneNo.Forms.ButtonExBase()
        Me.btnCancel = New ZenneNo.Forms.ButtonExBase()
        Me.grpPaper.SuspendLayout()
        Me.grpPaperOrientation.SuspendLayout()
        Me.grpPageMargin.SuspendLayout()
        Me.grpPrinter.SuspendLayout()
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpPaper
        '
        Me.grpPaper.Controls.Add(Me.cmbPaperSource)
        Me.grpPaper.Controls.Add(Me.lblPaperSource)
        Me.grpPaper.Controls.Add(Me.cmbPaperSize)
        Me.grpPaper.Controls.Add(Me.lblPaperSize)
        Me.grpPaper.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpPaper.Location = New System.Drawing.Point(12, 82)
        Me.grpPaper.Name = "grpPaper"
        Me.grpPaper.Size = New System.Drawing.Size(393, 100)
        Me.grpPaper.TabIndex = 1
        Me.grpPaper.TabStop = False
        Me.grpPaper.Text = "用紙の設定"
        '
        'cmbPaperSource
        '
        Me.cmbPaperSource.ControlSetting.ViewItemName = "給紙方法"
        Me.cmbPaperSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPaperSource.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbPaperSource.FormattingEnabled = True
        Me.cmbPaperSource.Location = New System.Drawing.Point(92, 56)
        Me.cmbPaperSource.MustInputType = ZenneNo.Forms.ComboBoxExBase.MustInputTypeList.Normal
        Me.cmbPaperSource.Name = "cmbPaperSource"
        Me.cmbPaperSource.Size = New System.Drawing.Size(285, 26)
        Me.cmbPaperSource.TabIndex = 1
        '
        'lblPaperSource
        '
        Me.lblPaperSource.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPaperSource.Location = New System.Drawing.Point(9, 58)
        Me.lblPaperSource.Name = "lblPaperSource"
        Me.lblPaperSource.Size = New System.Drawing.Size(80, 20)
        Me.lblPaperSource.TabIndex = 5
        Me.lblPaperSource.Text = "給紙方法："
        Me.lblPaperSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbPaperSize
        '
        Me.cmbPaperSize.ControlSetting.ViewItemName = "用紙のサイズ"
        Me.cmbPaperSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPaperSize.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbPaperSize.FormattingEnabled = True
        Me.cmbPaperSize.Location = New System.Drawing.Point(92, 24)
        Me.cmbPaperSize.MustInputType = ZenneNo.Forms.ComboBoxExBase.MustInputTypeList.Normal
        Me.cmbPaperSize.Name = "cmbPaperSize"
        Me.cmbPaperSize.Size = New System.Drawing.Size(285, 26)
        Me.cmbPaperSize.TabIndex = 0
        '
        'lblPaperSize
        '
        Me.lblPaperSize.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPaperSize.Location = New System.Drawing.Point(9, 26)
        Me.lblPaperSize.Name = "lblPaperSize"
        Me.lblPaperSize.Size = New System.Drawing.Size(80, 20)
        Me.lblPaperSize.TabIndex = 2
        Me.lblPaperSize.Text = "サイズ："
        Me.lblPaperSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpPaperOrientation
        '
        Me.grpPaperOrientation.Controls.Add(Me.optPaperOrientationYoko)
        Me.grpPaperOrientation.Controls.Add(Me.optPaperOrientationTate)
        Me.grpPaperOrientation.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpPaperOrientation.Location = New System.Drawing.Point(12, 188)
        Me.grpPaperOrientation.Name = "grpPaperOrientation"
        Me.grpPaperOrientation.Padding = New System.Windows.Forms.Padding(6)
        Me.grpPaperOrientation.Size = New System.Drawing.Size(110, 89)
        Me.grpPaperOrientation.TabIndex = 2
        Me.grpPaperOrientation.TabStop = False
        Me.grpPaperOrientation.Text = "印刷の向き"
        '
        'optPaperOrientationYoko
        '
        Me.optPaperOrientationYoko.AutoSize = True
        Me.optPaperOrientationYoko.Location = New System.Drawing.Point(18, 55)
        Me.optPaperOrientationYoko.Name = "optPaperOrientationYoko"
        Me.optPaperOrientationYoko.Size = New System.Drawing.Size(62, 22)
        Me.optPaperOrientationYoko.TabIndex = 1
        Me.optPaperOrientationYoko.Text = "横向き"
        Me.optPaperOrientationYoko.UseVisualStyleBackColor = True
        '
        'optPaperOrientationTate
        '
        Me.optPaperOrientationTate.AutoSize = True
        Me.optPaperOrientationTate.Checked = True
        Me.optPaperOrientationTate.Location = New System.Drawing.Point(18, 27)
        Me.optPaperOrientationTate.Name = "optPaperOrientationTate"
        Me.optPaperOrientationTate.Size = New System.Drawing.Size(62, 22)
        Me.optPaperOrientationTate.TabIndex = 0
        Me.optPaperOrientationTate.TabStop = True
        Me.optPaperOrientationTate.Text = "縦向き"
        Me.optPaperOrientationTate.UseVisualStyleBackColor = True
        '
        'grpPageMargin
        '
        Me.grpPageMargin.Controls.Add(Me.txtPageMarginBottom)
        Me.grpPageMargin.Controls.Add(Me.txtPageMarginRight)
        Me.grpPageMargin.Controls.Add(Me.txtPageMarginTop)
        Me.grpPageMargin.Controls.Add(Me.txtPageMarginLeft)
        Me.grpPageMargin.Controls.Add(Me.LabelExBase9)
        Me.grpPageMargin.Controls.Add(Me.LabelExBase8)
        Me.grpPageMargin.Controls.Add(Me.LabelExBase6)
        Me.grpPageMargin.Controls.Add(Me.LabelExBase7)
        Me.grpPageMargin.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpPageMargin.Location = New System.Drawing.Point(128, 188)
        Me.grpPageMargin.Name = "grpPageMargin"
        Me.grpPageMargin.Padding = New System.Windows.Forms.Padding(6)
        Me.grpPageMargin.Size = New System.Drawing.Size(277, 89)
        Me.grpPageMargin.TabIndex = 3
        Me.grpPageMargin.TabStop = False
        Me.grpPageMargin.Text = "余白（ミリ)"
        '
        'txtPageMarginBottom
        '
        Me.txtPageMarginBottom.ClearText = "0"
        Me.txtPageMarginBottom.ControlSetting.ViewItemName = "余白(下)"
        Me.txtPageMarginBottom.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Numeric
        Me.txtPageMarginBottom.IsMustInput = True
        Me.txtPageMarginBottom.Location = New System.Drawing.Point(199, 53)
        Me.txtPageMarginBottom.MaxLength = 4
        Me.txtPageMarginBottom.MaxNumericSeisu = 2
        Me.txtPageMarginBottom.MaxNumericSyosu = 1
        Me.txtPageMarginBottom.Name = "txtPageMarginBottom"
        Me.txtPageMarginBottom.Size = New System.Drawing.Size(62, 25)
        Me.txtPageMarginBottom.TabIndex = 3
        Me.txtPageMarginBottom.Text = "99.9"
        Me.txtPageMarginBottom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPageMarginRight
        '
        Me.txtPageMarginRight.ClearText = "0"
        Me.txtPageMarginRight.ControlSetting.ViewItemName = "余白(右)"
        Me.txtPageMarginRight.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Numeric
        Me.txtPageMarginRight.IsMustInput = True
        Me.txtPageMarginRight.Location = New System.Drawing.Point(199, 22)
        Me.txtPageMarginRight.MaxLength = 4
        Me.txtPageMarginRight.MaxNumericSeisu = 2
        Me.txtPageMarginRight.MaxNumericSyosu = 1
        Me.txtPageMarginRight.Name = "txtPageMarginRight"
        Me.txtPageMarginRight.Size = New System.Drawing.Size(62, 25)
        Me.txtPageMarginRight.TabIndex = 1
        Me.txtPageMarginRight.Text = "99.9"
        Me.txtPageMarginRight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPageMarginTop
        '
        Me.txtPageMarginTop.ClearText = "0"
        Me.txtPageMarginTop.ControlSetting.ViewItemName = "余白(上)"
        Me.txtPageMarginTop.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Numeric
        Me.txtPageMarginTop.IsMustInput = True
        Me.txtPageMarginTop.Location = New System.Drawing.Point(57, 53)
        Me.txtPageMarginTop.MaxLength = 4
        Me.txtPageMarginTop.MaxNumericSeisu = 2
        Me.txtPageMarginTop.MaxNumericSyosu = 1
        Me.txtPageMarginTop.Name = "txtPageMarginTop"
        Me.txtPageMarginTop.Size = New System.Drawing.Size(62, 25)
        Me.txtPageMarginTop.TabIndex = 2
        Me.txtPageMarginTop.Text = "99.9"
        Me.txtPageMarginTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPageMarginLeft
        '
        Me.txtPageMarginLeft.ClearText = "0"
        Me.txtPageMarginLeft.ControlSetting.ViewItemName = "余白(左)"
        Me.txtPageMarginLeft.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Numeric
        Me.txtPageMarginLeft.IsMustInput = True
        Me.txtPageMarginLeft.Location = New System.Drawing.Point(57, 22)
        Me.txtPageMarginLeft.MaxLength = 4
        Me.txtPageMarginLeft.MaxNumericSeisu = 2
        Me.txtPageMarginLeft.MaxNumericSyosu = 1
        Me.txtPageMarginLeft.Name = "txtPageMarginLeft"
        Me.txtPageMarginLeft.Size = New System.Drawing.Size(62, 25)
        Me.txtPageMarginLeft.TabIndex = 0
        Me.txtPageMarginLeft.Text = "99.9"
        Me.txtPageMarginLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelExBase9
        '
        Me.LabelExBase9.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelExBase9.Location = New System.Drawing.Point(148, 55)
        Me.LabelExBase9.Name = "LabelExBase9"
        Me.LabelExBase9.Size = New System.Drawing.Size(45, 20)
        Me.LabelExBase9.TabIndex = 5
        Me.LabelExBase9.Text = "下："
        Me.LabelExBase9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelExBase8
        '
        Me.LabelExBase8.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelExBase8.Location = New System.Drawing.Point(148, 24)
        Me.LabelExBase8.Name = "LabelExBase8"
        Me.LabelExBase8.Size = New System.Drawing.Size(45, 20)
        Me.LabelExBase8.TabIndex = 4
        Me.LabelExBase8.Text = "右："
        Me.LabelExBase8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelExBase6
        '
        Me.LabelExBase6.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelExBase6.Location = New System.Drawing.Point(9, 55)
        Me.LabelExBase6.Name = "LabelExBase6"
        Me.LabelExBase6.Size = New System.Drawing.Size(45, 20)
        Me.LabelExBase6.TabIndex = 3
        Me.LabelExBase6.Text = "上："
        Me.LabelExBase6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelExBase7
        '
        Me.LabelExBase7.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelExBase7.Location = New System.Drawing.Point(9, 24)
        Me.LabelExBase7.Name = "LabelExBase7"
        Me.LabelExBase7.Size = New System.Drawing.Size(45, 20)
        Me.LabelExBase7.TabIndex = 2
        Me.LabelExBase7.Text = "左："
        Me.LabelExBase7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpPrinter
        '
        Me.grpPrinter.Controls.Add(Me.cmbPrinter)
        Me.grpPrinter.Controls.Add(Me.LabelExBase5)
        Me.grpPrinter.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpPrinter.Location = New System.Drawing.Point(12, 12)
        Me.grpPrinter.Name = "grpPrinter"
        Me.grpPrinter.Size = New System.Drawing.Size(393, 64)
        Me.grpPrinter.TabIndex = 0
        Me.grpPrinter.TabStop = False
        Me.grpPrinter.Text = "使用するプリンタ"
        '
        'cmbPrinter
        '
        Me.cmbPrinter.ClearKeyDown = False
        Me.cmbPrinter.ControlSetting.ViewItemName = "プリンタ"
        Me.cmbPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinter.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbPrinter.FormattingEnabled = True
        Me.cmbPrinter.Location = New System.Drawing.Point(92, 24)
        Me.cmbPrinter.MustInputType = ZenneNo.Forms.ComboBoxExBase.MustInputTypeList.Normal
        Me.cmbPrinter.Name = "cmbPrinter"
        Me.cmbPrinter.Size = New System.Drawing.Size(285, 26)
        Me.cmbPrinter.TabIndex = 0
        '
        'LabelExBase5
        '
        Me.LabelExBase5.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelExBase5.Location = New System.Drawing.Point(9, 26)
        Me.LabelExBase5.Name = "LabelExBase5"
        Me.LabelExBase5.Size = New System.Drawing.Size(80, 20)
        Me.LabelExBase5.TabIndex = 2
        Me.LabelExBase5.Text = "プリンタ："
        Me.LabelExBase5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(195, 289)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(102, 35)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "ＯＫ"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(303, 289)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.OnClickKey = ZenneNo.Forms.ButtonExBase.OnClickKeys.escKey
        Me.btnCancel.Size = New System.Drawing.Size(102, 35)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'CrystalReportPrintDialog
        '
        Me.ClientSize = New System.Drawing.Size(419, 335)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpPrinter)
        Me.Controls.Add(Me.grpPageMargin)
        Me.Controls.Add(Me.grpPaperOrientation)
        Me.Controls.Add(Me.grpPaper)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(435, 372)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(435, 372)
        Me.Name = "CrystalReportPrintDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "印刷設定"
        Me.grpPaper.ResumeLayout(False)
        Me.grpPaperOrientation.ResumeLayout(False)
        Me.grpPaperOrientation.PerformLayout()
        Me.grpPageMargin.ResumeLayout(False)
        Me.grpPageMargin.PerformLayout()
        Me.grpPrinter.ResumeLayout(False)
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPaperSource As ZenneNo.Forms.LabelExBase
    Friend WithEvents lblPaperSize As ZenneNo.Forms.LabelExBase
    Friend WithEvents LabelExBase9 As ZenneNo.Forms.LabelExBase
    Friend WithEvents LabelExBase8 As ZenneNo.Forms.LabelExBase
    Friend WithEvents LabelExBase6 As ZenneNo.Forms.LabelExBase
    Friend WithEvents LabelExBase7 As ZenneNo.Forms.LabelExBase
    Friend WithEvents LabelExBase5 As ZenneNo.Forms.LabelExBase
    Protected Friend WithEvents cmbPrinter As ZenneNo.Forms.ComboBoxExBase
    Protected Friend WithEvents grpPaper As ZenneNo.Forms.GroupBoxExBase
    Protected Friend WithEvents cmbPaperSize As ZenneNo.Forms.ComboBoxExBase
    Protected Friend WithEvents grpPaperOrientation As ZenneNo.Forms.GroupBoxExBase
    Protected Friend WithEvents grpPageMargin As ZenneNo.Forms.GroupBoxExBase
    Protected Friend WithEvents txtPageMarginLeft As ZenneNo.Forms.TextBoxExBase
    Protected Friend WithEvents txtPageMarginBottom As ZenneNo.Forms.TextBoxExBase
    Protected Friend WithEvents txtPageMarginRight As ZenneNo.Forms.TextBoxExBase
    Protected Friend WithEvents txtPageMarginTop As ZenneNo.Forms.TextBoxExBase
    Protected Friend WithEvents optPaperOrientationYoko As ZenneNo.Forms.RadioButtonExBase
    Protected Friend WithEvents optPaperOrientationTate As ZenneNo.Forms.RadioButtonExBase
    Protected Friend WithEvents cmbPaperSource As ZenneNo.Forms.ComboBoxExBase
    Protected Friend WithEvents grpPrinter As ZenneNo.Forms.GroupBoxExBase
    Protected Friend WithEvents btnOK As ZenneNo.Forms.ButtonExBase
    Protected Friend WithEvents btnCancel As ZenneNo.Forms.ButtonExBase
End Class

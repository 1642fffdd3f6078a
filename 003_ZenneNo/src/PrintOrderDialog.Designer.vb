<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintOrderDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintOrderDialog))
        Me.btnCancel = New ZenneNo.Forms.ButtonExBase
        Me.btnPrint = New ZenneNo.Forms.ButtonExBase
        Me.grpPrintPageRange = New ZenneNo.Forms.GroupBoxExBase
        Me.txtOrderPageEnd = New ZenneNo.Forms.TextBoxExBase
        Me.txtOrderPageStart = New ZenneNo.Forms.TextBoxExBase
        Me.LabelExBase1 = New ZenneNo.Forms.LabelExBase
        Me.rdoPrintPageRangeOrderPage = New ZenneNo.Forms.RadioButtonExBase
        Me.rdoPrintPageRangeNowPage = New ZenneNo.Forms.RadioButtonExBase
        Me.rdoPrintPageRangeAllPage = New ZenneNo.Forms.RadioButtonExBase
        Me.GroupBoxExBase1 = New ZenneNo.Forms.GroupBoxExBase
        Me.chkCollated = New ZenneNo.Forms.CheckBoxExBase
        Me.numNCopies = New ZenneNo.Forms.NumericUpDownExBase
        Me.LabelExBase7 = New ZenneNo.Forms.LabelExBase
        Me.GroupBoxExBase2 = New ZenneNo.Forms.GroupBoxExBase
        Me.lblPrinterName = New ZenneNo.Forms.LabelExBase
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.btnPrinterSelect = New ZenneNo.Forms.ButtonExBase
        Me.grpPrintPageRange.SuspendLayout()
        Me.GroupBoxExBase1.SuspendLayout()
        CType(Me.numNCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxExBase2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(351, 220)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.OnClickKey = ZenneNo.Forms.ButtonExBase.OnClickKeys.Esc
        Me.btnCancel.Size = New System.Drawing.Size(102, 35)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.ClickWaitAction = ZenneNo.Forms.ButtonExBase.ClickWaitActions.WaitCursor
        Me.btnPrint.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrint.Location = New System.Drawing.Point(243, 220)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(102, 35)
        Me.btnPrint.TabIndex = 3
        Me.btnPrint.Text = "印刷"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'grpPrintPageRange
        '
        Me.grpPrintPageRange.Controls.Add(Me.txtOrderPageEnd)
        Me.grpPrintPageRange.Controls.Add(Me.LabelExBase1)
        Me.grpPrintPageRange.Controls.Add(Me.txtOrderPageStart)
        Me.grpPrintPageRange.Controls.Add(Me.rdoPrintPageRangeOrderPage)
        Me.grpPrintPageRange.Controls.Add(Me.rdoPrintPageRangeNowPage)
        Me.grpPrintPageRange.Controls.Add(Me.rdoPrintPageRangeAllPage)
        Me.grpPrintPageRange.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpPrintPageRange.Location = New System.Drawing.Point(12, 89)
        Me.grpPrintPageRange.Name = "grpPrintPageRange"
        Me.grpPrintPageRange.Padding = New System.Windows.Forms.Padding(6)
        Me.grpPrintPageRange.Size = New System.Drawing.Size(285, 121)
        Me.grpPrintPageRange.TabIndex = 1
        Me.grpPrintPageRange.TabStop = False
        Me.grpPrintPageRange.Text = "ページ範囲"
        '
        'txtOrderPageEnd
        '
        Me.txtOrderPageEnd.ControlRangeCheckTarget = Me.txtOrderPageStart
        Me.txtOrderPageEnd.ControlSetting.ViewItemName = "ページ指定(終了)"
        Me.txtOrderPageEnd.Enabled = False
        Me.txtOrderPageEnd.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Numeric
        Me.txtOrderPageEnd.Location = New System.Drawing.Point(206, 83)
        Me.txtOrderPageEnd.MaxLength = 4
        Me.txtOrderPageEnd.MaxNumericSeisu = 4
        Me.txtOrderPageEnd.Name = "txtOrderPageEnd"
        Me.txtOrderPageEnd.RangeMaxValue = "9999"
        Me.txtOrderPageEnd.RangeMinValue = "1"
        Me.txtOrderPageEnd.Size = New System.Drawing.Size(62, 25)
        Me.txtOrderPageEnd.TabIndex = 5
        Me.txtOrderPageEnd.Text = "9999"
        Me.txtOrderPageEnd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtOrderPageStart
        '
        Me.txtOrderPageStart.ControlSetting.ViewItemName = "ページ指定(開始)"
        Me.txtOrderPageStart.Enabled = False
        Me.txtOrderPageStart.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Numeric
        Me.txtOrderPageStart.Location = New System.Drawing.Point(110, 82)
        Me.txtOrderPageStart.MaxLength = 4
        Me.txtOrderPageStart.MaxNumericSeisu = 4
        Me.txtOrderPageStart.Name = "txtOrderPageStart"
        Me.txtOrderPageStart.RangeMaxValue = "9999"
        Me.txtOrderPageStart.RangeMinValue = "1"
        Me.txtOrderPageStart.Size = New System.Drawing.Size(62, 25)
        Me.txtOrderPageStart.TabIndex = 3
        Me.txtOrderPageStart.Text = "9999"
        Me.txtOrderPageStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelExBase1
        '
        Me.LabelExBase1.Location = New System.Drawing.Point(178, 83)
        Me.LabelExBase1.Name = "LabelExBase1"
        Me.LabelExBase1.Size = New System.Drawing.Size(22, 24)
        Me.LabelExBase1.TabIndex = 4
        Me.LabelExBase1.Text = "～"
        Me.LabelExBase1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rdoPrintPageRangeOrderPage
        '
        Me.rdoPrintPageRangeOrderPage.AutoSize = True
        Me.rdoPrintPageRangeOrderPage.ControlSetting.ViewItemName = "ページ範囲(ページ指定)"
        Me.rdoPrintPageRangeOrderPage.Location = New System.Drawing.Point(18, 83)
        Me.rdoPrintPageRangeOrderPage.Name = "rdoPrintPageRangeOrderPage"
        Me.rdoPrintPageRangeOrderPage.Size = New System.Drawing.Size(86, 22)
        Me.rdoPrintPageRangeOrderPage.TabIndex = 2
        Me.rdoPrintPageRangeOrderPage.Text = "ページ指定"
        Me.rdoPrintPageRangeOrderPage.UseVisualStyleBackColor = True
        '
        'rdoPrintPageRangeNowPage
        '
        Me.rdoPrintPageRangeNowPage.AutoSize = True
        Me.rdoPrintPageRangeNowPage.ControlSetting.ViewItemName = "ページ範囲(現在のページ)"
        Me.rdoPrintPageRangeNowPage.Location = New System.Drawing.Point(18, 55)
        Me.rdoPrintPageRangeNowPage.Name = "rdoPrintPageRangeNowPage"
        Me.rdoPrintPageRangeNowPage.Size = New System.Drawing.Size(98, 22)
        Me.rdoPrintPageRangeNowPage.TabIndex = 1
        Me.rdoPrintPageRangeNowPage.Text = "現在のページ"
        Me.rdoPrintPageRangeNowPage.UseVisualStyleBackColor = True
        '
        'rdoPrintPageRangeAllPage
        '
        Me.rdoPrintPageRangeAllPage.AutoSize = True
        Me.rdoPrintPageRangeAllPage.Checked = True
        Me.rdoPrintPageRangeAllPage.ClearValue = True
        Me.rdoPrintPageRangeAllPage.ControlSetting.ViewItemName = "ページ範囲(すべて)"
        Me.rdoPrintPageRangeAllPage.IsControlClear = True
        Me.rdoPrintPageRangeAllPage.Location = New System.Drawing.Point(18, 27)
        Me.rdoPrintPageRangeAllPage.Name = "rdoPrintPageRangeAllPage"
        Me.rdoPrintPageRangeAllPage.Size = New System.Drawing.Size(62, 22)
        Me.rdoPrintPageRangeAllPage.TabIndex = 0
        Me.rdoPrintPageRangeAllPage.TabStop = True
        Me.rdoPrintPageRangeAllPage.Text = "すべて"
        Me.rdoPrintPageRangeAllPage.UseVisualStyleBackColor = True
        '
        'GroupBoxExBase1
        '
        Me.GroupBoxExBase1.Controls.Add(Me.chkCollated)
        Me.GroupBoxExBase1.Controls.Add(Me.numNCopies)
        Me.GroupBoxExBase1.Controls.Add(Me.LabelExBase7)
        Me.GroupBoxExBase1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBoxExBase1.Location = New System.Drawing.Point(303, 89)
        Me.GroupBoxExBase1.Name = "GroupBoxExBase1"
        Me.GroupBoxExBase1.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBoxExBase1.Size = New System.Drawing.Size(150, 121)
        Me.GroupBoxExBase1.TabIndex = 2
        Me.GroupBoxExBase1.TabStop = False
        Me.GroupBoxExBase1.Text = "部数"
        '
        'chkCollated
        '
        Me.chkCollated.AutoSize = True
        Me.chkCollated.Checked = True
        Me.chkCollated.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCollated.ClearValue = True
        Me.chkCollated.ControlSetting.ViewItemName = "部単位の指定"
        Me.chkCollated.Location = New System.Drawing.Point(21, 57)
        Me.chkCollated.Name = "chkCollated"
        Me.chkCollated.Size = New System.Drawing.Size(99, 22)
        Me.chkCollated.TabIndex = 2
        Me.chkCollated.Text = "部単位で印刷"
        Me.chkCollated.UseVisualStyleBackColor = True
        '
        'numNCopies
        '
        Me.numNCopies.ClearValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numNCopies.ControlSetting.ViewItemName = "部数"
        Me.numNCopies.Location = New System.Drawing.Point(69, 26)
        Me.numNCopies.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numNCopies.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numNCopies.Name = "numNCopies"
        Me.numNCopies.Size = New System.Drawing.Size(58, 25)
        Me.numNCopies.TabIndex = 1
        Me.numNCopies.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'LabelExBase7
        '
        Me.LabelExBase7.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelExBase7.Location = New System.Drawing.Point(18, 28)
        Me.LabelExBase7.Name = "LabelExBase7"
        Me.LabelExBase7.Size = New System.Drawing.Size(45, 20)
        Me.LabelExBase7.TabIndex = 0
        Me.LabelExBase7.Text = "部数："
        Me.LabelExBase7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBoxExBase2
        '
        Me.GroupBoxExBase2.Controls.Add(Me.lblPrinterName)
        Me.GroupBoxExBase2.Controls.Add(Me.PictureBox1)
        Me.GroupBoxExBase2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBoxExBase2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxExBase2.Name = "GroupBoxExBase2"
        Me.GroupBoxExBase2.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBoxExBase2.Size = New System.Drawing.Size(441, 71)
        Me.GroupBoxExBase2.TabIndex = 0
        Me.GroupBoxExBase2.TabStop = False
        Me.GroupBoxExBase2.Text = "使用するプリンタ"
        '
        'lblPrinterName
        '
        Me.lblPrinterName.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrinterName.Location = New System.Drawing.Point(72, 32)
        Me.lblPrinterName.Name = "lblPrinterName"
        Me.lblPrinterName.Size = New System.Drawing.Size(346, 23)
        Me.lblPrinterName.TabIndex = 0
        Me.lblPrinterName.Text = "ここにプリンタ名が表示されます"
        Me.lblPrinterName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(18, 17)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'btnPrinterSelect
        '
        Me.btnPrinterSelect.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrinterSelect.Location = New System.Drawing.Point(12, 220)
        Me.btnPrinterSelect.Name = "btnPrinterSelect"
        Me.btnPrinterSelect.Size = New System.Drawing.Size(102, 35)
        Me.btnPrinterSelect.TabIndex = 5
        Me.btnPrinterSelect.Text = "プリンタの選択"
        Me.btnPrinterSelect.UseVisualStyleBackColor = True
        '
        'PrintOrderDialog
        '
        Me.ClientSize = New System.Drawing.Size(465, 267)
        Me.Controls.Add(Me.btnPrinterSelect)
        Me.Controls.Add(Me.GroupBoxExBase2)
        Me.Controls.Add(Me.GroupBoxExBase1)
        Me.Controls.Add(Me.grpPrintPageRange)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnPrint)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintOrderDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "印刷オプション"
        Me.grpPrintPageRange.ResumeLayout(False)
        Me.grpPrintPageRange.PerformLayout()
        Me.GroupBoxExBase1.ResumeLayout(False)
        Me.GroupBoxExBase1.PerformLayout()
        CType(Me.numNCopies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxExBase2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub


    Protected Friend WithEvents btnCancel As ZenneNo.Forms.ButtonExBase
    Protected Friend WithEvents btnPrint As ZenneNo.Forms.ButtonExBase
    Protected Friend WithEvents grpPrintPageRange As ZenneNo.Forms.GroupBoxExBase
    Protected Friend WithEvents rdoPrintPageRangeNowPage As ZenneNo.Forms.RadioButtonExBase
    Protected Friend WithEvents rdoPrintPageRangeAllPage As ZenneNo.Forms.RadioButtonExBase
    Protected Friend WithEvents rdoPrintPageRangeOrderPage As ZenneNo.Forms.RadioButtonExBase
    Protected Friend WithEvents txtOrderPageEnd As ZenneNo.Forms.TextBoxExBase
    Friend WithEvents LabelExBase1 As ZenneNo.Forms.LabelExBase
    Protected Friend WithEvents txtOrderPageStart As ZenneNo.Forms.TextBoxExBase
    Protected Friend WithEvents GroupBoxExBase1 As ZenneNo.Forms.GroupBoxExBase
    Friend WithEvents LabelExBase7 As ZenneNo.Forms.LabelExBase
    Friend WithEvents chkCollated As ZenneNo.Forms.CheckBoxExBase
    Friend WithEvents numNCopies As ZenneNo.Forms.NumericUpDownExBase
    Protected Friend WithEvents GroupBoxExBase2 As ZenneNo.Forms.GroupBoxExBase
    Friend WithEvents lblPrinterName As ZenneNo.Forms.LabelExBase
    Protected Friend WithEvents btnPrinterSelect As ZenneNo.Forms.ButtonExBase
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class

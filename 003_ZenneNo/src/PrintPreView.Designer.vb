<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintPreView
    Inherits ZenneNo.Forms.FormExBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintPreView))
        Me.tspMenu = New System.Windows.Forms.ToolStrip
        Me.mniPrint = New System.Windows.Forms.ToolStripButton
        Me.mniZoom = New System.Windows.Forms.ToolStripDropDownButton
        Me.TsmItemAuto = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmItem200 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmItem100 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmItem75 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmItem50 = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmItem25 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mniBackPage = New System.Windows.Forms.ToolStripButton
        Me.mniNowPage = New System.Windows.Forms.ToolStripTextBox
        Me.mniPageCount = New System.Windows.Forms.ToolStripLabel
        Me.mniNextPage = New System.Windows.Forms.ToolStripButton
        Me.ppvControl = New System.Windows.Forms.PrintPreviewControl
        Me.tspMenu.SuspendLayout()
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tspMenu
        '
        Me.tspMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniPrint, Me.mniZoom, Me.ToolStripSeparator1, Me.mniBackPage, Me.mniNowPage, Me.mniPageCount, Me.mniNextPage})
        Me.tspMenu.Location = New System.Drawing.Point(0, 0)
        Me.tspMenu.Name = "tspMenu"
        Me.tspMenu.Size = New System.Drawing.Size(1008, 25)
        Me.tspMenu.TabIndex = 0
        '
        'mniPrint
        '
        Me.mniPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mniPrint.Image = CType(resources.GetObject("mniPrint.Image"), System.Drawing.Image)
        Me.mniPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mniPrint.Name = "mniPrint"
        Me.mniPrint.Size = New System.Drawing.Size(23, 22)
        Me.mniPrint.Text = "印刷"
        Me.mniPrint.ToolTipText = "印刷"
        '
        'mniZoom
        '
        Me.mniZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mniZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmItemAuto, Me.TsmItem200, Me.TsmItem100, Me.TsmItem75, Me.TsmItem50, Me.TsmItem25})
        Me.mniZoom.Image = CType(resources.GetObject("mniZoom.Image"), System.Drawing.Image)
        Me.mniZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mniZoom.Name = "mniZoom"
        Me.mniZoom.Size = New System.Drawing.Size(29, 22)
        Me.mniZoom.Text = "ズーム"
        '
        'TsmItemAuto
        '
        Me.TsmItemAuto.Checked = True
        Me.TsmItemAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TsmItemAuto.Name = "TsmItemAuto"
        Me.TsmItemAuto.Size = New System.Drawing.Size(109, 22)
        Me.TsmItemAuto.Text = "自動"
        '
        'TsmItem200
        '
        Me.TsmItem200.CheckOnClick = True
        Me.TsmItem200.Name = "TsmItem200"
        Me.TsmItem200.Size = New System.Drawing.Size(109, 22)
        Me.TsmItem200.Text = "200%"
        '
        'TsmItem100
        '
        Me.TsmItem100.CheckOnClick = True
        Me.TsmItem100.Name = "TsmItem100"
        Me.TsmItem100.Size = New System.Drawing.Size(109, 22)
        Me.TsmItem100.Text = "100%"
        '
        'TsmItem75
        '
        Me.TsmItem75.CheckOnClick = True
        Me.TsmItem75.Name = "TsmItem75"
        Me.TsmItem75.Size = New System.Drawing.Size(109, 22)
        Me.TsmItem75.Text = "75%"
        '
        'TsmItem50
        '
        Me.TsmItem50.CheckOnClick = True
        Me.TsmItem50.Name = "TsmItem50"
        Me.TsmItem50.Size = New System.Drawing.Size(109, 22)
        Me.TsmItem50.Text = "50%"
        '
        'TsmItem25
        '
        Me.TsmItem25.CheckOnClick = True
        Me.TsmItem25.Name = "TsmItem25"
        Me.TsmItem25.Size = New System.Drawing.Size(109, 22)
        Me.TsmItem25.Text = "25%"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'mniBackPage
        '
        Me.mniBackPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mniBackPage.Image = CType(resources.GetObject("mniBackPage.Image"), System.Drawing.Image)
        Me.mniBackPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mniBackPage.Name = "mniBackPage"
        Me.mniBackPage.Size = New System.Drawing.Size(23, 22)
        Me.mniBackPage.Text = "前のページ"
        '
        'mniNowPage
        '
        Me.mniNowPage.AutoSize = False
        Me.mniNowPage.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.mniNowPage.MaxLength = 4
        Me.mniNowPage.Name = "mniNowPage"
        Me.mniNowPage.Size = New System.Drawing.Size(40, 20)
        Me.mniNowPage.Text = "1"
        Me.mniNowPage.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mniPageCount
        '
        Me.mniPageCount.Name = "mniPageCount"
        Me.mniPageCount.Size = New System.Drawing.Size(42, 22)
        Me.mniPageCount.Text = " / 999"
        '
        'mniNextPage
        '
        Me.mniNextPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mniNextPage.Image = CType(resources.GetObject("mniNextPage.Image"), System.Drawing.Image)
        Me.mniNextPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mniNextPage.Name = "mniNextPage"
        Me.mniNextPage.Size = New System.Drawing.Size(23, 22)
        Me.mniNextPage.Text = "次のページ"
        Me.mniNextPage.ToolTipText = "次のページ"
        '
        'ppvControl
        '
        Me.ppvControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ppvControl.Location = New System.Drawing.Point(0, 25)
        Me.ppvControl.Name = "ppvControl"
        Me.ppvControl.Size = New System.Drawing.Size(1008, 706)
        Me.ppvControl.TabIndex = 1
        '
        'PrintPreView
        '
        Me.ClientSize = New System.Drawing.Size(1008, 731)
        Me.Controls.Add(Me.ppvControl)
        Me.Controls.Add(Me.tspMenu)
        Me.EscKeyAction = ZenneNo.Forms.FormExBase.EscKeyActionList.CloseNoMessage
        Me.KeyPreview = True
        Me.Name = "PrintPreView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "プレビュー"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tspMenu.ResumeLayout(False)
        Me.tspMenu.PerformLayout()
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tspMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents mniPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents mniZoom As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TsmItemAuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmItem200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmItem100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmItem75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmItem50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmItem25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mniBackPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents mniNextPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mniNowPage As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents mniPageCount As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ppvControl As System.Windows.Forms.PrintPreviewControl

End Class

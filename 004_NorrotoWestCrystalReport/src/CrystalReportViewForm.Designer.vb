<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CrystalReportViewForm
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
        Me.btnRefresh = New ZenneNo.Forms.ButtonExBase()
        Me.dgvData = New ZenneNo.Forms.DataGridViewExBase()
        Me.btnMakeDummyRow = New ZenneNo.Forms.ButtonExBase()
        Me.spcMain = New System.Windows.Forms.SplitContainer()
        Me.rptViewer = New Norroto.West.CrystalReport.Forms.CrystalReportViewerExBase()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcMain.Panel1.SuspendLayout()
        Me.spcMain.Panel2.SuspendLayout()
        Me.spcMain.SuspendLayout()
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnRefresh
        '
        Me.btnRefresh.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRefresh.Location = New System.Drawing.Point(5, 5)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(110, 30)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "レポート再表示"
        Me.btnRefresh.UseVisualStyleBackColor = True
        Me.btnRefresh.Visible = False
        '
        'dgvData
        '
        Me.dgvData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.Location = New System.Drawing.Point(7, 39)
        Me.dgvData.Name = "dgvData"
        Me.dgvData.RowTemplate.Height = 21
        Me.dgvData.Size = New System.Drawing.Size(995, 265)
        Me.dgvData.TabIndex = 9
        '
        'btnMakeDummyRow
        '
        Me.btnMakeDummyRow.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMakeDummyRow.Location = New System.Drawing.Point(118, 5)
        Me.btnMakeDummyRow.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.btnMakeDummyRow.Name = "btnMakeDummyRow"
        Me.btnMakeDummyRow.Size = New System.Drawing.Size(110, 30)
        Me.btnMakeDummyRow.TabIndex = 10
        Me.btnMakeDummyRow.Text = "ダミー行作成"
        Me.btnMakeDummyRow.UseVisualStyleBackColor = True
        Me.btnMakeDummyRow.Visible = False
        '
        'spcMain
        '
        Me.spcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcMain.Location = New System.Drawing.Point(0, 0)
        Me.spcMain.Name = "spcMain"
        Me.spcMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcMain.Panel1
        '
        Me.spcMain.Panel1.Controls.Add(Me.rptViewer)
        '
        'spcMain.Panel2
        '
        Me.spcMain.Panel2.Controls.Add(Me.btnMakeDummyRow)
        Me.spcMain.Panel2.Controls.Add(Me.btnRefresh)
        Me.spcMain.Panel2.Controls.Add(Me.dgvData)
        Me.spcMain.Size = New System.Drawing.Size(1008, 731)
        Me.spcMain.SplitterDistance = 417
        Me.spcMain.TabIndex = 11
        '
        'rptViewer
        '
        Me.rptViewer.ActiveViewIndex = -1
        Me.rptViewer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rptViewer.DisplayGroupTree = False
        Me.rptViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rptViewer.Location = New System.Drawing.Point(0, 0)
        Me.rptViewer.Margin = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.rptViewer.Name = "rptViewer"
        Me.rptViewer.ReportManager = Nothing
        Me.rptViewer.SelectionFormula = ""
        Me.rptViewer.ShowPrintButton = False
        Me.rptViewer.Size = New System.Drawing.Size(1008, 417)
        Me.rptViewer.TabIndex = 0
        Me.rptViewer.ViewTimeSelectionFormula = ""
        '
        'CrystalReportViewForm
        '
        Me.ClientSize = New System.Drawing.Size(1008, 731)
        Me.Controls.Add(Me.spcMain)
        Me.KeyPreview = True
        Me.Name = "CrystalReportViewForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "プレビュー"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcMain.Panel1.ResumeLayout(False)
        Me.spcMain.Panel2.ResumeLayout(False)
        Me.spcMain.ResumeLayout(False)
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents rptViewer As Norroto.West.CrystalReport.Forms.CrystalReportViewerExBase
    Friend WithEvents btnRefresh As ZenneNo.Forms.ButtonExBase
    Friend WithEvents dgvData As ZenneNo.Forms.DataGridViewExBase
    Friend WithEvents btnMakeDummyRow As ZenneNo.Forms.ButtonExBase
    Friend WithEvents spcMain As System.Windows.Forms.SplitContainer
End Class

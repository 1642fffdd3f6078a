<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EasySearchWindow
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
		Dim dgvResult_AlternatingRowsDefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EasySearchWindow))
		Me.dgvResult = New ZenneNo.Forms.DataGridViewExBase
		Me.LabelExBase4 = New ZenneNo.Forms.LabelExBase
		Me.LabelExBase1 = New ZenneNo.Forms.LabelExBase
		CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'dgvResult
		'
		Me.dgvResult.AllowUserToAddRows = False
		Me.dgvResult.AllowUserToDeleteRows = False
		dgvResult_AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.SystemColors.InactiveBorder
		Me.dgvResult.AlternatingRowsDefaultCellStyle = dgvResult_AlternatingRowsDefaultCellStyle
		Me.dgvResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)), System.Windows.Forms.AnchorStyles)
		Me.dgvResult.ColumnHeadersHeight = 30
		Me.dgvResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
		Me.dgvResult.Location = New System.Drawing.Point(6, 85)
		Me.dgvResult.Name = "dgvResult"
		Me.dgvResult.ReadOnly = True
		Me.dgvResult.RowTemplate.Height = 30
		Me.dgvResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dgvResult.Size = New System.Drawing.Size(761, 242)
		Me.dgvResult.TabIndex = 64
		Me.dgvResult.ViewItemName = "検索結果"
		'
		'LabelExBase4
		'
		Me.LabelExBase4.BackColor = System.Drawing.Color.Transparent
		Me.LabelExBase4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.LabelExBase4.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.WebGradation
		Me.LabelExBase4.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.RoundRect
		Me.LabelExBase4.Location = New System.Drawing.Point(6, 7)
		Me.LabelExBase4.Name = "LabelExBase4"
		Me.LabelExBase4.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
		Me.LabelExBase4.PatternBackColorB = System.Drawing.Color.DimGray
		Me.LabelExBase4.PatternBackColorC = System.Drawing.Color.Black
		Me.LabelExBase4.PatternBackColorD = System.Drawing.Color.DimGray
		Me.LabelExBase4.PatternBorderColorA = System.Drawing.Color.DimGray
		Me.LabelExBase4.PatternBorderColorB = System.Drawing.Color.Black
		Me.LabelExBase4.PatternBorderColorC = System.Drawing.Color.Black
		Me.LabelExBase4.PatternBorderColorD = System.Drawing.Color.DimGray
		Me.LabelExBase4.PatternBorderSizeA = 2.0!
		Me.LabelExBase4.PatternForeColorA = System.Drawing.Color.WhiteSmoke
		Me.LabelExBase4.Size = New System.Drawing.Size(761, 32)
		Me.LabelExBase4.TabIndex = 66
		Me.LabelExBase4.Text = "絞込み条件 ･･･ 入力された内容で絞込みが実行されます(部分一致)"
		Me.LabelExBase4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'LabelExBase1
		'
		Me.LabelExBase1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)), System.Windows.Forms.AnchorStyles)
		Me.LabelExBase1.BackColor = System.Drawing.Color.Transparent
		Me.LabelExBase1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.LabelExBase1.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.WebGradation
		Me.LabelExBase1.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.RoundRect
		Me.LabelExBase1.Location = New System.Drawing.Point(6, 50)
		Me.LabelExBase1.Name = "LabelExBase1"
		Me.LabelExBase1.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
		Me.LabelExBase1.PatternBackColorB = System.Drawing.Color.DimGray
		Me.LabelExBase1.PatternBackColorC = System.Drawing.Color.Black
		Me.LabelExBase1.PatternBackColorD = System.Drawing.Color.DimGray
		Me.LabelExBase1.PatternBorderColorA = System.Drawing.Color.DimGray
		Me.LabelExBase1.PatternBorderColorB = System.Drawing.Color.Black
		Me.LabelExBase1.PatternBorderColorC = System.Drawing.Color.Black
		Me.LabelExBase1.PatternBorderColorD = System.Drawing.Color.DimGray
		Me.LabelExBase1.PatternBorderSizeA = 2.0!
		Me.LabelExBase1.PatternForeColorA = System.Drawing.Color.WhiteSmoke
		Me.LabelExBase1.Size = New System.Drawing.Size(761, 32)
		Me.LabelExBase1.TabIndex = 67
		Me.LabelExBase1.Text = "絞込み結果 ･･･ 表示された一覧より目的の内容を選択してください"
		Me.LabelExBase1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'EasySearchWindow
		'
		Me.ClientSize = New System.Drawing.Size(774, 333)
		Me.Controls.Add(Me.LabelExBase1)
		Me.Controls.Add(Me.LabelExBase4)
		Me.Controls.Add(Me.dgvResult)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.EscKeyAction = ZenneNo.Forms.FormExBase.EscKeyActionList.CloseNoMessage
		Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "EasySearchWindow"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "簡易検索"
		CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents dgvResult As ZenneNo.Forms.DataGridViewExBase
	Friend WithEvents LabelExBase4 As ZenneNo.Forms.LabelExBase
	Friend WithEvents LabelExBase1 As ZenneNo.Forms.LabelExBase

End Class

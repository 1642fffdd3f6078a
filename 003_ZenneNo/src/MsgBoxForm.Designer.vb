<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MsgBoxForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlMsg = New System.Windows.Forms.Panel
        Me.lblMsg = New System.Windows.Forms.Label
        Me.flpExcute = New System.Windows.Forms.FlowLayoutPanel
        Me.btnExcute1 = New ZenneNo.Forms.ButtonExBase
        Me.btnExcute2 = New ZenneNo.Forms.ButtonExBase
        Me.btnExcute3 = New ZenneNo.Forms.ButtonExBase
        Me.btnExcute4 = New ZenneNo.Forms.ButtonExBase
        Me.btnExcute5 = New ZenneNo.Forms.ButtonExBase
        Me.pnlMsg.SuspendLayout()
        Me.flpExcute.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMsg
        '
        Me.pnlMsg.AutoScroll = True
        Me.pnlMsg.Controls.Add(Me.lblMsg)
        Me.pnlMsg.Location = New System.Drawing.Point(60, 9)
        Me.pnlMsg.Name = "pnlMsg"
        Me.pnlMsg.Padding = New System.Windows.Forms.Padding(10)
        Me.pnlMsg.Size = New System.Drawing.Size(710, 511)
        Me.pnlMsg.TabIndex = 5
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Location = New System.Drawing.Point(10, 10)
        Me.lblMsg.MaximumSize = New System.Drawing.Size(670, 100000)
        Me.lblMsg.MinimumSize = New System.Drawing.Size(400, 24)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(400, 24)
        Me.lblMsg.TabIndex = 2
        Me.lblMsg.Text = "ここにメッセージを表示します"
        '
        'flpExcute
        '
        Me.flpExcute.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.flpExcute.AutoSize = True
        Me.flpExcute.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpExcute.Controls.Add(Me.btnExcute1)
        Me.flpExcute.Controls.Add(Me.btnExcute2)
        Me.flpExcute.Controls.Add(Me.btnExcute3)
        Me.flpExcute.Controls.Add(Me.btnExcute4)
        Me.flpExcute.Controls.Add(Me.btnExcute5)
        Me.flpExcute.Location = New System.Drawing.Point(60, 525)
        Me.flpExcute.MaximumSize = New System.Drawing.Size(900, 57)
        Me.flpExcute.MinimumSize = New System.Drawing.Size(10, 45)
        Me.flpExcute.Name = "flpExcute"
        Me.flpExcute.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.flpExcute.Size = New System.Drawing.Size(575, 45)
        Me.flpExcute.TabIndex = 6
        Me.flpExcute.WrapContents = False
        '
        'btnExcute1
        '
        Me.btnExcute1.AutoSize = True
        Me.btnExcute1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnExcute1.Location = New System.Drawing.Point(8, 3)
        Me.btnExcute1.MaximumSize = New System.Drawing.Size(200, 39)
        Me.btnExcute1.MinimumSize = New System.Drawing.Size(107, 39)
        Me.btnExcute1.Name = "btnExcute1"
        Me.btnExcute1.Size = New System.Drawing.Size(107, 39)
        Me.btnExcute1.TabIndex = 0
        Me.btnExcute1.Text = "ボタン１"
        Me.btnExcute1.UseVisualStyleBackColor = True
        '
        'btnExcute2
        '
        Me.btnExcute2.AutoSize = True
        Me.btnExcute2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnExcute2.Location = New System.Drawing.Point(121, 3)
        Me.btnExcute2.MaximumSize = New System.Drawing.Size(200, 39)
        Me.btnExcute2.MinimumSize = New System.Drawing.Size(107, 39)
        Me.btnExcute2.Name = "btnExcute2"
        Me.btnExcute2.Size = New System.Drawing.Size(107, 39)
        Me.btnExcute2.TabIndex = 1
        Me.btnExcute2.Text = "ボタン２"
        Me.btnExcute2.UseVisualStyleBackColor = True
        '
        'btnExcute3
        '
        Me.btnExcute3.AutoSize = True
        Me.btnExcute3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnExcute3.Location = New System.Drawing.Point(234, 3)
        Me.btnExcute3.MaximumSize = New System.Drawing.Size(200, 39)
        Me.btnExcute3.MinimumSize = New System.Drawing.Size(107, 39)
        Me.btnExcute3.Name = "btnExcute3"
        Me.btnExcute3.Size = New System.Drawing.Size(107, 39)
        Me.btnExcute3.TabIndex = 2
        Me.btnExcute3.Text = "ボタン３"
        Me.btnExcute3.UseVisualStyleBackColor = True
        '
        'btnExcute4
        '
        Me.btnExcute4.AutoSize = True
        Me.btnExcute4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnExcute4.Location = New System.Drawing.Point(347, 3)
        Me.btnExcute4.MaximumSize = New System.Drawing.Size(200, 39)
        Me.btnExcute4.MinimumSize = New System.Drawing.Size(107, 39)
        Me.btnExcute4.Name = "btnExcute4"
        Me.btnExcute4.Size = New System.Drawing.Size(107, 39)
        Me.btnExcute4.TabIndex = 3
        Me.btnExcute4.Text = "ボタン４"
        Me.btnExcute4.UseVisualStyleBackColor = True
        '
        'btnExcute5
        '
        Me.btnExcute5.AutoSize = True
        Me.btnExcute5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnExcute5.Location = New System.Drawing.Point(460, 3)
        Me.btnExcute5.MaximumSize = New System.Drawing.Size(200, 39)
        Me.btnExcute5.MinimumSize = New System.Drawing.Size(107, 39)
        Me.btnExcute5.Name = "btnExcute5"
        Me.btnExcute5.Size = New System.Drawing.Size(107, 39)
        Me.btnExcute5.TabIndex = 5
        Me.btnExcute5.Text = "ボタン５"
        Me.btnExcute5.UseVisualStyleBackColor = True
        '
        'MsgBoxForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(702, 573)
        Me.ControlBox = False
        Me.Controls.Add(Me.flpExcute)
        Me.Controls.Add(Me.pnlMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 130)
        Me.Name = "MsgBoxForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "　"
        Me.pnlMsg.ResumeLayout(False)
        Me.pnlMsg.PerformLayout()
        Me.flpExcute.ResumeLayout(False)
        Me.flpExcute.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlMsg As System.Windows.Forms.Panel
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents flpExcute As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnExcute1 As ZenneNo.Forms.ButtonExBase
    Friend WithEvents btnExcute2 As ZenneNo.Forms.ButtonExBase
    Friend WithEvents btnExcute3 As ZenneNo.Forms.ButtonExBase
    Friend WithEvents btnExcute4 As ZenneNo.Forms.ButtonExBase
    Friend WithEvents btnExcute5 As ZenneNo.Forms.ButtonExBase
End Class

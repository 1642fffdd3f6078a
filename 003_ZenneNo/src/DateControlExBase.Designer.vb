<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateControlExBase
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.lblMinute = New ZenneNo.Forms.LabelExBase
        Me.lblHour = New ZenneNo.Forms.LabelExBase
        Me.txtMinute = New ZenneNo.Forms.TextBoxExBase
        Me.txtHour = New ZenneNo.Forms.TextBoxExBase
        Me.lblDay = New ZenneNo.Forms.LabelExBase
        Me.lblMonth = New ZenneNo.Forms.LabelExBase
        Me.lblYear = New ZenneNo.Forms.LabelExBase
        Me.txtDay = New ZenneNo.Forms.TextBoxExBase
        Me.txtMonth = New ZenneNo.Forms.TextBoxExBase
        Me.txtYear = New ZenneNo.Forms.TextBoxExBase
        Me.SuspendLayout()
        '
        'lblMinute
        '
        Me.lblMinute.Location = New System.Drawing.Point(247, 3)
        Me.lblMinute.Margin = New System.Windows.Forms.Padding(0)
        Me.lblMinute.Name = "lblMinute"
        Me.lblMinute.Size = New System.Drawing.Size(17, 12)
        Me.lblMinute.TabIndex = 15
        Me.lblMinute.Text = "分"
        Me.lblMinute.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMinute.Visible = False
        '
        'lblHour
        '
        Me.lblHour.Location = New System.Drawing.Point(196, 3)
        Me.lblHour.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHour.Name = "lblHour"
        Me.lblHour.Size = New System.Drawing.Size(17, 12)
        Me.lblHour.TabIndex = 14
        Me.lblHour.Text = "時"
        Me.lblHour.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblHour.Visible = False
        '
        'txtMinute
        '
        Me.txtMinute.IsControlClear = False
        Me.txtMinute.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Number
        Me.txtMinute.IsAutoFormat = ZenneNo.Forms.TextBoxExBase.AutoFormatList.PadZero
        Me.txtMinute.Location = New System.Drawing.Point(216, 0)
        Me.txtMinute.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.txtMinute.MaxLength = 2
        Me.txtMinute.Name = "txtMinute"
        Me.txtMinute.RangeMaxValue = "59"
        Me.txtMinute.RangeMinValue = "00"
        Me.txtMinute.Size = New System.Drawing.Size(28, 19)
        Me.txtMinute.TabIndex = 4
        Me.txtMinute.Visible = False
        '
        'txtHour
        '
        Me.txtHour.IsControlClear = False
        Me.txtHour.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Number
        Me.txtHour.IsAutoFormat = ZenneNo.Forms.TextBoxExBase.AutoFormatList.PadZero
        Me.txtHour.Location = New System.Drawing.Point(165, 0)
        Me.txtHour.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.txtHour.MaxLength = 2
        Me.txtHour.Name = "txtHour"
        Me.txtHour.RangeMaxValue = "36"
        Me.txtHour.RangeMinValue = "00"
        Me.txtHour.Size = New System.Drawing.Size(28, 19)
        Me.txtHour.TabIndex = 3
        Me.txtHour.Visible = False
        '
        'lblDay
        '
        Me.lblDay.Location = New System.Drawing.Point(145, 3)
        Me.lblDay.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(17, 12)
        Me.lblDay.TabIndex = 11
        Me.lblDay.Text = "日"
        Me.lblDay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMonth
        '
        Me.lblMonth.Location = New System.Drawing.Point(94, 3)
        Me.lblMonth.Margin = New System.Windows.Forms.Padding(0)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.Size = New System.Drawing.Size(17, 12)
        Me.lblMonth.TabIndex = 10
        Me.lblMonth.Text = "月"
        Me.lblMonth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblYear
        '
        Me.lblYear.Location = New System.Drawing.Point(43, 3)
        Me.lblYear.Margin = New System.Windows.Forms.Padding(0)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(17, 12)
        Me.lblYear.TabIndex = 9
        Me.lblYear.Text = "年"
        Me.lblYear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtDay
        '
        Me.txtDay.IsControlClear = False
        Me.txtDay.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Number
        Me.txtDay.IsAutoFormat = ZenneNo.Forms.TextBoxExBase.AutoFormatList.PadZero
        Me.txtDay.Location = New System.Drawing.Point(114, 0)
        Me.txtDay.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.txtDay.MaxLength = 2
        Me.txtDay.Name = "txtDay"
        Me.txtDay.RangeMaxValue = "31"
        Me.txtDay.RangeMinValue = "01"
        Me.txtDay.Size = New System.Drawing.Size(28, 19)
        Me.txtDay.TabIndex = 2
        '
        'txtMonth
        '
        Me.txtMonth.IsControlClear = False
        Me.txtMonth.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Number
        Me.txtMonth.IsAutoFormat = ZenneNo.Forms.TextBoxExBase.AutoFormatList.PadZero
        Me.txtMonth.Location = New System.Drawing.Point(63, 0)
        Me.txtMonth.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.txtMonth.MaxLength = 2
        Me.txtMonth.Name = "txtMonth"
        Me.txtMonth.RangeMaxValue = "12"
        Me.txtMonth.RangeMinValue = "01"
        Me.txtMonth.Size = New System.Drawing.Size(28, 19)
        Me.txtMonth.TabIndex = 1
        '
        'txtYear
        '
        Me.txtYear.IsControlClear = False
        Me.txtYear.ErrorCheckType = ZenneNo.Forms.TextBoxExBase.ErrorCheckTypeList.Number
        Me.txtYear.IsAutoFormat = ZenneNo.Forms.TextBoxExBase.AutoFormatList.PadZero
        Me.txtYear.Location = New System.Drawing.Point(0, 0)
        Me.txtYear.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.txtYear.MaxLength = 4
        Me.txtYear.Name = "txtYear"
        Me.txtYear.RangeMaxValue = "9999"
        Me.txtYear.RangeMinValue = "0001"
        Me.txtYear.Size = New System.Drawing.Size(40, 19)
        Me.txtYear.TabIndex = 0
        '
        'DateControlExBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.lblMinute)
        Me.Controls.Add(Me.lblHour)
        Me.Controls.Add(Me.txtMinute)
        Me.Controls.Add(Me.txtHour)
        Me.Controls.Add(Me.lblDay)
        Me.Controls.Add(Me.lblMonth)
        Me.Controls.Add(Me.lblYear)
        Me.Controls.Add(Me.txtDay)
        Me.Controls.Add(Me.txtMonth)
        Me.Controls.Add(Me.txtYear)
        Me.Name = "DateControlExBase"
        Me.Size = New System.Drawing.Size(267, 19)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblDay As ZenneNo.Forms.LabelExBase
    Private WithEvents lblMonth As ZenneNo.Forms.LabelExBase
    Private WithEvents lblYear As ZenneNo.Forms.LabelExBase
    Private WithEvents txtDay As ZenneNo.Forms.TextBoxExBase
    Private WithEvents txtMonth As ZenneNo.Forms.TextBoxExBase
    Private WithEvents txtYear As ZenneNo.Forms.TextBoxExBase
    Private WithEvents lblMinute As ZenneNo.Forms.LabelExBase
    Private WithEvents lblHour As ZenneNo.Forms.LabelExBase
    Private WithEvents txtMinute As ZenneNo.Forms.TextBoxExBase
    Private WithEvents txtHour As ZenneNo.Forms.TextBoxExBase

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalendarWindow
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
        Me.myCalendar = New ZenneNo.Forms.MonthCalendarExBase()
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'myCalendar
        '
        Me.myCalendar.Location = New System.Drawing.Point(0, 0)
        Me.myCalendar.MaxSelectionCount = 1
        Me.myCalendar.Name = "myCalendar"
        Me.myCalendar.TabIndex = 0
        '
        'CalendarWindow
        '
        Me.ClientSize = New System.Drawing.Size(324, 282)
        Me.Controls.Add(Me.myCalendar)
        Me.EscKeyAction = ZenneNo.Forms.FormExBase.EscKeyActionList.CloseNoMessage
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalendarWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " 日付を選択してください"
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents myCalendar As ZenneNo.Forms.MonthCalendarExBase
End Class

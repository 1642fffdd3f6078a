<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SSS
    Inherits Norroto.Ss.Smartcat.Forms.FormEx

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
        Dim linkControlSetteing1 As ZenneNo.Forms.LinkControlSetteing = New ZenneNo.Forms.LinkControlSetteing()
        Dim linkControlSetteing2 As ZenneNo.Forms.LinkControlSetteing = New ZenneNo.Forms.LinkControlSetteing()
        Dim linkControlSetteing3 As ZenneNo.Forms.LinkControlSetteing = New ZenneNo.Forms.LinkControlSetteing()
        Dim linkControlSetteing4 As ZenneNo.Forms.LinkControlSetteing = New ZenneNo.Forms.LinkControlSetteing()
        Dim linkControlSetteing5 As ZenneNo.Forms.LinkControlSetteing = New ZenneNo.Forms.LinkControlSetteing()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SSS))
        Dim inputAreaPanelsSetting1 As ZenneNo.Forms.InputAreaPanelsSetting = New ZenneNo.Forms.InputAreaPanelsSetting()
        Me.lblDbName = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.lblDbPort = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.lblDbHost = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.lblDbPassword = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.lblDbUser = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.pnlExec1 = New Norroto.Ss.Smartcat.Forms.PanelEx()
        Me.btnPatternFolder = New Norroto.Ss.Smartcat.Forms.ButtonEx()
        Me.cmbPattern = New Norroto.Ss.Smartcat.Forms.ComboBoxEx()
        Me.pnlOption = New Norroto.Ss.Smartcat.Forms.PanelEx()
        Me.txtDbName = New Norroto.Ss.Smartcat.Forms.TextBoxEx()
        Me.txtDbPort = New Norroto.Ss.Smartcat.Forms.TextBoxEx()
        Me.txtDbHost = New Norroto.Ss.Smartcat.Forms.TextBoxEx()
        Me.txtDbPassword = New Norroto.Ss.Smartcat.Forms.TextBoxEx()
        Me.txtDbUser = New Norroto.Ss.Smartcat.Forms.TextBoxEx()
        Me.chkSkipPostgres = New Norroto.Ss.Smartcat.Forms.CheckBoxEx()
        Me.txtInstallPath = New Norroto.Ss.Smartcat.Forms.TextBoxEx()
        Me.lblInstallPath = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.lblOption = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.txtPatternFolder = New Norroto.Ss.Smartcat.Forms.TextBoxEx()
        Me.lblPatternFolder = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.txtCompanyName = New Norroto.Ss.Smartcat.Forms.TextBoxEx()
        Me.lblCompanyName = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.btnExec1 = New Norroto.Ss.Smartcat.Forms.ButtonEx()
        Me.lblInfo = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.fbdPattern = New Norroto.Ss.Smartcat.Forms.FolderBrowserDialogEx()
        Me.lblXmlInfo = New Norroto.Ss.Smartcat.Forms.LabelEx()
        Me.pnlExec1.SuspendLayout()
        Me.pnlOption.SuspendLayout()
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDbName
        '
        Me.lblDbName.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDbName.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblDbName.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblDbName.Location = New System.Drawing.Point(12, 145)
        Me.lblDbName.Name = "lblDbName"
        Me.lblDbName.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblDbName.PatternBackColorA = System.Drawing.Color.LightCyan
        Me.lblDbName.PatternBackColorB = System.Drawing.Color.LightCyan
        Me.lblDbName.PatternBackColorC = System.Drawing.Color.LightCyan
        Me.lblDbName.PatternBackColorD = System.Drawing.Color.LightCyan
        Me.lblDbName.PatternBorderColorA = System.Drawing.Color.DarkCyan
        Me.lblDbName.PatternBorderColorB = System.Drawing.Color.DarkCyan
        Me.lblDbName.PatternBorderColorC = System.Drawing.Color.DarkCyan
        Me.lblDbName.PatternBorderColorD = System.Drawing.Color.DarkCyan
        Me.lblDbName.PatternBorderSizeA = 2.0!
        Me.lblDbName.PatternBorderSizeB = 2.0!
        Me.lblDbName.Size = New System.Drawing.Size(127, 23)
        Me.lblDbName.TabIndex = 8
        Me.lblDbName.Text = "DB名"
        Me.lblDbName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDbPort
        '
        Me.lblDbPort.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDbPort.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblDbPort.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblDbPort.Location = New System.Drawing.Point(12, 204)
        Me.lblDbPort.Name = "lblDbPort"
        Me.lblDbPort.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblDbPort.PatternBackColorA = System.Drawing.Color.LightCyan
        Me.lblDbPort.PatternBackColorB = System.Drawing.Color.LightCyan
        Me.lblDbPort.PatternBackColorC = System.Drawing.Color.LightCyan
        Me.lblDbPort.PatternBackColorD = System.Drawing.Color.LightCyan
        Me.lblDbPort.PatternBorderColorA = System.Drawing.Color.DarkCyan
        Me.lblDbPort.PatternBorderColorB = System.Drawing.Color.DarkCyan
        Me.lblDbPort.PatternBorderColorC = System.Drawing.Color.DarkCyan
        Me.lblDbPort.PatternBorderColorD = System.Drawing.Color.DarkCyan
        Me.lblDbPort.PatternBorderSizeA = 2.0!
        Me.lblDbPort.PatternBorderSizeB = 2.0!
        Me.lblDbPort.Size = New System.Drawing.Size(127, 23)
        Me.lblDbPort.TabIndex = 12
        Me.lblDbPort.Text = "DBポート"
        Me.lblDbPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDbHost
        '
        Me.lblDbHost.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDbHost.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblDbHost.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblDbHost.Location = New System.Drawing.Point(12, 175)
        Me.lblDbHost.Name = "lblDbHost"
        Me.lblDbHost.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblDbHost.PatternBackColorA = System.Drawing.Color.LightCyan
        Me.lblDbHost.PatternBackColorB = System.Drawing.Color.LightCyan
        Me.lblDbHost.PatternBackColorC = System.Drawing.Color.LightCyan
        Me.lblDbHost.PatternBackColorD = System.Drawing.Color.LightCyan
        Me.lblDbHost.PatternBorderColorA = System.Drawing.Color.DarkCyan
        Me.lblDbHost.PatternBorderColorB = System.Drawing.Color.DarkCyan
        Me.lblDbHost.PatternBorderColorC = System.Drawing.Color.DarkCyan
        Me.lblDbHost.PatternBorderColorD = System.Drawing.Color.DarkCyan
        Me.lblDbHost.PatternBorderSizeA = 2.0!
        Me.lblDbHost.PatternBorderSizeB = 2.0!
        Me.lblDbHost.Size = New System.Drawing.Size(127, 23)
        Me.lblDbHost.TabIndex = 10
        Me.lblDbHost.Text = "DBホスト"
        Me.lblDbHost.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDbPassword
        '
        Me.lblDbPassword.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDbPassword.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblDbPassword.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblDbPassword.Location = New System.Drawing.Point(12, 116)
        Me.lblDbPassword.Name = "lblDbPassword"
        Me.lblDbPassword.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblDbPassword.PatternBackColorA = System.Drawing.Color.LightCyan
        Me.lblDbPassword.PatternBackColorB = System.Drawing.Color.LightCyan
        Me.lblDbPassword.PatternBackColorC = System.Drawing.Color.LightCyan
        Me.lblDbPassword.PatternBackColorD = System.Drawing.Color.LightCyan
        Me.lblDbPassword.PatternBorderColorA = System.Drawing.Color.DarkCyan
        Me.lblDbPassword.PatternBorderColorB = System.Drawing.Color.DarkCyan
        Me.lblDbPassword.PatternBorderColorC = System.Drawing.Color.DarkCyan
        Me.lblDbPassword.PatternBorderColorD = System.Drawing.Color.DarkCyan
        Me.lblDbPassword.PatternBorderSizeA = 2.0!
        Me.lblDbPassword.PatternBorderSizeB = 2.0!
        Me.lblDbPassword.Size = New System.Drawing.Size(127, 23)
        Me.lblDbPassword.TabIndex = 6
        Me.lblDbPassword.Text = "DBパスワード"
        Me.lblDbPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDbUser
        '
        Me.lblDbUser.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDbUser.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblDbUser.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblDbUser.Location = New System.Drawing.Point(12, 87)
        Me.lblDbUser.Name = "lblDbUser"
        Me.lblDbUser.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblDbUser.PatternBackColorA = System.Drawing.Color.LightCyan
        Me.lblDbUser.PatternBackColorB = System.Drawing.Color.LightCyan
        Me.lblDbUser.PatternBackColorC = System.Drawing.Color.LightCyan
        Me.lblDbUser.PatternBackColorD = System.Drawing.Color.LightCyan
        Me.lblDbUser.PatternBorderColorA = System.Drawing.Color.DarkCyan
        Me.lblDbUser.PatternBorderColorB = System.Drawing.Color.DarkCyan
        Me.lblDbUser.PatternBorderColorC = System.Drawing.Color.DarkCyan
        Me.lblDbUser.PatternBorderColorD = System.Drawing.Color.DarkCyan
        Me.lblDbUser.PatternBorderSizeA = 2.0!
        Me.lblDbUser.PatternBorderSizeB = 2.0!
        Me.lblDbUser.Size = New System.Drawing.Size(127, 23)
        Me.lblDbUser.TabIndex = 4
        Me.lblDbUser.Text = "DBユーザ"
        Me.lblDbUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlExec1
        '
        Me.pnlExec1.AutoSize = True
        Me.pnlExec1.Controls.Add(Me.btnPatternFolder)
        Me.pnlExec1.Controls.Add(Me.cmbPattern)
        Me.pnlExec1.Controls.Add(Me.pnlOption)
        Me.pnlExec1.Controls.Add(Me.txtPatternFolder)
        Me.pnlExec1.Controls.Add(Me.lblPatternFolder)
        Me.pnlExec1.Controls.Add(Me.txtCompanyName)
        Me.pnlExec1.Controls.Add(Me.lblCompanyName)
        Me.pnlExec1.Controls.Add(Me.btnExec1)
        Me.pnlExec1.Location = New System.Drawing.Point(11, 12)
        Me.pnlExec1.Name = "pnlExec1"
        Me.pnlExec1.Size = New System.Drawing.Size(459, 395)
        Me.pnlExec1.TabIndex = 0
        '
        'btnPatternFolder
        '
        Me.btnPatternFolder.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.btnPatternFolder.Location = New System.Drawing.Point(416, 42)
        Me.btnPatternFolder.Name = "btnPatternFolder"
        Me.btnPatternFolder.Size = New System.Drawing.Size(35, 23)
        Me.btnPatternFolder.TabIndex = 4
        Me.btnPatternFolder.Text = "..."
        Me.btnPatternFolder.UseVisualStyleBackColor = True
        Me.btnPatternFolder.Visible = False
        '
        'cmbPattern
        '
        Me.cmbPattern.ControlSetting.ViewItemName = "パターン"
        Me.cmbPattern.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.cmbPattern.FormattingEnabled = True
        Me.cmbPattern.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbPattern.Location = New System.Drawing.Point(148, 41)
        Me.cmbPattern.MustInputType = ZenneNo.Forms.ComboBoxExBase.MustInputTypeList.NotNull
        Me.cmbPattern.Name = "cmbPattern"
        Me.cmbPattern.Size = New System.Drawing.Size(267, 24)
        Me.cmbPattern.TabIndex = 5
        '
        'pnlOption
        '
        Me.pnlOption.Controls.Add(Me.lblDbName)
        Me.pnlOption.Controls.Add(Me.txtDbName)
        Me.pnlOption.Controls.Add(Me.txtDbPort)
        Me.pnlOption.Controls.Add(Me.lblDbPort)
        Me.pnlOption.Controls.Add(Me.txtDbHost)
        Me.pnlOption.Controls.Add(Me.lblDbHost)
        Me.pnlOption.Controls.Add(Me.txtDbPassword)
        Me.pnlOption.Controls.Add(Me.lblDbPassword)
        Me.pnlOption.Controls.Add(Me.txtDbUser)
        Me.pnlOption.Controls.Add(Me.lblDbUser)
        Me.pnlOption.Controls.Add(Me.chkSkipPostgres)
        Me.pnlOption.Controls.Add(Me.txtInstallPath)
        Me.pnlOption.Controls.Add(Me.lblInstallPath)
        Me.pnlOption.Controls.Add(Me.lblOption)
        Me.pnlOption.Location = New System.Drawing.Point(3, 151)
        Me.pnlOption.Name = "pnlOption"
        Me.pnlOption.Size = New System.Drawing.Size(453, 238)
        Me.pnlOption.TabIndex = 7
        Me.pnlOption.TabStop = True
        Me.pnlOption.Visible = False
        '
        'txtDbName
        '
        Me.txtDbName.ControlFromToTarget = Nothing
        Me.txtDbName.ControlSetting.ViewItemName = "DB名"
        Me.txtDbName.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.txtDbName.ImeMode = System.Windows.Forms.ImeMode.Disable
        linkControlSetteing1.LinkControl = Me.lblDbName
        Me.txtDbName.LinkControl.Add(linkControlSetteing1)
        Me.txtDbName.Location = New System.Drawing.Point(145, 145)
        Me.txtDbName.Name = "txtDbName"
        Me.txtDbName.Size = New System.Drawing.Size(267, 23)
        Me.txtDbName.TabIndex = 9
        Me.txtDbName.Text = "OK"
        '
        'txtDbPort
        '
        Me.txtDbPort.ControlFromToTarget = Nothing
        Me.txtDbPort.ControlSetting.ViewItemName = "DBポート"
        Me.txtDbPort.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.txtDbPort.ImeMode = System.Windows.Forms.ImeMode.Disable
        linkControlSetteing2.LinkControl = Me.lblDbPort
        Me.txtDbPort.LinkControl.Add(linkControlSetteing2)
        Me.txtDbPort.Location = New System.Drawing.Point(145, 204)
        Me.txtDbPort.Name = "txtDbPort"
        Me.txtDbPort.Size = New System.Drawing.Size(267, 23)
        Me.txtDbPort.TabIndex = 13
        Me.txtDbPort.Text = "OK"
        '
        'txtDbHost
        '
        Me.txtDbHost.ControlFromToTarget = Nothing
        Me.txtDbHost.ControlSetting.ViewItemName = "DBホスト"
        Me.txtDbHost.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.txtDbHost.ImeMode = System.Windows.Forms.ImeMode.Disable
        linkControlSetteing3.LinkControl = Me.lblDbHost
        Me.txtDbHost.LinkControl.Add(linkControlSetteing3)
        Me.txtDbHost.Location = New System.Drawing.Point(145, 175)
        Me.txtDbHost.Name = "txtDbHost"
        Me.txtDbHost.Size = New System.Drawing.Size(267, 23)
        Me.txtDbHost.TabIndex = 11
        Me.txtDbHost.Text = "OK"
        '
        'txtDbPassword
        '
        Me.txtDbPassword.ControlFromToTarget = Nothing
        Me.txtDbPassword.ControlSetting.ViewItemName = "DBパスワード"
        Me.txtDbPassword.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.txtDbPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        linkControlSetteing4.LinkControl = Me.lblDbPassword
        Me.txtDbPassword.LinkControl.Add(linkControlSetteing4)
        Me.txtDbPassword.Location = New System.Drawing.Point(145, 116)
        Me.txtDbPassword.Name = "txtDbPassword"
        Me.txtDbPassword.Size = New System.Drawing.Size(267, 23)
        Me.txtDbPassword.TabIndex = 7
        Me.txtDbPassword.Text = "OK"
        '
        'txtDbUser
        '
        Me.txtDbUser.ControlFromToTarget = Nothing
        Me.txtDbUser.ControlSetting.ViewItemName = "DBユーザ"
        Me.txtDbUser.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.txtDbUser.ImeMode = System.Windows.Forms.ImeMode.Disable
        linkControlSetteing5.LinkControl = Me.lblDbUser
        Me.txtDbUser.LinkControl.Add(linkControlSetteing5)
        Me.txtDbUser.Location = New System.Drawing.Point(145, 87)
        Me.txtDbUser.Name = "txtDbUser"
        Me.txtDbUser.Size = New System.Drawing.Size(267, 23)
        Me.txtDbUser.TabIndex = 5
        Me.txtDbUser.Text = "OK"
        '
        'chkSkipPostgres
        '
        Me.chkSkipPostgres.AutoSize = True
        Me.chkSkipPostgres.Location = New System.Drawing.Point(264, 65)
        Me.chkSkipPostgres.Name = "chkSkipPostgres"
        Me.chkSkipPostgres.Size = New System.Drawing.Size(168, 16)
        Me.chkSkipPostgres.TabIndex = 3
        Me.chkSkipPostgres.Text = "PostgreSQL接続をスキップ"
        Me.chkSkipPostgres.UseVisualStyleBackColor = True
        '
        'txtInstallPath
        '
        Me.txtInstallPath.ControlFromToTarget = Nothing
        Me.txtInstallPath.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.txtInstallPath.Location = New System.Drawing.Point(145, 36)
        Me.txtInstallPath.Name = "txtInstallPath"
        Me.txtInstallPath.Size = New System.Drawing.Size(267, 23)
        Me.txtInstallPath.TabIndex = 2
        Me.txtInstallPath.Text = "OK"
        '
        'lblInstallPath
        '
        Me.lblInstallPath.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblInstallPath.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblInstallPath.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblInstallPath.Location = New System.Drawing.Point(12, 36)
        Me.lblInstallPath.Name = "lblInstallPath"
        Me.lblInstallPath.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblInstallPath.PatternBackColorA = System.Drawing.Color.LightCyan
        Me.lblInstallPath.PatternBackColorB = System.Drawing.Color.LightCyan
        Me.lblInstallPath.PatternBackColorC = System.Drawing.Color.LightCyan
        Me.lblInstallPath.PatternBackColorD = System.Drawing.Color.LightCyan
        Me.lblInstallPath.PatternBorderColorA = System.Drawing.Color.DarkCyan
        Me.lblInstallPath.PatternBorderColorB = System.Drawing.Color.DarkCyan
        Me.lblInstallPath.PatternBorderColorC = System.Drawing.Color.DarkCyan
        Me.lblInstallPath.PatternBorderColorD = System.Drawing.Color.DarkCyan
        Me.lblInstallPath.PatternBorderSizeA = 2.0!
        Me.lblInstallPath.PatternBorderSizeB = 2.0!
        Me.lblInstallPath.Size = New System.Drawing.Size(127, 23)
        Me.lblInstallPath.TabIndex = 1
        Me.lblInstallPath.Text = "インストール先"
        Me.lblInstallPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOption
        '
        Me.lblOption.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblOption.IsDefaultTitleLabel = False
        Me.lblOption.IsNamesLabel = True
        Me.lblOption.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblOption.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblOption.Location = New System.Drawing.Point(12, 10)
        Me.lblOption.Name = "lblOption"
        Me.lblOption.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblOption.PatternBackColorA = System.Drawing.Color.LightCyan
        Me.lblOption.PatternBackColorB = System.Drawing.Color.LightCyan
        Me.lblOption.PatternBackColorC = System.Drawing.Color.LightCyan
        Me.lblOption.PatternBackColorD = System.Drawing.Color.LightCyan
        Me.lblOption.PatternBorderColorA = System.Drawing.Color.DarkCyan
        Me.lblOption.PatternBorderColorB = System.Drawing.Color.DarkCyan
        Me.lblOption.PatternBorderColorC = System.Drawing.Color.DarkCyan
        Me.lblOption.PatternBorderColorD = System.Drawing.Color.DarkCyan
        Me.lblOption.PatternBorderSizeA = 2.0!
        Me.lblOption.PatternBorderSizeB = 2.0!
        Me.lblOption.Size = New System.Drawing.Size(426, 23)
        Me.lblOption.TabIndex = 0
        Me.lblOption.Text = "実行オプション"
        Me.lblOption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPatternFolder
        '
        Me.txtPatternFolder.ControlFromToTarget = Nothing
        Me.txtPatternFolder.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.txtPatternFolder.Location = New System.Drawing.Point(416, 12)
        Me.txtPatternFolder.Name = "txtPatternFolder"
        Me.txtPatternFolder.ReadOnly = True
        Me.txtPatternFolder.Size = New System.Drawing.Size(35, 23)
        Me.txtPatternFolder.TabIndex = 3
        Me.txtPatternFolder.Text = "C:\Pattern"
        Me.txtPatternFolder.Visible = False
        '
        'lblPatternFolder
        '
        Me.lblPatternFolder.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblPatternFolder.IsDefaultTitleLabel = False
        Me.lblPatternFolder.IsMustTitleLabel = True
        Me.lblPatternFolder.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblPatternFolder.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblPatternFolder.Location = New System.Drawing.Point(15, 42)
        Me.lblPatternFolder.Name = "lblPatternFolder"
        Me.lblPatternFolder.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblPatternFolder.PatternBackColorA = System.Drawing.Color.LightCyan
        Me.lblPatternFolder.PatternBackColorB = System.Drawing.Color.LightCyan
        Me.lblPatternFolder.PatternBackColorC = System.Drawing.Color.LightCyan
        Me.lblPatternFolder.PatternBackColorD = System.Drawing.Color.LightCyan
        Me.lblPatternFolder.PatternBorderColorA = System.Drawing.Color.DarkCyan
        Me.lblPatternFolder.PatternBorderColorB = System.Drawing.Color.DarkCyan
        Me.lblPatternFolder.PatternBorderColorC = System.Drawing.Color.DarkCyan
        Me.lblPatternFolder.PatternBorderColorD = System.Drawing.Color.DarkCyan
        Me.lblPatternFolder.PatternBorderSizeA = 2.0!
        Me.lblPatternFolder.PatternBorderSizeB = 2.0!
        Me.lblPatternFolder.Size = New System.Drawing.Size(127, 23)
        Me.lblPatternFolder.TabIndex = 2
        Me.lblPatternFolder.Text = "パターン"
        Me.lblPatternFolder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCompanyName
        '
        Me.txtCompanyName.ControlFromToTarget = Nothing
        Me.txtCompanyName.ControlSetting.ViewItemName = "ご契約法人名"
        Me.txtCompanyName.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.txtCompanyName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtCompanyName.IsMustInput = True
        Me.txtCompanyName.Location = New System.Drawing.Point(148, 12)
        Me.txtCompanyName.MaxLength = 1024
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(267, 23)
        Me.txtCompanyName.TabIndex = 1
        Me.txtCompanyName.Text = "企業名"
        '
        'lblCompanyName
        '
        Me.lblCompanyName.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblCompanyName.IsDefaultTitleLabel = False
        Me.lblCompanyName.IsMustTitleLabel = True
        Me.lblCompanyName.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblCompanyName.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblCompanyName.Location = New System.Drawing.Point(15, 12)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblCompanyName.PatternBackColorA = System.Drawing.Color.LightCyan
        Me.lblCompanyName.PatternBackColorB = System.Drawing.Color.LightCyan
        Me.lblCompanyName.PatternBackColorC = System.Drawing.Color.LightCyan
        Me.lblCompanyName.PatternBackColorD = System.Drawing.Color.LightCyan
        Me.lblCompanyName.PatternBorderColorA = System.Drawing.Color.DarkCyan
        Me.lblCompanyName.PatternBorderColorB = System.Drawing.Color.DarkCyan
        Me.lblCompanyName.PatternBorderColorC = System.Drawing.Color.DarkCyan
        Me.lblCompanyName.PatternBorderColorD = System.Drawing.Color.DarkCyan
        Me.lblCompanyName.PatternBorderSizeA = 2.0!
        Me.lblCompanyName.PatternBorderSizeB = 2.0!
        Me.lblCompanyName.Size = New System.Drawing.Size(127, 23)
        Me.lblCompanyName.TabIndex = 0
        Me.lblCompanyName.Text = "ご契約法人名"
        Me.lblCompanyName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnExec1
        '
        Me.btnExec1.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExec1.Location = New System.Drawing.Point(18, 71)
        Me.btnExec1.Name = "btnExec1"
        Me.btnExec1.ShowWaitWindow = ZenneNo.Forms.ButtonExBase.ShowWaitWindowList.DispForNewJobIsMain
        Me.btnExec1.Size = New System.Drawing.Size(423, 74)
        Me.btnExec1.TabIndex = 6
        Me.btnExec1.Text = "実行"
        Me.btnExec1.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblInfo.IsDefaultTitleLabel = False
        Me.lblInfo.IsNamesLabel = True
        Me.lblInfo.Location = New System.Drawing.Point(476, 12)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(492, 117)
        Me.lblInfo.TabIndex = 1
        Me.lblInfo.Text = "(コード内で設定)"
        '
        'fbdPattern
        '
        Me.fbdPattern.FolderPathAccessKey = "SSS"
        Me.fbdPattern.FolderPathLinkControl = Me.txtPatternFolder
        Me.fbdPattern.FolderPathSaveDir = "PatternFolder"
        Me.fbdPattern.FolderPathSaveDirMode = ZenneNo.Forms.FolderBrowserDialogExBase.FolderPathSaveDirModeList.ApplicationData
        Me.fbdPattern.FolderPathSaveFilePf = "PatternPath"
        '
        'lblXmlInfo
        '
        Me.lblXmlInfo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblXmlInfo.IsDefaultTitleLabel = False
        Me.lblXmlInfo.LabelFillMode = ZenneNo.Forms.LabelExBase.LabelFillModeList.HorizonGradation
        Me.lblXmlInfo.LabelStyle = ZenneNo.Forms.LabelExBase.LabelStyleList.PatternA
        Me.lblXmlInfo.Location = New System.Drawing.Point(476, 136)
        Me.lblXmlInfo.Name = "lblXmlInfo"
        Me.lblXmlInfo.PatternBackColorA = System.Drawing.Color.Aquamarine
        Me.lblXmlInfo.PatternBorderColorA = System.Drawing.Color.DarkSlateGray
        Me.lblXmlInfo.PatternBorderColorB = System.Drawing.Color.DarkSlateGray
        Me.lblXmlInfo.PatternBorderColorC = System.Drawing.Color.DarkSlateGray
        Me.lblXmlInfo.PatternBorderColorD = System.Drawing.Color.DarkSlateGray
        Me.lblXmlInfo.PatternBorderSizeA = 2.0!
        Me.lblXmlInfo.PatternBorderSizeB = 2.0!
        Me.lblXmlInfo.Size = New System.Drawing.Size(492, 271)
        Me.lblXmlInfo.TabIndex = 2
        Me.lblXmlInfo.Text = "(XML内で設定)"
        '
        'SSS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(980, 420)
        Me.Controls.Add(Me.lblXmlInfo)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.pnlExec1)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        inputAreaPanelsSetting1.InputPanel = Me.pnlExec1
        Me.InputAreaPanels.Add(inputAreaPanelsSetting1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SSS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "(コード内で設定)"
        Me.pnlExec1.ResumeLayout(False)
        Me.pnlExec1.PerformLayout()
        Me.pnlOption.ResumeLayout(False)
        Me.pnlOption.PerformLayout()
        CType(Me.MyErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExec1 As Norroto.Ss.Smartcat.Forms.ButtonEx
    Friend WithEvents pnlExec1 As Norroto.Ss.Smartcat.Forms.PanelEx
    Friend WithEvents txtCompanyName As Norroto.Ss.Smartcat.Forms.TextBoxEx
    Friend WithEvents lblCompanyName As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents pnlOption As Norroto.Ss.Smartcat.Forms.PanelEx
    Friend WithEvents chkSkipPostgres As Norroto.Ss.Smartcat.Forms.CheckBoxEx
    Friend WithEvents txtInstallPath As Norroto.Ss.Smartcat.Forms.TextBoxEx
    Friend WithEvents lblInstallPath As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents lblOption As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents txtDbUser As Norroto.Ss.Smartcat.Forms.TextBoxEx
    Friend WithEvents lblDbUser As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents txtDbPassword As Norroto.Ss.Smartcat.Forms.TextBoxEx
    Friend WithEvents lblDbPassword As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents txtDbPort As Norroto.Ss.Smartcat.Forms.TextBoxEx
    Friend WithEvents lblDbPort As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents txtDbHost As Norroto.Ss.Smartcat.Forms.TextBoxEx
    Friend WithEvents lblDbHost As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents lblDbName As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents txtDbName As Norroto.Ss.Smartcat.Forms.TextBoxEx
    Friend WithEvents lblInfo As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents lblPatternFolder As Norroto.Ss.Smartcat.Forms.LabelEx
    Friend WithEvents txtPatternFolder As Norroto.Ss.Smartcat.Forms.TextBoxEx
    Friend WithEvents cmbPattern As Norroto.Ss.Smartcat.Forms.ComboBoxEx
    Friend WithEvents btnPatternFolder As Norroto.Ss.Smartcat.Forms.ButtonEx
    Friend WithEvents fbdPattern As Norroto.Ss.Smartcat.Forms.FolderBrowserDialogEx
    Friend WithEvents lblXmlInfo As Norroto.Ss.Smartcat.Forms.LabelEx
End Class

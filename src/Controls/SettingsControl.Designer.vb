Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SettingsControl
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    'Ґрупа Загальне
    Private grpGeneral As GroupBox
    Friend btnHelpGeneral As Button
    Private lblLanguage As Label
    Private cmbLanguage As ComboBox
    Private chkMinimize As CheckBox
    Private lblWotPath As Label
    Private txtWotPath As TextBox
    Private btnBrowsePath As Button
    Private btnUpdateWotmod As Button
    Private btnUpdateIcons As Button
    Private lblGameVersion As Label
    Private lblExpiryInterval As Label
    Friend cmbExpiryInterval As ComboBox

    'Ґрупа OBS
    Private grpObs As GroupBox
    Friend btnHelpObs As Button
    Private lblObsHost As Label
    Private txtObsHost As TextBox
    Private lblObsPort As Label
    Private numObsPort As NumericUpDown
    Private lblObsPassword As Label
    Private txtObsPassword As TextBox
    Private chkObsAuto As CheckBox
    Private btnObsConnect As Button
    Private lblObsStatus As Label

    'Серверний базовий URI (секція "Сервер")
    Private grpServer As GroupBox
    Private txtServerBase As TextBox
    Private lblServerBase As Label
    Private btnSave As Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.grpGeneral = New System.Windows.Forms.GroupBox()
        Me.btnHelpGeneral = New System.Windows.Forms.Button()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.chkMinimize = New System.Windows.Forms.CheckBox()
        Me.lblWotPath = New System.Windows.Forms.Label()
        Me.txtWotPath = New System.Windows.Forms.TextBox()
        Me.btnBrowsePath = New System.Windows.Forms.Button()
        Me.btnUpdateWotmod = New System.Windows.Forms.Button()
        Me.btnUpdateIcons = New System.Windows.Forms.Button()
        Me.lblGameVersion = New System.Windows.Forms.Label()
        Me.lblExpiryInterval = New System.Windows.Forms.Label()
        Me.cmbExpiryInterval = New System.Windows.Forms.ComboBox()
        Me.btnHelpObs = New System.Windows.Forms.Button()
        Me.grpObs = New System.Windows.Forms.GroupBox()
        Me.lblObsHost = New System.Windows.Forms.Label()
        Me.txtObsHost = New System.Windows.Forms.TextBox()
        Me.lblObsPort = New System.Windows.Forms.Label()
        Me.numObsPort = New System.Windows.Forms.NumericUpDown()
        Me.lblObsPassword = New System.Windows.Forms.Label()
        Me.txtObsPassword = New System.Windows.Forms.TextBox()
        Me.chkObsAuto = New System.Windows.Forms.CheckBox()
        Me.btnObsConnect = New System.Windows.Forms.Button()
        Me.lblObsStatus = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.grpGeneral.SuspendLayout()
        Me.grpObs.SuspendLayout()
        CType(Me.numObsPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpGeneral
        '
        Me.grpGeneral.Controls.Add(Me.btnHelpGeneral)
        Me.grpGeneral.Controls.Add(Me.lblLanguage)
        Me.grpGeneral.Controls.Add(Me.cmbLanguage)
        Me.grpGeneral.Controls.Add(Me.chkMinimize)
        Me.grpGeneral.Controls.Add(Me.lblWotPath)
        Me.grpGeneral.Controls.Add(Me.txtWotPath)
        Me.grpGeneral.Controls.Add(Me.btnBrowsePath)
        Me.grpGeneral.Controls.Add(Me.btnUpdateWotmod)
        Me.grpGeneral.Controls.Add(Me.btnUpdateIcons)
        Me.grpGeneral.Controls.Add(Me.lblGameVersion)
        Me.grpGeneral.Controls.Add(Me.lblExpiryInterval)
        Me.grpGeneral.Controls.Add(Me.cmbExpiryInterval)
        Me.grpGeneral.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpGeneral.Location = New System.Drawing.Point(0, 0)
        Me.grpGeneral.Name = "grpGeneral"
        Me.grpGeneral.Size = New System.Drawing.Size(2142, 254)
        Me.grpGeneral.TabIndex = 3
        Me.grpGeneral.TabStop = False
        Me.grpGeneral.Text = Global.WotStreamPlus.My.Resources.Strings.Settings_General
        '
        'btnHelpGeneral
        '
        Me.btnHelpGeneral.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelpGeneral.Cursor = System.Windows.Forms.Cursors.Help
        Me.btnHelpGeneral.FlatAppearance.BorderSize = 0
        Me.btnHelpGeneral.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelpGeneral.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnHelpGeneral.Location = New System.Drawing.Point(2116, 2)
        Me.btnHelpGeneral.Name = "btnHelpGeneral"
        Me.btnHelpGeneral.Size = New System.Drawing.Size(22, 24)
        Me.btnHelpGeneral.TabIndex = 0
        Me.btnHelpGeneral.TabStop = False
        Me.btnHelpGeneral.Text = "?"
        '
        'lblLanguage
        '
        Me.lblLanguage.Location = New System.Drawing.Point(16, 28)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(100, 23)
        Me.lblLanguage.TabIndex = 0
        Me.lblLanguage.Text = Global.WotStreamPlus.My.Resources.Strings.Settings_Language
        '
        'cmbLanguage
        '
        Me.cmbLanguage.Location = New System.Drawing.Point(160, 24)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(143, 23)
        Me.cmbLanguage.TabIndex = 1
        '
        'chkMinimize
        '
        Me.chkMinimize.Location = New System.Drawing.Point(440, 22)
        Me.chkMinimize.Name = "chkMinimize"
        Me.chkMinimize.Size = New System.Drawing.Size(181, 24)
        Me.chkMinimize.TabIndex = 2
        Me.chkMinimize.Text = Global.WotStreamPlus.My.Resources.Strings.Settings_MinimizeToTray
        '
        'lblWotPath
        '
        Me.lblWotPath.Location = New System.Drawing.Point(16, 92)
        Me.lblWotPath.Name = "lblWotPath"
        Me.lblWotPath.Size = New System.Drawing.Size(138, 23)
        Me.lblWotPath.TabIndex = 3
        Me.lblWotPath.Text = Global.WotStreamPlus.My.Resources.Strings.Settings_WotInstall
        '
        'txtWotPath
        '
        Me.txtWotPath.Location = New System.Drawing.Point(160, 88)
        Me.txtWotPath.Name = "txtWotPath"
        Me.txtWotPath.Size = New System.Drawing.Size(400, 23)
        Me.txtWotPath.TabIndex = 4
        '
        'btnBrowsePath
        '
        Me.btnBrowsePath.Location = New System.Drawing.Point(570, 86)
        Me.btnBrowsePath.Name = "btnBrowsePath"
        Me.btnBrowsePath.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowsePath.TabIndex = 5
        Me.btnBrowsePath.Text = Global.WotStreamPlus.My.Resources.Strings.Browse
        '
        'btnUpdateWotmod
        '
        Me.btnUpdateWotmod.Location = New System.Drawing.Point(430, 120)
        Me.btnUpdateWotmod.Name = "btnUpdateWotmod"
        Me.btnUpdateWotmod.Size = New System.Drawing.Size(130, 23)
        Me.btnUpdateWotmod.TabIndex = 6
        Me.btnUpdateWotmod.Text = Global.WotStreamPlus.My.Resources.Strings.Settings_UpdateWotmod
        '
        'btnUpdateIcons
        '
        Me.btnUpdateIcons.Location = New System.Drawing.Point(430, 150)
        Me.btnUpdateIcons.Name = "btnUpdateIcons"
        Me.btnUpdateIcons.Size = New System.Drawing.Size(130, 23)
        Me.btnUpdateIcons.TabIndex = 10
        Me.btnUpdateIcons.Text = Global.WotStreamPlus.My.Resources.Strings.Onslaught_UpdateIcons
        '
        'lblGameVersion
        '
        Me.lblGameVersion.AutoSize = True
        Me.lblGameVersion.Location = New System.Drawing.Point(570, 124)
        Me.lblGameVersion.Name = "lblGameVersion"
        Me.lblGameVersion.Size = New System.Drawing.Size(17, 15)
        Me.lblGameVersion.TabIndex = 7
        Me.lblGameVersion.Text = "--"
        '
        'lblExpiryInterval
        '
        Me.lblExpiryInterval.Location = New System.Drawing.Point(16, 124)
        Me.lblExpiryInterval.Name = "lblExpiryInterval"
        Me.lblExpiryInterval.Size = New System.Drawing.Size(219, 45)
        Me.lblExpiryInterval.TabIndex = 8
        Me.lblExpiryInterval.Text = Global.WotStreamPlus.My.Resources.Strings.Settings_ExpiryInterval
        '
        'cmbExpiryInterval
        '
        Me.cmbExpiryInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExpiryInterval.Items.AddRange(New Object() {"1 h", "2 h", "3 h", "4 h", "5 h", "6 h", "7 h", "8 h"})
        Me.cmbExpiryInterval.Location = New System.Drawing.Point(295, 120)
        Me.cmbExpiryInterval.Name = "cmbExpiryInterval"
        Me.cmbExpiryInterval.Size = New System.Drawing.Size(80, 23)
        Me.cmbExpiryInterval.TabIndex = 9
        '
        'btnHelpObs
        '
        Me.btnHelpObs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelpObs.Cursor = System.Windows.Forms.Cursors.Help
        Me.btnHelpObs.FlatAppearance.BorderSize = 0
        Me.btnHelpObs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelpObs.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnHelpObs.Location = New System.Drawing.Point(2116, 2)
        Me.btnHelpObs.Name = "btnHelpObs"
        Me.btnHelpObs.Size = New System.Drawing.Size(22, 23)
        Me.btnHelpObs.TabIndex = 0
        Me.btnHelpObs.TabStop = False
        Me.btnHelpObs.Text = "?"
        '
        'grpObs
        '
        Me.grpObs.Controls.Add(Me.btnHelpObs)
        Me.grpObs.Controls.Add(Me.lblObsHost)
        Me.grpObs.Controls.Add(Me.txtObsHost)
        Me.grpObs.Controls.Add(Me.lblObsPort)
        Me.grpObs.Controls.Add(Me.numObsPort)
        Me.grpObs.Controls.Add(Me.lblObsPassword)
        Me.grpObs.Controls.Add(Me.txtObsPassword)
        Me.grpObs.Controls.Add(Me.chkObsAuto)
        Me.grpObs.Controls.Add(Me.btnObsConnect)
        Me.grpObs.Controls.Add(Me.lblObsStatus)
        Me.grpObs.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpObs.Location = New System.Drawing.Point(0, 254)
        Me.grpObs.Name = "grpObs"
        Me.grpObs.Size = New System.Drawing.Size(2142, 160)
        Me.grpObs.TabIndex = 2
        Me.grpObs.TabStop = False
        Me.grpObs.Text = Global.WotStreamPlus.My.Resources.Strings.Settings_ObsGroup
        '
        'lblObsHost
        '
        Me.lblObsHost.Location = New System.Drawing.Point(16, 30)
        Me.lblObsHost.Name = "lblObsHost"
        Me.lblObsHost.Size = New System.Drawing.Size(100, 23)
        Me.lblObsHost.TabIndex = 0
        Me.lblObsHost.Text = Global.WotStreamPlus.My.Resources.Strings.Obs_Host
        '
        'txtObsHost
        '
        Me.txtObsHost.Location = New System.Drawing.Point(160, 26)
        Me.txtObsHost.Name = "txtObsHost"
        Me.txtObsHost.Size = New System.Drawing.Size(200, 23)
        Me.txtObsHost.TabIndex = 1
        '
        'lblObsPort
        '
        Me.lblObsPort.Location = New System.Drawing.Point(380, 26)
        Me.lblObsPort.Name = "lblObsPort"
        Me.lblObsPort.Size = New System.Drawing.Size(54, 23)
        Me.lblObsPort.TabIndex = 2
        Me.lblObsPort.Text = Global.WotStreamPlus.My.Resources.Strings.Obs_Port
        '
        'numObsPort
        '
        Me.numObsPort.Location = New System.Drawing.Point(440, 26)
        Me.numObsPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.numObsPort.Name = "numObsPort"
        Me.numObsPort.Size = New System.Drawing.Size(120, 23)
        Me.numObsPort.TabIndex = 3
        Me.numObsPort.Value = New Decimal(New Integer() {4455, 0, 0, 0})
        '
        'lblObsPassword
        '
        Me.lblObsPassword.Location = New System.Drawing.Point(16, 62)
        Me.lblObsPassword.Name = "lblObsPassword"
        Me.lblObsPassword.Size = New System.Drawing.Size(100, 23)
        Me.lblObsPassword.TabIndex = 4
        Me.lblObsPassword.Text = Global.WotStreamPlus.My.Resources.Strings.Obs_Password
        '
        'txtObsPassword
        '
        Me.txtObsPassword.Location = New System.Drawing.Point(160, 58)
        Me.txtObsPassword.Name = "txtObsPassword"
        Me.txtObsPassword.Size = New System.Drawing.Size(200, 23)
        Me.txtObsPassword.TabIndex = 5
        Me.txtObsPassword.UseSystemPasswordChar = True
        '
        'chkObsAuto
        '
        Me.chkObsAuto.Location = New System.Drawing.Point(440, 58)
        Me.chkObsAuto.Name = "chkObsAuto"
        Me.chkObsAuto.Size = New System.Drawing.Size(154, 24)
        Me.chkObsAuto.TabIndex = 6
        Me.chkObsAuto.Text = Global.WotStreamPlus.My.Resources.Strings.Obs_AutoConnect
        '
        'btnObsConnect
        '
        Me.btnObsConnect.Location = New System.Drawing.Point(160, 94)
        Me.btnObsConnect.Name = "btnObsConnect"
        Me.btnObsConnect.Size = New System.Drawing.Size(75, 23)
        Me.btnObsConnect.TabIndex = 7
        Me.btnObsConnect.Text = Global.WotStreamPlus.My.Resources.Strings.Obs_Connect
        '
        'lblObsStatus
        '
        Me.lblObsStatus.AutoSize = True
        Me.lblObsStatus.Location = New System.Drawing.Point(280, 99)
        Me.lblObsStatus.Name = "lblObsStatus"
        Me.lblObsStatus.Size = New System.Drawing.Size(79, 15)
        Me.lblObsStatus.TabIndex = 8
        Me.lblObsStatus.Text = Global.WotStreamPlus.My.Resources.Strings.Obs_Status_Disconnected
        '
        'btnSave
        '
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnSave.Location = New System.Drawing.Point(0, 654)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(2142, 36)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = Global.WotStreamPlus.My.Resources.Strings.Save
        '
        'SettingsControl
        '
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.grpObs)
        Me.Controls.Add(Me.grpGeneral)
        Me.Name = "SettingsControl"
        Me.Size = New System.Drawing.Size(2142, 690)
        Me.grpGeneral.ResumeLayout(False)
        Me.grpGeneral.PerformLayout()
        Me.grpObs.ResumeLayout(False)
        Me.grpObs.PerformLayout()
        CType(Me.numObsPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

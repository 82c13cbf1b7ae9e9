Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class VersusControl
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        pnlControls = New Panel()
        btnStart = New Button()
        btnStop = New Button()
        rbOutputObs = New RadioButton()
        rbOutputHtml = New RadioButton()
        txtWidgetPath = New TextBox()
        btnCopyPath = New Button()
        lblStatus = New Label()
        btnVersusHelp = New Button()
        pnlLog = New Panel()
        lvwLog = New ListView()
        lblLogHeader = New Label()
        pnlTop = New Panel()
        rbMode1v1 = New RadioButton()
        rbModeTeam = New RadioButton()
        lblBestOf = New Label()
        nudBestOf = New NumericUpDown()
        lblScore = New Label()
        lblFontFamily = New Label()
        cmbFontFamily = New ComboBox()
        lblFontSize = New Label()
        cmbFontSize = New ComboBox()
        pnlMain = New Panel()
        pnlCenter = New Panel()
        flpRules = New FlowLayoutPanel()
        lblWinRulesTitle = New Label()
        pnlRuleAdd = New Panel()
        cmbFieldPicker = New ComboBox()
        btnAddNewRule = New Button()
        btnAddField = New Button()
        btnRemoveRule = New Button()
        btnRuleUp = New Button()
        btnRuleDown = New Button()
        pnlPoints = New Panel()
        chkUsePoints = New CheckBox()
        pnlMultipliers = New Panel()
        lblKillMult = New Label()
        nudKillMult = New NumericUpDown()
        lblWinMult = New Label()
        nudWinMult = New NumericUpDown()
        pnlSideB = New Panel()
        pnlSideBBody = New Panel()
        lstSideB = New ListBox()
        pnlSideBLeft = New Panel()
        btnAddSideB = New Button()
        btnRemSideB = New Button()
        txtSideBName = New TextBox()
        lblSideBTitle = New Label()
        pnlSideA = New Panel()
        pnlSideABody = New Panel()
        lstSideA = New ListBox()
        pnlSideARight = New Panel()
        btnAddSideA = New Button()
        btnRemSideA = New Button()
        txtSideAName = New TextBox()
        lblSideATitle = New Label()
        pnlControls.SuspendLayout()
        pnlLog.SuspendLayout()
        pnlTop.SuspendLayout()
        CType(nudBestOf, System.ComponentModel.ISupportInitialize).BeginInit()
        pnlMain.SuspendLayout()
        pnlCenter.SuspendLayout()
        pnlRuleAdd.SuspendLayout()
        pnlPoints.SuspendLayout()
        pnlMultipliers.SuspendLayout()
        CType(nudKillMult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(nudWinMult, System.ComponentModel.ISupportInitialize).BeginInit()
        pnlSideB.SuspendLayout()
        pnlSideBBody.SuspendLayout()
        pnlSideBLeft.SuspendLayout()
        pnlSideA.SuspendLayout()
        pnlSideABody.SuspendLayout()
        pnlSideARight.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlControls
        ' 
        pnlControls.Controls.Add(btnStart)
        pnlControls.Controls.Add(btnStop)
        pnlControls.Controls.Add(rbOutputObs)
        pnlControls.Controls.Add(rbOutputHtml)
        pnlControls.Controls.Add(txtWidgetPath)
        pnlControls.Controls.Add(btnCopyPath)
        pnlControls.Controls.Add(lblStatus)
        pnlControls.Dock = DockStyle.Bottom
        pnlControls.Location = New Point(0, 558)
        pnlControls.Name = "pnlControls"
        pnlControls.Padding = New Padding(6, 4, 6, 4)
        pnlControls.Size = New Size(1365, 72)
        pnlControls.TabIndex = 3
        ' 
        ' btnStart
        ' 
        btnStart.Location = New Point(6, 6)
        btnStart.Name = "btnStart"
        btnStart.Size = New Size(80, 28)
        btnStart.TabIndex = 0
        btnStart.Text = My.Resources.Strings.Ladder_Start
        ' 
        ' btnStop
        ' 
        btnStop.Location = New Point(92, 6)
        btnStop.Name = "btnStop"
        btnStop.Size = New Size(80, 28)
        btnStop.TabIndex = 1
        btnStop.Text = My.Resources.Strings.Ladder_Stop
        ' 
        ' rbOutputObs
        ' 
        rbOutputObs.AutoSize = True
        rbOutputObs.Location = New Point(184, 10)
        rbOutputObs.Name = "rbOutputObs"
        rbOutputObs.Size = New Size(47, 19)
        rbOutputObs.TabIndex = 2
        rbOutputObs.Text = "OBS"
        ' 
        ' rbOutputHtml
        ' 
        rbOutputHtml.AutoSize = True
        rbOutputHtml.Checked = True
        rbOutputHtml.Location = New Point(236, 10)
        rbOutputHtml.Name = "rbOutputHtml"
        rbOutputHtml.Size = New Size(57, 19)
        rbOutputHtml.TabIndex = 3
        rbOutputHtml.TabStop = True
        rbOutputHtml.Text = "HTML"
        ' 
        ' txtWidgetPath
        ' 
        txtWidgetPath.Font = New Font("Segoe UI", 7.5F)
        txtWidgetPath.Location = New Point(6, 40)
        txtWidgetPath.Name = "txtWidgetPath"
        txtWidgetPath.ReadOnly = True
        txtWidgetPath.Size = New Size(460, 21)
        txtWidgetPath.TabIndex = 4
        ' 
        ' btnCopyPath
        ' 
        btnCopyPath.Font = New Font("Segoe UI", 7.5F)
        btnCopyPath.Location = New Point(470, 38)
        btnCopyPath.Name = "btnCopyPath"
        btnCopyPath.Size = New Size(90, 24)
        btnCopyPath.TabIndex = 5
        btnCopyPath.Text = "Copy"
        ' 
        ' lblStatus
        ' 
        lblStatus.AutoSize = True
        lblStatus.ForeColor = Color.Gray
        lblStatus.Location = New Point(292, 11)
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(0, 15)
        lblStatus.TabIndex = 6
        ' 
        ' btnVersusHelp
        ' 
        btnVersusHelp.Cursor = Cursors.Help
        btnVersusHelp.FlatAppearance.BorderSize = 0
        btnVersusHelp.FlatStyle = FlatStyle.Flat
        btnVersusHelp.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        btnVersusHelp.Location = New Point(1165, 3)
        btnVersusHelp.Name = "btnVersusHelp"
        btnVersusHelp.Size = New Size(22, 33)
        btnVersusHelp.TabIndex = 7
        btnVersusHelp.TabStop = False
        btnVersusHelp.Text = "?"
        ' 
        ' pnlLog
        ' 
        pnlLog.Controls.Add(lvwLog)
        pnlLog.Controls.Add(lblLogHeader)
        pnlLog.Dock = DockStyle.Bottom
        pnlLog.Location = New Point(0, 378)
        pnlLog.Name = "pnlLog"
        pnlLog.Padding = New Padding(4, 4, 4, 0)
        pnlLog.Size = New Size(1365, 180)
        pnlLog.TabIndex = 2
        ' 
        ' lvwLog
        ' 
        lvwLog.Columns.Add("Map", 160)
        lvwLog.Columns.Add("Side A", 65)
        lvwLog.Columns.Add("Side B", 65)
        lvwLog.Columns.Add("Winner", 55)
        lvwLog.Columns.Add("Score", 70)
        lvwLog.Dock = DockStyle.Fill
        lvwLog.FullRowSelect = True
        lvwLog.GridLines = True
        lvwLog.HeaderStyle = ColumnHeaderStyle.Nonclickable
        lvwLog.Location = New Point(4, 26)
        lvwLog.Name = "lvwLog"
        lvwLog.Size = New Size(1357, 154)
        lvwLog.TabIndex = 0
        lvwLog.UseCompatibleStateImageBehavior = False
        lvwLog.View = View.Details
        ' 
        ' lblLogHeader
        ' 
        lblLogHeader.Dock = DockStyle.Top
        lblLogHeader.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblLogHeader.Location = New Point(4, 4)
        lblLogHeader.Name = "lblLogHeader"
        lblLogHeader.Size = New Size(1357, 22)
        lblLogHeader.TabIndex = 1
        lblLogHeader.Text = "Rounds"
        lblLogHeader.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' pnlTop
        ' 
        pnlTop.Controls.Add(rbMode1v1)
        pnlTop.Controls.Add(rbModeTeam)
        pnlTop.Controls.Add(lblBestOf)
        pnlTop.Controls.Add(nudBestOf)
        pnlTop.Controls.Add(lblScore)
        pnlTop.Controls.Add(lblFontFamily)
        pnlTop.Controls.Add(btnVersusHelp)
        pnlTop.Controls.Add(cmbFontFamily)
        pnlTop.Controls.Add(lblFontSize)
        pnlTop.Controls.Add(cmbFontSize)
        pnlTop.Dock = DockStyle.Top
        pnlTop.Location = New Point(0, 0)
        pnlTop.Name = "pnlTop"
        pnlTop.Padding = New Padding(6, 6, 6, 4)
        pnlTop.Size = New Size(1365, 52)
        pnlTop.TabIndex = 1
        ' 
        ' rbMode1v1
        ' 
        rbMode1v1.AutoSize = True
        rbMode1v1.Checked = True
        rbMode1v1.Location = New Point(6, 10)
        rbMode1v1.Name = "rbMode1v1"
        rbMode1v1.Size = New Size(54, 19)
        rbMode1v1.TabIndex = 0
        rbMode1v1.TabStop = True
        rbMode1v1.Text = "1 vs 1"
        ' 
        ' rbModeTeam
        ' 
        rbModeTeam.AutoSize = True
        rbModeTeam.Location = New Point(74, 10)
        rbModeTeam.Name = "rbModeTeam"
        rbModeTeam.Size = New Size(98, 19)
        rbModeTeam.TabIndex = 1
        rbModeTeam.Text = "Team vs Team"
        ' 
        ' lblBestOf
        ' 
        lblBestOf.AutoSize = True
        lblBestOf.Location = New Point(289, 12)
        lblBestOf.Name = "lblBestOf"
        lblBestOf.Size = New Size(46, 15)
        lblBestOf.TabIndex = 2
        lblBestOf.Text = "Best of:"
        ' 
        ' nudBestOf
        ' 
        nudBestOf.Location = New Point(341, 10)
        nudBestOf.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        nudBestOf.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        nudBestOf.Name = "nudBestOf"
        nudBestOf.Size = New Size(73, 23)
        nudBestOf.TabIndex = 3
        nudBestOf.Value = New Decimal(New Integer() {3, 0, 0, 0})
        ' 
        ' lblScore
        ' 
        lblScore.AutoSize = True
        lblScore.Font = New Font("Segoe UI", 11F, FontStyle.Bold)
        lblScore.ForeColor = Color.DarkOrchid
        lblScore.Location = New Point(640, 12)
        lblScore.Name = "lblScore"
        lblScore.Size = New Size(87, 20)
        lblScore.TabIndex = 4
        lblScore.Text = "A: 0 — B: 0"
        ' 
        ' lblFontFamily
        ' 
        lblFontFamily.AutoSize = True
        lblFontFamily.Location = New Point(752, 14)
        lblFontFamily.Name = "lblFontFamily"
        lblFontFamily.Size = New Size(34, 15)
        lblFontFamily.TabIndex = 5
        lblFontFamily.Text = "Font:"
        ' 
        ' cmbFontFamily
        ' 
        cmbFontFamily.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFontFamily.Location = New Point(820, 10)
        cmbFontFamily.Name = "cmbFontFamily"
        cmbFontFamily.Size = New Size(160, 23)
        cmbFontFamily.TabIndex = 6
        ' 
        ' lblFontSize
        ' 
        lblFontSize.AutoSize = True
        lblFontSize.Location = New Point(988, 14)
        lblFontSize.Name = "lblFontSize"
        lblFontSize.Size = New Size(30, 15)
        lblFontSize.TabIndex = 7
        lblFontSize.Text = "Size:"
        ' 
        ' cmbFontSize
        ' 
        cmbFontSize.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFontSize.Location = New Point(1053, 9)
        cmbFontSize.Name = "cmbFontSize"
        cmbFontSize.Size = New Size(64, 23)
        cmbFontSize.TabIndex = 8
        ' 
        ' pnlMain
        ' 
        pnlMain.Controls.Add(pnlCenter)
        pnlMain.Controls.Add(pnlSideB)
        pnlMain.Controls.Add(pnlSideA)
        pnlMain.Dock = DockStyle.Fill
        pnlMain.Location = New Point(0, 52)
        pnlMain.Name = "pnlMain"
        pnlMain.Size = New Size(1365, 326)
        pnlMain.TabIndex = 0
        ' 
        ' pnlCenter
        ' 
        pnlCenter.Controls.Add(flpRules)
        pnlCenter.Controls.Add(lblWinRulesTitle)
        pnlCenter.Controls.Add(pnlRuleAdd)
        pnlCenter.Controls.Add(pnlPoints)
        pnlCenter.Dock = DockStyle.Fill
        pnlCenter.Location = New Point(200, 0)
        pnlCenter.Name = "pnlCenter"
        pnlCenter.Padding = New Padding(6, 4, 6, 4)
        pnlCenter.Size = New Size(965, 326)
        pnlCenter.TabIndex = 0
        ' 
        ' flpRules
        ' 
        flpRules.AutoScroll = True
        flpRules.BorderStyle = BorderStyle.FixedSingle
        flpRules.Dock = DockStyle.Fill
        flpRules.FlowDirection = FlowDirection.TopDown
        flpRules.Location = New Point(6, 26)
        flpRules.Name = "flpRules"
        flpRules.Size = New Size(953, 176)
        flpRules.TabIndex = 0
        flpRules.WrapContents = False
        ' 
        ' lblWinRulesTitle
        ' 
        lblWinRulesTitle.Dock = DockStyle.Top
        lblWinRulesTitle.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblWinRulesTitle.Location = New Point(6, 4)
        lblWinRulesTitle.Name = "lblWinRulesTitle"
        lblWinRulesTitle.Size = New Size(953, 22)
        lblWinRulesTitle.TabIndex = 1
        lblWinRulesTitle.Text = "Win Rules"
        lblWinRulesTitle.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' pnlRuleAdd
        ' 
        pnlRuleAdd.Controls.Add(cmbFieldPicker)
        pnlRuleAdd.Controls.Add(btnAddNewRule)
        pnlRuleAdd.Controls.Add(btnAddField)
        pnlRuleAdd.Controls.Add(btnRemoveRule)
        pnlRuleAdd.Controls.Add(btnRuleUp)
        pnlRuleAdd.Controls.Add(btnRuleDown)
        pnlRuleAdd.Dock = DockStyle.Bottom
        pnlRuleAdd.Location = New Point(6, 202)
        pnlRuleAdd.Name = "pnlRuleAdd"
        pnlRuleAdd.Size = New Size(953, 62)
        pnlRuleAdd.TabIndex = 2
        ' 
        ' cmbFieldPicker
        ' 
        cmbFieldPicker.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFieldPicker.Location = New Point(0, 2)
        cmbFieldPicker.Name = "cmbFieldPicker"
        cmbFieldPicker.Size = New Size(120, 23)
        cmbFieldPicker.TabIndex = 0
        ' 
        ' btnAddNewRule
        ' 
        btnAddNewRule.Location = New Point(124, 2)
        btnAddNewRule.Name = "btnAddNewRule"
        btnAddNewRule.Size = New Size(72, 24)
        btnAddNewRule.TabIndex = 1
        btnAddNewRule.Text = My.Resources.Strings.Versus_AddRule
        ' 
        ' btnAddField
        ' 
        btnAddField.Location = New Point(200, 2)
        btnAddField.Name = "btnAddField"
        btnAddField.Size = New Size(62, 24)
        btnAddField.TabIndex = 2
        btnAddField.Text = My.Resources.Strings.Versus_AddField
        ' 
        ' btnRemoveRule
        ' 
        btnRemoveRule.Location = New Point(266, 2)
        btnRemoveRule.Name = "btnRemoveRule"
        btnRemoveRule.Size = New Size(62, 24)
        btnRemoveRule.TabIndex = 3
        btnRemoveRule.Text = My.Resources.Strings.Versus_RemoveRule
        ' 
        ' btnRuleUp
        ' 
        btnRuleUp.Location = New Point(0, 32)
        btnRuleUp.Name = "btnRuleUp"
        btnRuleUp.Size = New Size(40, 24)
        btnRuleUp.TabIndex = 4
        btnRuleUp.Text = "▲"
        ' 
        ' btnRuleDown
        ' 
        btnRuleDown.Location = New Point(44, 32)
        btnRuleDown.Name = "btnRuleDown"
        btnRuleDown.Size = New Size(40, 24)
        btnRuleDown.TabIndex = 5
        btnRuleDown.Text = "▼"
        ' 
        ' pnlPoints
        ' 
        pnlPoints.Controls.Add(chkUsePoints)
        pnlPoints.Controls.Add(pnlMultipliers)
        pnlPoints.Dock = DockStyle.Bottom
        pnlPoints.Location = New Point(6, 264)
        pnlPoints.Name = "pnlPoints"
        pnlPoints.Size = New Size(953, 58)
        pnlPoints.TabIndex = 3
        ' 
        ' chkUsePoints
        ' 
        chkUsePoints.AutoSize = True
        chkUsePoints.Location = New Point(0, 4)
        chkUsePoints.Name = "chkUsePoints"
        chkUsePoints.Size = New Size(111, 19)
        chkUsePoints.TabIndex = 0
        chkUsePoints.Text = My.Resources.Strings.Versus_UsePoints
        ' 
        ' pnlMultipliers
        ' 
        pnlMultipliers.Controls.Add(lblKillMult)
        pnlMultipliers.Controls.Add(nudKillMult)
        pnlMultipliers.Controls.Add(lblWinMult)
        pnlMultipliers.Controls.Add(nudWinMult)
        pnlMultipliers.Location = New Point(0, 28)
        pnlMultipliers.Name = "pnlMultipliers"
        pnlMultipliers.Size = New Size(300, 26)
        pnlMultipliers.TabIndex = 1
        pnlMultipliers.Visible = False
        ' 
        ' lblKillMult
        ' 
        lblKillMult.AutoSize = True
        lblKillMult.Location = New Point(0, 5)
        lblKillMult.Name = "lblKillMult"
        lblKillMult.Size = New Size(39, 15)
        lblKillMult.TabIndex = 0
        lblKillMult.Text = "Kills ×"
        ' 
        ' nudKillMult
        ' 
        nudKillMult.DecimalPlaces = 1
        nudKillMult.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        nudKillMult.Location = New Point(54, 2)
        nudKillMult.Name = "nudKillMult"
        nudKillMult.Size = New Size(60, 23)
        nudKillMult.TabIndex = 1
        nudKillMult.Value = New Decimal(New Integer() {1, 0, 0, 0})
        ' 
        ' lblWinMult
        ' 
        lblWinMult.AutoSize = True
        lblWinMult.Location = New Point(126, 5)
        lblWinMult.Name = "lblWinMult"
        lblWinMult.Size = New Size(39, 15)
        lblWinMult.TabIndex = 2
        lblWinMult.Text = "Win ×"
        ' 
        ' nudWinMult
        ' 
        nudWinMult.DecimalPlaces = 1
        nudWinMult.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        nudWinMult.Location = New Point(172, 2)
        nudWinMult.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        nudWinMult.Name = "nudWinMult"
        nudWinMult.Size = New Size(70, 23)
        nudWinMult.TabIndex = 3
        nudWinMult.Value = New Decimal(New Integer() {1, 0, 0, 0})
        ' 
        ' pnlSideB
        ' 
        pnlSideB.Controls.Add(pnlSideBBody)
        pnlSideB.Controls.Add(txtSideBName)
        pnlSideB.Controls.Add(lblSideBTitle)
        pnlSideB.Dock = DockStyle.Right
        pnlSideB.Location = New Point(1165, 0)
        pnlSideB.Name = "pnlSideB"
        pnlSideB.Padding = New Padding(4)
        pnlSideB.Size = New Size(200, 326)
        pnlSideB.TabIndex = 1
        ' 
        ' pnlSideBBody
        ' 
        pnlSideBBody.Controls.Add(lstSideB)
        pnlSideBBody.Controls.Add(pnlSideBLeft)
        pnlSideBBody.Dock = DockStyle.Fill
        pnlSideBBody.Location = New Point(4, 49)
        pnlSideBBody.Name = "pnlSideBBody"
        pnlSideBBody.Size = New Size(192, 273)
        pnlSideBBody.TabIndex = 0
        ' 
        ' lstSideB
        ' 
        lstSideB.BorderStyle = BorderStyle.FixedSingle
        lstSideB.Dock = DockStyle.Fill
        lstSideB.ItemHeight = 15
        lstSideB.Location = New Point(36, 0)
        lstSideB.Name = "lstSideB"
        lstSideB.Size = New Size(156, 273)
        lstSideB.TabIndex = 0
        ' 
        ' pnlSideBLeft
        ' 
        pnlSideBLeft.Controls.Add(btnAddSideB)
        pnlSideBLeft.Controls.Add(btnRemSideB)
        pnlSideBLeft.Dock = DockStyle.Left
        pnlSideBLeft.Location = New Point(0, 0)
        pnlSideBLeft.Name = "pnlSideBLeft"
        pnlSideBLeft.Size = New Size(36, 273)
        pnlSideBLeft.TabIndex = 1
        ' 
        ' btnAddSideB
        ' 
        btnAddSideB.Location = New Point(2, 2)
        btnAddSideB.Name = "btnAddSideB"
        btnAddSideB.Size = New Size(32, 28)
        btnAddSideB.TabIndex = 0
        btnAddSideB.Text = "+"
        ' 
        ' btnRemSideB
        ' 
        btnRemSideB.Font = New Font("Segoe UI", 7F)
        btnRemSideB.Location = New Point(0, 34)
        btnRemSideB.Name = "btnRemSideB"
        btnRemSideB.Size = New Size(36, 22)
        btnRemSideB.TabIndex = 1
        btnRemSideB.Text = "−"
        ' 
        ' txtSideBName
        ' 
        txtSideBName.Dock = DockStyle.Top
        txtSideBName.Location = New Point(4, 26)
        txtSideBName.Name = "txtSideBName"
        txtSideBName.Size = New Size(192, 23)
        txtSideBName.TabIndex = 2
        txtSideBName.Text = "Side B"
        ' 
        ' lblSideBTitle
        ' 
        lblSideBTitle.Dock = DockStyle.Top
        lblSideBTitle.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblSideBTitle.ForeColor = Color.Tomato
        lblSideBTitle.Location = New Point(4, 4)
        lblSideBTitle.Name = "lblSideBTitle"
        lblSideBTitle.Size = New Size(192, 22)
        lblSideBTitle.TabIndex = 1
        lblSideBTitle.Text = "Side B"
        lblSideBTitle.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' pnlSideA
        ' 
        pnlSideA.Controls.Add(pnlSideABody)
        pnlSideA.Controls.Add(txtSideAName)
        pnlSideA.Controls.Add(lblSideATitle)
        pnlSideA.Dock = DockStyle.Left
        pnlSideA.Location = New Point(0, 0)
        pnlSideA.Name = "pnlSideA"
        pnlSideA.Padding = New Padding(4)
        pnlSideA.Size = New Size(200, 326)
        pnlSideA.TabIndex = 2
        ' 
        ' pnlSideABody
        ' 
        pnlSideABody.Controls.Add(lstSideA)
        pnlSideABody.Controls.Add(pnlSideARight)
        pnlSideABody.Dock = DockStyle.Fill
        pnlSideABody.Location = New Point(4, 49)
        pnlSideABody.Name = "pnlSideABody"
        pnlSideABody.Size = New Size(192, 273)
        pnlSideABody.TabIndex = 0
        ' 
        ' lstSideA
        ' 
        lstSideA.BorderStyle = BorderStyle.FixedSingle
        lstSideA.Dock = DockStyle.Fill
        lstSideA.ItemHeight = 15
        lstSideA.Location = New Point(0, 0)
        lstSideA.Name = "lstSideA"
        lstSideA.Size = New Size(156, 273)
        lstSideA.TabIndex = 0
        ' 
        ' pnlSideARight
        ' 
        pnlSideARight.Controls.Add(btnAddSideA)
        pnlSideARight.Controls.Add(btnRemSideA)
        pnlSideARight.Dock = DockStyle.Right
        pnlSideARight.Location = New Point(156, 0)
        pnlSideARight.Name = "pnlSideARight"
        pnlSideARight.Size = New Size(36, 273)
        pnlSideARight.TabIndex = 1
        ' 
        ' btnAddSideA
        ' 
        btnAddSideA.Location = New Point(2, 2)
        btnAddSideA.Name = "btnAddSideA"
        btnAddSideA.Size = New Size(32, 28)
        btnAddSideA.TabIndex = 0
        btnAddSideA.Text = "+"
        ' 
        ' btnRemSideA
        ' 
        btnRemSideA.Font = New Font("Segoe UI", 7F)
        btnRemSideA.Location = New Point(0, 34)
        btnRemSideA.Name = "btnRemSideA"
        btnRemSideA.Size = New Size(36, 22)
        btnRemSideA.TabIndex = 1
        btnRemSideA.Text = "−"
        ' 
        ' txtSideAName
        ' 
        txtSideAName.Dock = DockStyle.Top
        txtSideAName.Location = New Point(4, 26)
        txtSideAName.Name = "txtSideAName"
        txtSideAName.Size = New Size(192, 23)
        txtSideAName.TabIndex = 2
        txtSideAName.Text = "Side A"
        ' 
        ' lblSideATitle
        ' 
        lblSideATitle.Dock = DockStyle.Top
        lblSideATitle.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblSideATitle.ForeColor = Color.SteelBlue
        lblSideATitle.Location = New Point(4, 4)
        lblSideATitle.Name = "lblSideATitle"
        lblSideATitle.Size = New Size(192, 22)
        lblSideATitle.TabIndex = 1
        lblSideATitle.Text = "Side A"
        lblSideATitle.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' VersusControl
        ' 
        Controls.Add(pnlMain)
        Controls.Add(pnlTop)
        Controls.Add(pnlLog)
        Controls.Add(pnlControls)
        Name = "VersusControl"
        Size = New Size(1365, 630)
        pnlControls.ResumeLayout(False)
        pnlControls.PerformLayout()
        pnlLog.ResumeLayout(False)
        pnlTop.ResumeLayout(False)
        pnlTop.PerformLayout()
        CType(nudBestOf, System.ComponentModel.ISupportInitialize).EndInit()
        pnlMain.ResumeLayout(False)
        pnlCenter.ResumeLayout(False)
        pnlRuleAdd.ResumeLayout(False)
        pnlPoints.ResumeLayout(False)
        pnlPoints.PerformLayout()
        pnlMultipliers.ResumeLayout(False)
        pnlMultipliers.PerformLayout()
        CType(nudKillMult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(nudWinMult, System.ComponentModel.ISupportInitialize).EndInit()
        pnlSideB.ResumeLayout(False)
        pnlSideB.PerformLayout()
        pnlSideBBody.ResumeLayout(False)
        pnlSideBLeft.ResumeLayout(False)
        pnlSideA.ResumeLayout(False)
        pnlSideA.PerformLayout()
        pnlSideABody.ResumeLayout(False)
        pnlSideARight.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    ' ── Control declarations ──────────────────────────────────────────────────
    Private pnlControls As Panel
    Private btnStart As Button
    Private btnStop As Button
    Friend rbOutputObs As RadioButton
    Friend rbOutputHtml As RadioButton
    Friend txtWidgetPath As TextBox
    Friend btnCopyPath As Button
    Friend btnVersusHelp As Button
    Friend lblStatus As Label
    Private pnlLog As Panel
    Friend lblLogHeader As Label
    Friend lvwLog As ListView
    Private pnlTop As Panel
    Friend rbMode1v1 As RadioButton
    Friend rbModeTeam As RadioButton
    Friend lblBestOf As Label
    Friend nudBestOf As NumericUpDown
    Friend lblScore As Label
    Private pnlMain As Panel
    Private pnlSideA As Panel
    Friend lblSideATitle As Label
    Friend lstSideA As ListBox
    Friend btnAddSideA As Button
    Friend btnRemSideA As Button
    Private pnlSideB As Panel
    Friend lblSideBTitle As Label
    Friend lstSideB As ListBox
    Friend btnAddSideB As Button
    Friend btnRemSideB As Button
    Private pnlCenter As Panel
    Friend lblWinRulesTitle As Label
    Friend flpRules As FlowLayoutPanel
    Private pnlRuleAdd As Panel
    Friend cmbFieldPicker As ComboBox
    Friend btnAddNewRule As Button
    Friend btnAddField As Button
    Friend btnRemoveRule As Button
    Friend btnRuleUp As Button
    Friend btnRuleDown As Button
    Private pnlPoints As Panel
    Friend chkUsePoints As CheckBox
    Friend pnlMultipliers As Panel
    Private lblKillMult As Label
    Friend nudKillMult As NumericUpDown
    Private lblWinMult As Label
    Friend nudWinMult As NumericUpDown
    Friend txtSideAName As TextBox
    Friend txtSideBName As TextBox
    Private lblFontFamily As Label
    Friend cmbFontFamily As ComboBox
    Private lblFontSize As Label
    Friend cmbFontSize As ComboBox
    Friend WithEvents pnlSideBBody As Panel
    Friend WithEvents pnlSideBLeft As Panel
    Friend WithEvents pnlSideABody As Panel
    Friend WithEvents pnlSideARight As Panel
End Class
End Namespace

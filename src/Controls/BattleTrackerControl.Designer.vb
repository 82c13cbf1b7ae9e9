Namespace Controls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BattleTrackerControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private tlpMain As TableLayoutPanel
    Private panelVsField As Panel
    Private panelVsMode As Panel
    Private btnSave As Button
    Private txtSaveLocation As TextBox
    Private btnSelectFolder As Button
    Private rowVS As Panel
    Private dgvVS As DataGridView
    Private dgvH As DataGridView
    Private btnAddSet As Button
    Private rowCurrentSet As Panel
    Private lblSetTitle As Label
    Private panelSetForPlayer As Panel
    Private panelSetForTeam As Panel
    Private opName As RadioButton
    Private opTank As RadioButton
    Private Panel4 As Panel
    Private lblSet As Label
    Private lblTeamA As Label
    Private lblStun As Label
    Private lblTeamB As Label
    Private lblBattleWin As Label
    Private lblNameSet As Label
    Private lblTankSet As Label
    Private opDpm As RadioButton
    Private opDamage As RadioButton
    Private opKill As RadioButton
    Private opCredits As RadioButton
    Private opCreditsNatural As RadioButton
    Private opRadio As RadioButton
    Private opTrack As RadioButton
    Private opStun As RadioButton
    Private opBattleWin As RadioButton
    Private lblFieldCurrentVS As Label
    Private opPlayer As RadioButton
    Private opTeam As RadioButton
    Private lblFieldCurrentRegister As Label
    Private chkHistoryForResults As CheckBox
    Private lblPlayerAName As Label
    Private lblPlayerATank As Label
    Private lblBetweenAandB As Label
    Private lblPlayerBName As Label
    Private lblPlayerBTank As Label
    Private lblTeamAName As Label
    Private lblTeamATank As Label
    Private lblTeamAValue As Label
    Private lblTeamBName As Label
    Private lblTeamBTank As Label
    Private lblTeamBValue As Label
    Private txtLinkMode As TextBox

    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        rowVS = New Panel()
        btnAddSet = New Button()
        dgvVS = New DataGridView()
        dgvH = New DataGridView()
        rowCurrentSet = New Panel()
        lblTeamB = New Label()
        lblTeamA = New Label()
        lblSetTitle = New Label()
        panelSetForTeam = New Panel()
        lblTeamBValue = New Label()
        lblTeamAValue = New Label()
        lblTeamBTank = New Label()
        lblTeamBName = New Label()
        lblTeamATank = New Label()
        lblTeamAName = New Label()
        panelSetForPlayer = New Panel()
        lblBetweenAandB = New Label()
        lblPlayerBTank = New Label()
        lblPlayerBName = New Label()
        lblPlayerATank = New Label()
        lblPlayerAName = New Label()
        Panel4 = New Panel()
        chkHistoryForResults = New CheckBox()
        lblFieldCurrentRegister = New Label()
        opTeam = New RadioButton()
        opPlayer = New RadioButton()
        lblFieldCurrentVS = New Label()
        opBattleWin = New RadioButton()
        opStun = New RadioButton()
        opTrack = New RadioButton()
        opRadio = New RadioButton()
        opCreditsNatural = New RadioButton()
        opCredits = New RadioButton()
        opKill = New RadioButton()
        opDamage = New RadioButton()
        opDpm = New RadioButton()
        lblNameSet = New Label()
        lblTankSet = New Label()
        lblBattleWin = New Label()
        lblStun = New Label()
        lblSet = New Label()
        opTank = New RadioButton()
        opName = New RadioButton()
        panelVsMode = New Panel()
        panelVsField = New Panel()
        btnSave = New Button()
        txtSaveLocation = New TextBox()
        btnSelectFolder = New Button()
        tlpMain = New TableLayoutPanel()
        txtLinkMode = New TextBox()
        rowVS.SuspendLayout()
        CType(dgvVS, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgvH, ComponentModel.ISupportInitialize).BeginInit()
        rowCurrentSet.SuspendLayout()
        panelSetForTeam.SuspendLayout()
        panelSetForPlayer.SuspendLayout()
        Panel4.SuspendLayout()
        SuspendLayout()
    ' 
    ' rowVS
    ' 
        rowVS.Controls.Add(btnAddSet)
        rowVS.Controls.Add(dgvVS)
        rowVS.Controls.Add(dgvH)
        rowVS.Dock = DockStyle.Fill
        rowVS.Location = New Point(3, 3)
        rowVS.Name = "rowVS"
        rowVS.Size = New Size(784, 150)
        rowVS.TabIndex = 0
    ' 
    ' btnAddSet
    ' 
        btnAddSet.Dock = DockStyle.Right
        btnAddSet.Location = New Point(729, 0)
        btnAddSet.Name = "btnAddSet"
        btnAddSet.Size = New Size(55, 150)
        btnAddSet.TabIndex = 2
        btnAddSet.Text = "Insert result"
        btnAddSet.UseVisualStyleBackColor = True
    ' 
    ' dgvVS
    ' 
        dgvVS.AllowUserToAddRows = False
        dgvVS.AllowUserToDeleteRows = False
        dgvVS.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvVS.Dock = DockStyle.Fill
        dgvVS.Location = New Point(0, 39)
        dgvVS.Name = "dgvVS"
        dgvVS.ReadOnly = True
        dgvVS.Size = New Size(784, 111)
        dgvVS.TabIndex = 0
    ' 
    ' dgvH
    ' 
        dgvH.AllowUserToAddRows = False
        dgvH.AllowUserToDeleteRows = False
        dgvH.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvH.Dock = DockStyle.Top
        dgvH.Location = New Point(0, 0)
        dgvH.Name = "dgvH"
        dgvH.ReadOnly = True
        dgvH.Size = New Size(784, 39)
        dgvH.TabIndex = 1
    ' 
    ' rowCurrentSet
    ' 
        rowCurrentSet.Controls.Add(panelSetForTeam)
        rowCurrentSet.Controls.Add(panelSetForPlayer)
        rowCurrentSet.Controls.Add(Panel4)
        rowCurrentSet.Dock = DockStyle.Fill
        rowCurrentSet.Location = New Point(3, 159)
        rowCurrentSet.Name = "rowCurrentSet"
        rowCurrentSet.Size = New Size(784, 108)
        rowCurrentSet.TabIndex = 1
    ' 
    ' lblTeamB
    ' 
        lblTeamB.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        lblTeamB.ForeColor = Color.Red
        lblTeamB.Location = New Point(299, 3)
        lblTeamB.Name = "lblTeamB"
        lblTeamB.Size = New Size(192, 30)
        lblTeamB.TabIndex = 3
        lblTeamB.Text = "Team B [i/i]"
    ' 
    ' lblTeamA
    ' 
        lblTeamA.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        lblTeamA.ForeColor = Color.Blue
        lblTeamA.Location = New Point(3, 3)
        lblTeamA.Name = "lblTeamA"
        lblTeamA.Size = New Size(196, 30)
        lblTeamA.TabIndex = 2
        lblTeamA.Text = "Team A [i/i]"
    ' 
    ' lblSetTitle
    ' 
        lblSetTitle.Dock = DockStyle.Fill
        lblSetTitle.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(238))
        lblSetTitle.Location = New Point(3, 0)
        lblSetTitle.Name = "lblSetTitle"
        lblSetTitle.Size = New Size(633, 36)
        lblSetTitle.TabIndex = 0
    ' 
    ' panelSetForTeam
    ' 
        panelSetForTeam.Controls.Add(lblTeamB)
        panelSetForTeam.Controls.Add(lblTeamA)
        panelSetForTeam.Controls.Add(lblSetTitle)
        panelSetForTeam.Dock = DockStyle.Fill
        panelSetForTeam.Location = New Point(0, 54)
        panelSetForTeam.Name = "panelSetForTeam"
        panelSetForTeam.Size = New Size(636, 54)
        panelSetForTeam.TabIndex = 0
    ' 
    ' lblTeamBValue
    ' 
        lblTeamBValue.Dock = DockStyle.Right
        lblTeamBValue.Location = New Point(278, 0)
        lblTeamBValue.Name = "lblTeamBValue"
        lblTeamBValue.Size = New Size(57, 15)
        lblTeamBValue.TabIndex = 1
        lblTeamBValue.TextAlign = ContentAlignment.MiddleRight
    ' 
    ' lblTeamAValue
    ' 
        lblTeamAValue.Dock = DockStyle.Left
        lblTeamAValue.Location = New Point(2, 0)
        lblTeamAValue.Name = "lblTeamAValue"
        lblTeamAValue.Size = New Size(47, 15)
        lblTeamAValue.TabIndex = 0
        lblTeamAValue.TextAlign = ContentAlignment.MiddleLeft
    ' 
    ' lblTeamBTank
    ' 
        lblTeamBTank.Dock = DockStyle.Bottom
        lblTeamBTank.Location = New Point(335, 15)
        lblTeamBTank.Name = "lblTeamBTank"
        lblTeamBTank.Size = New Size(300, 15)
        lblTeamBTank.TabIndex = 8
        lblTeamBTank.TextAlign = ContentAlignment.TopCenter
    ' 
    ' lblTeamBName
    ' 
        lblTeamBName.Dock = DockStyle.Top
        lblTeamBName.Location = New Point(335, 0)
        lblTeamBName.Name = "lblTeamBName"
        lblTeamBName.Size = New Size(300, 15)
        lblTeamBName.TabIndex = 7
        lblTeamBName.TextAlign = ContentAlignment.BottomCenter
    ' 
    ' lblTeamATank
    ' 
        lblTeamATank.Dock = DockStyle.Bottom
        lblTeamATank.Location = New Point(0, 15)
        lblTeamATank.Name = "lblTeamATank"
        lblTeamATank.Size = New Size(335, 15)
        lblTeamATank.TabIndex = 6
        lblTeamATank.TextAlign = ContentAlignment.TopCenter
    ' 
    ' lblTeamAName
    ' 
        lblTeamAName.Dock = DockStyle.Top
        lblTeamAName.Location = New Point(0, 0)
        lblTeamAName.Name = "lblTeamAName"
        lblTeamAName.Size = New Size(335, 15)
        lblTeamAName.TabIndex = 5
        lblTeamAName.TextAlign = ContentAlignment.BottomCenter
    ' 
    ' panelSetForPlayer
    ' 
        panelSetForPlayer.Controls.Add(lblBetweenAandB)
        panelSetForPlayer.Controls.Add(lblPlayerBTank)
        panelSetForPlayer.Controls.Add(lblPlayerBName)
        panelSetForPlayer.Controls.Add(lblPlayerATank)
        panelSetForPlayer.Controls.Add(lblPlayerAName)
        panelSetForPlayer.Dock = DockStyle.Top
        panelSetForPlayer.Location = New Point(0, 0)
        panelSetForPlayer.Name = "panelSetForPlayer"
        panelSetForPlayer.Size = New Size(636, 54)
        panelSetForPlayer.TabIndex = 0
    ' 
    ' lblBetweenAandB
    ' 
        lblBetweenAandB.Dock = DockStyle.Fill
        lblBetweenAandB.Font = New Font("Segoe UI", 24F, FontStyle.Regular, GraphicsUnit.Point, CByte(238))
        lblBetweenAandB.Location = New Point(0, 0)
        lblBetweenAandB.Name = "lblBetweenAandB"
        lblBetweenAandB.Size = New Size(636, 54)
        lblBetweenAandB.TabIndex = 4
        lblBetweenAandB.Text = "-"
        lblBetweenAandB.TextAlign = ContentAlignment.MiddleCenter
    ' 
    ' lblPlayerBTank
    ' 
        lblPlayerBTank.Dock = DockStyle.Bottom
        lblPlayerBTank.Location = New Point(335, 39)
        lblPlayerBTank.Name = "lblPlayerBTank"
        lblPlayerBTank.Size = New Size(300, 15)
        lblPlayerBTank.TabIndex = 3
        lblPlayerBTank.TextAlign = ContentAlignment.TopCenter
    ' 
    ' lblPlayerBName
    ' 
        lblPlayerBName.Dock = DockStyle.Top
        lblPlayerBName.Location = New Point(335, 0)
        lblPlayerBName.Name = "lblPlayerBName"
        lblPlayerBName.Size = New Size(300, 15)
        lblPlayerBName.TabIndex = 2
        lblPlayerBName.TextAlign = ContentAlignment.BottomCenter
    ' 
    ' lblPlayerATank
    ' 
        lblPlayerATank.Dock = DockStyle.Bottom
        lblPlayerATank.Location = New Point(0, 39)
        lblPlayerATank.Name = "lblPlayerATank"
        lblPlayerATank.Size = New Size(300, 15)
        lblPlayerATank.TabIndex = 1
        lblPlayerATank.TextAlign = ContentAlignment.TopCenter
    ' 
    ' lblPlayerAName
    ' 
        lblPlayerAName.Dock = DockStyle.Top
        lblPlayerAName.Location = New Point(0, 0)
        lblPlayerAName.Name = "lblPlayerAName"
        lblPlayerAName.Size = New Size(300, 15)
        lblPlayerAName.TabIndex = 0
        lblPlayerAName.TextAlign = ContentAlignment.BottomCenter
    ' 
    ' Panel4
    ' 
        Panel4.BackColor = SystemColors.Info
        Panel4.Controls.Add(chkHistoryForResults)
        Panel4.Controls.Add(lblFieldCurrentRegister)
        Panel4.Controls.Add(opTeam)
        Panel4.Controls.Add(opPlayer)
        Panel4.Controls.Add(lblFieldCurrentVS)
        Panel4.Controls.Add(opBattleWin)
        Panel4.Controls.Add(opStun)
        Panel4.Controls.Add(opTrack)
        Panel4.Controls.Add(opRadio)
        Panel4.Controls.Add(opCreditsNatural)
        Panel4.Controls.Add(opCredits)
        Panel4.Controls.Add(opKill)
        Panel4.Controls.Add(opDamage)
        Panel4.Controls.Add(opDpm)
        Panel4.Controls.Add(lblNameSet)
        Panel4.Controls.Add(lblTankSet)
        Panel4.Controls.Add(lblBattleWin)
        Panel4.Controls.Add(lblStun)
        Panel4.Controls.Add(lblSet)
        Panel4.Controls.Add(opTank)
        Panel4.Controls.Add(opName)
        Panel4.Dock = DockStyle.Right
        Panel4.Location = New Point(636, 0)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(148, 108)
        Panel4.TabIndex = 1
    ' 
    ' chkHistoryForResults
    ' 
        chkHistoryForResults.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        chkHistoryForResults.AutoSize = True
        chkHistoryForResults.BackColor = SystemColors.Info
        chkHistoryForResults.Location = New Point(3, 188)
        chkHistoryForResults.Name = "chkHistoryForResults"
        chkHistoryForResults.Size = New Size(91, 19)
        chkHistoryForResults.TabIndex = 27
        chkHistoryForResults.Text = "History res."
        chkHistoryForResults.UseVisualStyleBackColor = False
    ' 
    ' lblFieldCurrentRegister
    ' 
        lblFieldCurrentRegister.ForeColor = Color.DimGray
        lblFieldCurrentRegister.Location = New Point(3, 30)
        lblFieldCurrentRegister.Name = "lblFieldCurrentRegister"
        lblFieldCurrentRegister.Size = New Size(145, 15)
        lblFieldCurrentRegister.TabIndex = 26
        lblFieldCurrentRegister.Text = "Register by"
    ' 
    ' opTeam
    ' 
        opTeam.AutoSize = True
        opTeam.BackColor = SystemColors.Info
        opTeam.Location = New Point(78, 48)
        opTeam.Name = "opTeam"
        opTeam.Size = New Size(57, 19)
        opTeam.TabIndex = 25
        opTeam.TabStop = True
        opTeam.Text = "Team"
        opTeam.UseVisualStyleBackColor = False
    ' 
    ' opPlayer
    ' 
        opPlayer.AutoSize = True
        opPlayer.BackColor = SystemColors.Info
        opPlayer.Location = New Point(3, 48)
        opPlayer.Name = "opPlayer"
        opPlayer.Size = New Size(67, 19)
        opPlayer.TabIndex = 24
        opPlayer.TabStop = True
        opPlayer.Text = "Player"
        opPlayer.UseVisualStyleBackColor = False
    ' 
    ' lblFieldCurrentVS
    ' 
        lblFieldCurrentVS.ForeColor = Color.DimGray
        lblFieldCurrentVS.Location = New Point(86, 70)
        lblFieldCurrentVS.Name = "lblFieldCurrentVS"
        lblFieldCurrentVS.Size = New Size(57, 15)
        lblFieldCurrentVS.TabIndex = 23
        lblFieldCurrentVS.Text = "Field"
    ' 
    ' opBattleWin
    ' 
        opBattleWin.AutoSize = True
        opBattleWin.BackColor = SystemColors.Info
        opBattleWin.Location = New Point(78, 169)
        opBattleWin.Name = "opBattleWin"
        opBattleWin.Size = New Size(12, 12)
        opBattleWin.TabIndex = 22
        opBattleWin.TabStop = True
        opBattleWin.UseVisualStyleBackColor = False
    ' 
    ' opStun
    ' 
        opStun.AutoSize = True
        opStun.BackColor = SystemColors.Info
        opStun.Location = New Point(78, 151)
        opStun.Name = "opStun"
        opStun.Size = New Size(12, 12)
        opStun.TabIndex = 21
        opStun.TabStop = True
        opStun.UseVisualStyleBackColor = False
    ' 
    ' opTrack
    ' 
        opTrack.AutoSize = True
        opTrack.BackColor = SystemColors.Info
        opTrack.Location = New Point(78, 133)
        opTrack.Name = "opTrack"
        opTrack.Size = New Size(12, 12)
        opTrack.TabIndex = 20
        opTrack.TabStop = True
        opTrack.UseVisualStyleBackColor = False
    ' 
    ' opRadio
    ' 
        opRadio.AutoSize = True
        opRadio.BackColor = SystemColors.Info
        opRadio.Location = New Point(78, 115)
        opRadio.Name = "opRadio"
        opRadio.Size = New Size(12, 12)
        opRadio.TabIndex = 19
        opRadio.TabStop = True
        opRadio.UseVisualStyleBackColor = False
    ' 
    ' opCreditsNatural
    ' 
        opCreditsNatural.AutoSize = True
        opCreditsNatural.BackColor = SystemColors.Info
        opCreditsNatural.Location = New Point(78, 97)
        opCreditsNatural.Name = "opCreditsNatural"
        opCreditsNatural.Size = New Size(12, 12)
        opCreditsNatural.TabIndex = 18
        opCreditsNatural.TabStop = True
        opCreditsNatural.UseVisualStyleBackColor = False
    ' 
    ' opCredits
    ' 
        opCredits.AutoSize = True
        opCredits.BackColor = SystemColors.Info
        opCredits.Location = New Point(78, 79)
        opCredits.Name = "opCredits"
        opCredits.Size = New Size(12, 12)
        opCredits.TabIndex = 17
        opCredits.TabStop = True
        opCredits.UseVisualStyleBackColor = False
    ' 
    ' opKill
    ' 
        opKill.AutoSize = True
        opKill.BackColor = SystemColors.Info
        opKill.Location = New Point(78, 61)
        opKill.Name = "opKill"
        opKill.Size = New Size(12, 12)
        opKill.TabIndex = 16
        opKill.TabStop = True
        opKill.UseVisualStyleBackColor = False
    ' 
    ' opDamage
    ' 
        opDamage.AutoSize = True
        opDamage.BackColor = SystemColors.Info
        opDamage.Location = New Point(78, 43)
        opDamage.Name = "opDamage"
        opDamage.Size = New Size(12, 12)
        opDamage.TabIndex = 15
        opDamage.TabStop = True
        opDamage.UseVisualStyleBackColor = False
    ' 
    ' opDpm
    ' 
        opDpm.AutoSize = True
        opDpm.BackColor = SystemColors.Info
        opDpm.Location = New Point(78, 25)
        opDpm.Name = "opDpm"
        opDpm.Size = New Size(12, 12)
        opDpm.TabIndex = 14
        opDpm.TabStop = True
        opDpm.UseVisualStyleBackColor = False
    ' 
    ' lblNameSet
    ' 
        lblNameSet.Location = New Point(3, 11)
        lblNameSet.Name = "lblNameSet"
        lblNameSet.Size = New Size(40, 15)
        lblNameSet.TabIndex = 13
        lblNameSet.Text = "Name"
        lblNameSet.TextAlign = ContentAlignment.MiddleLeft
    ' 
    ' lblTankSet
    ' 
        lblTankSet.Location = New Point(49, 11)
        lblTankSet.Name = "lblTankSet"
        lblTankSet.Size = New Size(40, 15)
        lblTankSet.TabIndex = 12
        lblTankSet.Text = "Tank"
        lblTankSet.TextAlign = ContentAlignment.MiddleLeft
    ' 
    ' lblBattleWin
    ' 
        lblBattleWin.Location = New Point(4, 169)
        lblBattleWin.Name = "lblBattleWin"
        lblBattleWin.Size = New Size(72, 15)
        lblBattleWin.TabIndex = 11
        lblBattleWin.Text = "Win battle"
        lblBattleWin.TextAlign = ContentAlignment.MiddleLeft
    ' 
    ' lblStun
    ' 
        lblStun.Location = New Point(4, 151)
        lblStun.Name = "lblStun"
        lblStun.Size = New Size(72, 15)
        lblStun.TabIndex = 10
        lblStun.Text = "Stun"
        lblStun.TextAlign = ContentAlignment.MiddleLeft
    ' 
    ' lblSet
    ' 
        lblSet.Location = New Point(4, 0)
        lblSet.Name = "lblSet"
        lblSet.Size = New Size(40, 15)
        lblSet.TabIndex = 3
        lblSet.Text = "Set"
        lblSet.TextAlign = ContentAlignment.MiddleLeft
    ' 
    ' opTank
    ' 
        opTank.AutoSize = True
        opTank.BackColor = SystemColors.Info
        opTank.Location = New Point(78, 11)
        opTank.Name = "opTank"
        opTank.Size = New Size(14, 13)
        opTank.TabIndex = 1
        opTank.TabStop = True
        opTank.UseVisualStyleBackColor = False
    ' 
    ' opName
    ' 
        opName.AutoSize = True
        opName.BackColor = SystemColors.Info
        opName.Location = New Point(30, 11)
        opName.Name = "opName"
        opName.Size = New Size(14, 13)
        opName.TabIndex = 0
        opName.TabStop = True
        opName.UseVisualStyleBackColor = False
    ' 
    ' panelVsMode
    ' 
        panelVsMode.BackColor = Color.FromArgb(CByte(48), CByte(48), CByte(48))
        panelVsMode.Location = New Point(0, 0)
        panelVsMode.Name = "panelVsMode"
        panelVsMode.Size = New Size(200, 100)
        panelVsMode.TabIndex = 2
    ' 
    ' panelVsField
    ' 
        panelVsField.Location = New Point(0, 0)
        panelVsField.Name = "panelVsField"
        panelVsField.Size = New Size(200, 100)
        panelVsField.TabIndex = 3
    ' 
    ' btnSave
    ' 
        btnSave.BackColor = SystemColors.ButtonFace
        btnSave.Dock = DockStyle.Right
        btnSave.Location = New Point(775, 0)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(109, 37)
        btnSave.TabIndex = 0
        btnSave.Text = "Update history data"
        btnSave.UseVisualStyleBackColor = False
    ' 
    ' txtSaveLocation
    ' 
        txtSaveLocation.BackColor = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        txtSaveLocation.BorderStyle = BorderStyle.None
        txtSaveLocation.Dock = DockStyle.Fill
        txtSaveLocation.Font = New Font("Segoe UI", 24F, FontStyle.Regular, GraphicsUnit.Point, CByte(238))
        txtSaveLocation.ForeColor = Color.White
        txtSaveLocation.Location = New Point(0, 0)
        txtSaveLocation.Name = "txtSaveLocation"
        txtSaveLocation.ReadOnly = True
        txtSaveLocation.Size = New Size(775, 31)
        txtSaveLocation.TabIndex = 1
    ' 
    ' btnSelectFolder
    ' 
        btnSelectFolder.BackColor = SystemColors.ButtonFace
        btnSelectFolder.Dock = DockStyle.Right
        btnSelectFolder.Location = New Point(684, 0)
        btnSelectFolder.Name = "btnSelectFolder"
        btnSelectFolder.Size = New Size(91, 31)
        btnSelectFolder.TabIndex = 2
        btnSelectFolder.Text = "..."
        btnSelectFolder.UseVisualStyleBackColor = False
    ' 
    ' tlpMain
    ' 
        tlpMain.ColumnCount = 1
        tlpMain.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        tlpMain.Dock = DockStyle.Fill
        tlpMain.Location = New Point(0, 0)
        tlpMain.Name = "tlpMain"
        tlpMain.RowCount = 2
        tlpMain.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        tlpMain.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        tlpMain.Size = New Size(690, 300)
        tlpMain.TabIndex = 0
    ' 
    ' txtLinkMode
    ' 
        txtLinkMode.BackColor = Color.FromArgb(CByte(40), CByte(40), CByte(40))
        txtLinkMode.BorderStyle = BorderStyle.None
        txtLinkMode.Dock = DockStyle.Fill
        txtLinkMode.Font = New Font("Segoe UI", 24F, FontStyle.Regular, GraphicsUnit.Point, CByte(238))
        txtLinkMode.ForeColor = Color.White
        txtLinkMode.Location = New Point(0, 0)
        txtLinkMode.Name = "txtLinkMode"
        txtLinkMode.ReadOnly = True
        txtLinkMode.Size = New Size(683, 31)
        txtLinkMode.TabIndex = 1
    ' 
    ' BattleTrackerControl
    ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(tlpMain)
        Name = "BattleTrackerControl"
        Size = New Size(690, 300)
        rowVS.ResumeLayout(False)
        CType(dgvVS, ComponentModel.ISupportInitialize).EndInit()
        CType(dgvH, ComponentModel.ISupportInitialize).EndInit()
        rowCurrentSet.ResumeLayout(False)
        panelSetForTeam.ResumeLayout(False)
        panelSetForPlayer.ResumeLayout(False)
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        ResumeLayout(False)
    End Sub

End Class

End Namespace

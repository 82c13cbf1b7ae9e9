Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class StatisticsTrackerControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                StopTracker()

                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlTopRow = New System.Windows.Forms.Panel()
        Me.lvBattleLog = New System.Windows.Forms.ListView()
        Me.colBattleNum = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colBattleDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colBattleMap = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colBattleTank = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colBattleDmg = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.grpTrackerSettings = New System.Windows.Forms.GroupBox()
        Me.chkStatsEnabled = New System.Windows.Forms.CheckBox()
        Me.chkStatsSquadMode = New System.Windows.Forms.CheckBox()
        Me.lblDeleteBattle = New System.Windows.Forms.Label()
        Me.chkStatsShowAsGrid = New System.Windows.Forms.CheckBox()
        Me.numDeleteBattle = New System.Windows.Forms.NumericUpDown()
        Me.lblSquadMembers = New System.Windows.Forms.Label()
        Me.btnDeleteBattle = New System.Windows.Forms.Button()
        Me.txtSquadMembers = New System.Windows.Forms.TextBox()
        Me.lblTrackOnly = New System.Windows.Forms.Label()
        Me.txtTrackOnly = New System.Windows.Forms.TextBox()
        Me.lblVictoryBonus = New System.Windows.Forms.Label()
        Me.numVictoryBonus = New System.Windows.Forms.NumericUpDown()
        Me.lblKillBonus = New System.Windows.Forms.Label()
        Me.numKillBonus = New System.Windows.Forms.NumericUpDown()
        Me.lblOutputMode = New System.Windows.Forms.Label()
        Me.rbModeObs = New System.Windows.Forms.RadioButton()
        Me.rbModeHtml = New System.Windows.Forms.RadioButton()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnUpdateOutput = New System.Windows.Forms.Button()
        Me.pnlStats = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.pnlTopRow.SuspendLayout()
        Me.grpTrackerSettings.SuspendLayout()
        CType(Me.numDeleteBattle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numVictoryBonus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numKillBonus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlControls.SuspendLayout()
        Me.SuspendLayout()
        ' 
        ' pnlTopRow
        ' 
        Me.pnlTopRow.Controls.Add(Me.lvBattleLog)
        Me.pnlTopRow.Controls.Add(Me.grpTrackerSettings)
        Me.pnlTopRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopRow.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopRow.Name = "pnlTopRow"
        Me.pnlTopRow.Size = New System.Drawing.Size(1527, 340)
        Me.pnlTopRow.TabIndex = 7
        ' 
        ' lvBattleLog
        ' 
        Me.lvBattleLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colBattleNum, Me.colBattleDate, Me.colBattleMap, Me.colBattleTank, Me.colBattleDmg})
        Me.lvBattleLog.FullRowSelect = True
        Me.lvBattleLog.GridLines = True
        Me.lvBattleLog.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvBattleLog.Location = New System.Drawing.Point(666, 12)
        Me.lvBattleLog.Name = "lvBattleLog"
        Me.lvBattleLog.Size = New System.Drawing.Size(531, 322)
        Me.lvBattleLog.TabIndex = 0
        Me.lvBattleLog.TabStop = False
        Me.lvBattleLog.UseCompatibleStateImageBehavior = False
        Me.lvBattleLog.View = System.Windows.Forms.View.Details
        ' 
        ' colBattleNum
        ' 
        Me.colBattleNum.Text = "#"
        Me.colBattleNum.Width = 36
        ' 
        ' colBattleDate
        ' 
        Me.colBattleDate.Text = My.Resources.Strings.BattleHistory_Date
        Me.colBattleDate.Width = 125
        ' 
        ' colBattleMap
        ' 
        Me.colBattleMap.Text = My.Resources.Strings.Battle_History_Map
        Me.colBattleMap.Width = 140
        ' 
        ' colBattleTank
        ' 
        Me.colBattleTank.Text = My.Resources.Strings.BattleHistory_Tank
        Me.colBattleTank.Width = 150
        ' 
        ' colBattleDmg
        ' 
        Me.colBattleDmg.Text = My.Resources.Strings.BattleHistory_Damage
        Me.colBattleDmg.Width = 75
        ' 
        ' grpTrackerSettings
        ' 
        Me.grpTrackerSettings.Controls.Add(Me.chkStatsEnabled)
        Me.grpTrackerSettings.Controls.Add(Me.chkStatsSquadMode)
        Me.grpTrackerSettings.Controls.Add(Me.lblDeleteBattle)
        Me.grpTrackerSettings.Controls.Add(Me.chkStatsShowAsGrid)
        Me.grpTrackerSettings.Controls.Add(Me.numDeleteBattle)
        Me.grpTrackerSettings.Controls.Add(Me.lblSquadMembers)
        Me.grpTrackerSettings.Controls.Add(Me.btnDeleteBattle)
        Me.grpTrackerSettings.Controls.Add(Me.txtSquadMembers)
        Me.grpTrackerSettings.Controls.Add(Me.lblTrackOnly)
        Me.grpTrackerSettings.Controls.Add(Me.txtTrackOnly)
        Me.grpTrackerSettings.Controls.Add(Me.lblVictoryBonus)
        Me.grpTrackerSettings.Controls.Add(Me.numVictoryBonus)
        Me.grpTrackerSettings.Controls.Add(Me.lblKillBonus)
        Me.grpTrackerSettings.Controls.Add(Me.numKillBonus)
        Me.grpTrackerSettings.Controls.Add(Me.lblOutputMode)
        Me.grpTrackerSettings.Controls.Add(Me.rbModeObs)
        Me.grpTrackerSettings.Controls.Add(Me.rbModeHtml)
        Me.grpTrackerSettings.Controls.Add(Me.btnHelp)
        Me.grpTrackerSettings.Dock = System.Windows.Forms.DockStyle.Left
        Me.grpTrackerSettings.Location = New System.Drawing.Point(0, 0)
        Me.grpTrackerSettings.Name = "grpTrackerSettings"
        Me.grpTrackerSettings.Size = New System.Drawing.Size(660, 340)
        Me.grpTrackerSettings.TabIndex = 5
        Me.grpTrackerSettings.TabStop = False
        ' 
        ' chkStatsEnabled
        ' 
        Me.chkStatsEnabled.Location = New System.Drawing.Point(16, 28)
        Me.chkStatsEnabled.Name = "chkStatsEnabled"
        Me.chkStatsEnabled.Size = New System.Drawing.Size(200, 24)
        Me.chkStatsEnabled.TabIndex = 0
        Me.chkStatsEnabled.Text = My.Resources.Strings.Stats_Enabled
        ' 
        ' chkStatsSquadMode
        ' 
        Me.chkStatsSquadMode.Location = New System.Drawing.Point(16, 58)
        Me.chkStatsSquadMode.Name = "chkStatsSquadMode"
        Me.chkStatsSquadMode.Size = New System.Drawing.Size(200, 24)
        Me.chkStatsSquadMode.TabIndex = 1
        Me.chkStatsSquadMode.Text = My.Resources.Strings.Stats_SquadMode
        ' 
        ' lblDeleteBattle
        ' 
        Me.lblDeleteBattle.AutoSize = True
        Me.lblDeleteBattle.Enabled = False
        Me.lblDeleteBattle.Location = New System.Drawing.Point(16, 255)
        Me.lblDeleteBattle.Name = "lblDeleteBattle"
        Me.lblDeleteBattle.Size = New System.Drawing.Size(83, 15)
        Me.lblDeleteBattle.TabIndex = 11
        Me.lblDeleteBattle.Text = My.Resources.Strings.Stats_DeleteBattle
        ' 
        ' chkStatsShowAsGrid
        ' 
        Me.chkStatsShowAsGrid.Location = New System.Drawing.Point(240, 58)
        Me.chkStatsShowAsGrid.Name = "chkStatsShowAsGrid"
        Me.chkStatsShowAsGrid.Size = New System.Drawing.Size(200, 24)
        Me.chkStatsShowAsGrid.TabIndex = 2
        Me.chkStatsShowAsGrid.Text = My.Resources.Strings.Stats_ShowAsGrid
        ' 
        ' numDeleteBattle
        ' 
        Me.numDeleteBattle.Enabled = False
        Me.numDeleteBattle.Location = New System.Drawing.Point(240, 255)
        Me.numDeleteBattle.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numDeleteBattle.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numDeleteBattle.Name = "numDeleteBattle"
        Me.numDeleteBattle.Size = New System.Drawing.Size(100, 23)
        Me.numDeleteBattle.TabIndex = 12
        Me.numDeleteBattle.Value = New Decimal(New Integer() {1, 0, 0, 0})
        ' 
        ' lblSquadMembers
        ' 
        Me.lblSquadMembers.Location = New System.Drawing.Point(16, 92)
        Me.lblSquadMembers.Name = "lblSquadMembers"
        Me.lblSquadMembers.Size = New System.Drawing.Size(200, 23)
        Me.lblSquadMembers.TabIndex = 3
        Me.lblSquadMembers.Text = My.Resources.Strings.Stats_SquadMembers
        ' 
        ' btnDeleteBattle
        ' 
        Me.btnDeleteBattle.Enabled = False
        Me.btnDeleteBattle.Location = New System.Drawing.Point(360, 255)
        Me.btnDeleteBattle.Name = "btnDeleteBattle"
        Me.btnDeleteBattle.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteBattle.TabIndex = 13
        Me.btnDeleteBattle.Text = My.Resources.Strings.Stats_Delete
        ' 
        ' txtSquadMembers
        ' 
        Me.txtSquadMembers.Location = New System.Drawing.Point(240, 88)
        Me.txtSquadMembers.Multiline = True
        Me.txtSquadMembers.Name = "txtSquadMembers"
        Me.txtSquadMembers.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSquadMembers.Size = New System.Drawing.Size(400, 72)
        Me.txtSquadMembers.TabIndex = 4
        ' 
        ' lblTrackOnly
        ' 
        Me.lblTrackOnly.Location = New System.Drawing.Point(16, 174)
        Me.lblTrackOnly.Name = "lblTrackOnly"
        Me.lblTrackOnly.Size = New System.Drawing.Size(200, 23)
        Me.lblTrackOnly.TabIndex = 5
        Me.lblTrackOnly.Text = My.Resources.Strings.Stats_TrackOnly
        ' 
        ' txtTrackOnly
        ' 
        Me.txtTrackOnly.Location = New System.Drawing.Point(240, 170)
        Me.txtTrackOnly.Name = "txtTrackOnly"
        Me.txtTrackOnly.Size = New System.Drawing.Size(300, 23)
        Me.txtTrackOnly.TabIndex = 6
        ' 
        ' lblVictoryBonus
        ' 
        Me.lblVictoryBonus.Location = New System.Drawing.Point(16, 208)
        Me.lblVictoryBonus.Name = "lblVictoryBonus"
        Me.lblVictoryBonus.Size = New System.Drawing.Size(200, 23)
        Me.lblVictoryBonus.TabIndex = 7
        Me.lblVictoryBonus.Text = My.Resources.Strings.Stats_VictoryBonus
        ' 
        ' numVictoryBonus
        ' 
        Me.numVictoryBonus.Location = New System.Drawing.Point(240, 204)
        Me.numVictoryBonus.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numVictoryBonus.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numVictoryBonus.Name = "numVictoryBonus"
        Me.numVictoryBonus.Size = New System.Drawing.Size(100, 23)
        Me.numVictoryBonus.TabIndex = 8
        Me.numVictoryBonus.Value = New Decimal(New Integer() {1, 0, 0, 0})
        ' 
        ' lblKillBonus
        ' 
        Me.lblKillBonus.Location = New System.Drawing.Point(360, 208)
        Me.lblKillBonus.Name = "lblKillBonus"
        Me.lblKillBonus.Size = New System.Drawing.Size(150, 23)
        Me.lblKillBonus.TabIndex = 9
        Me.lblKillBonus.Text = My.Resources.Strings.Stats_KillBonus
        ' 
        ' numKillBonus
        ' 
        Me.numKillBonus.Location = New System.Drawing.Point(520, 204)
        Me.numKillBonus.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numKillBonus.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numKillBonus.Name = "numKillBonus"
        Me.numKillBonus.Size = New System.Drawing.Size(120, 23)
        Me.numKillBonus.TabIndex = 10
        Me.numKillBonus.Value = New Decimal(New Integer() {1, 0, 0, 0})
        ' 
        ' lblOutputMode
        ' 
        Me.lblOutputMode.AutoSize = True
        Me.lblOutputMode.Location = New System.Drawing.Point(16, 293)
        Me.lblOutputMode.Name = "lblOutputMode"
        Me.lblOutputMode.Size = New System.Drawing.Size(82, 15)
        Me.lblOutputMode.TabIndex = 14
        Me.lblOutputMode.Text = My.Resources.Strings.Stats_Output
        ' 
        ' rbModeObs
        ' 
        Me.rbModeObs.Checked = True
        Me.rbModeObs.Location = New System.Drawing.Point(240, 293)
        Me.rbModeObs.Name = "rbModeObs"
        Me.rbModeObs.Size = New System.Drawing.Size(160, 24)
        Me.rbModeObs.TabIndex = 15
        Me.rbModeObs.TabStop = True
        Me.rbModeObs.Text = My.Resources.Strings.Settings_Obs
        ' 
        ' rbModeHtml
        ' 
        Me.rbModeHtml.Location = New System.Drawing.Point(435, 293)
        Me.rbModeHtml.Name = "rbModeHtml"
        Me.rbModeHtml.Size = New System.Drawing.Size(160, 24)
        Me.rbModeHtml.TabIndex = 16
        Me.rbModeHtml.Text = My.Resources.Strings.Stats_HTML
        ' 
        ' btnHelp
        ' 
        Me.btnHelp.Cursor = System.Windows.Forms.Cursors.Help
        Me.btnHelp.FlatAppearance.BorderSize = 0
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Font = New System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold)
        Me.btnHelp.Location = New System.Drawing.Point(632, 2)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(22, 21)
        Me.btnHelp.TabIndex = 17
        Me.btnHelp.TabStop = False
        Me.btnHelp.Text = "?"
        ' 
        ' pnlControls
        ' 
        Me.pnlControls.Controls.Add(Me.btnStart)
        Me.pnlControls.Controls.Add(Me.btnStop)
        Me.pnlControls.Controls.Add(Me.btnUpdateOutput)
        Me.pnlControls.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlControls.Location = New System.Drawing.Point(0, 520)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Padding = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.pnlControls.Size = New System.Drawing.Size(1527, 52)
        Me.pnlControls.TabIndex = 4
        ' 
        ' btnStart
        ' 
        Me.btnStart.Location = New System.Drawing.Point(10, 14)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = My.Resources.Strings.Stats_Start
        ' 
        ' btnStop
        ' 
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(92, 14)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 23)
        Me.btnStop.TabIndex = 1
        Me.btnStop.Text = My.Resources.Strings.Stats_Stop
        ' 
        ' btnUpdateOutput
        ' 
        Me.btnUpdateOutput.Enabled = False
        Me.btnUpdateOutput.Location = New System.Drawing.Point(278, 14)
        Me.btnUpdateOutput.Name = "btnUpdateOutput"
        Me.btnUpdateOutput.Size = New System.Drawing.Size(110, 23)
        Me.btnUpdateOutput.TabIndex = 2
        Me.btnUpdateOutput.Text = My.Resources.Strings.Stats_UpdateOutput
        ' 
        ' pnlStats
        ' 
        Me.pnlStats.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStats.Location = New System.Drawing.Point(0, 340)
        Me.pnlStats.Name = "pnlStats"
        Me.pnlStats.Size = New System.Drawing.Size(1527, 180)
        Me.pnlStats.TabIndex = 3
        ' 
        ' lblStatus
        ' 
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStatus.Location = New System.Drawing.Point(0, 572)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(1527, 22)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "Status: " & My.Resources.Strings.Stats_StatusIdle
        ' 
        ' txtLog
        ' 
        Me.txtLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLog.Font = New System.Drawing.Font("Consolas", 8.5F)
        Me.txtLog.Location = New System.Drawing.Point(0, 594)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ReadOnly = True
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLog.Size = New System.Drawing.Size(1527, 306)
        Me.txtLog.TabIndex = 0
        ' 
        ' StatisticsTrackerControl
        ' 
        Me.Controls.Add(Me.txtLog)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.pnlControls)
        Me.Controls.Add(Me.pnlStats)
        Me.Controls.Add(Me.pnlTopRow)
        Me.Name = "StatisticsTrackerControl"
        Me.Size = New System.Drawing.Size(1527, 900)
        Me.pnlTopRow.ResumeLayout(False)
        Me.grpTrackerSettings.ResumeLayout(False)
        Me.grpTrackerSettings.PerformLayout()
        CType(Me.numDeleteBattle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numVictoryBonus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numKillBonus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlControls.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Private pnlTopRow As System.Windows.Forms.Panel
    Friend lvBattleLog As System.Windows.Forms.ListView
    Private colBattleNum As System.Windows.Forms.ColumnHeader
    Private colBattleDate As System.Windows.Forms.ColumnHeader
    Private colBattleMap As System.Windows.Forms.ColumnHeader
    Private colBattleTank As System.Windows.Forms.ColumnHeader
    Private colBattleDmg As System.Windows.Forms.ColumnHeader
    Private grpTrackerSettings As System.Windows.Forms.GroupBox
    Friend btnHelp As System.Windows.Forms.Button
    Private chkStatsEnabled As System.Windows.Forms.CheckBox
    Private chkStatsSquadMode As System.Windows.Forms.CheckBox
    Private chkStatsShowAsGrid As System.Windows.Forms.CheckBox
    Private lblSquadMembers As System.Windows.Forms.Label
    Private txtSquadMembers As System.Windows.Forms.TextBox
    Private lblTrackOnly As System.Windows.Forms.Label
    Private txtTrackOnly As System.Windows.Forms.TextBox
    Private lblVictoryBonus As System.Windows.Forms.Label
    Private numVictoryBonus As System.Windows.Forms.NumericUpDown
    Private lblKillBonus As System.Windows.Forms.Label
    Private numKillBonus As System.Windows.Forms.NumericUpDown
    Private lblOutputMode As System.Windows.Forms.Label
    Private rbModeObs As System.Windows.Forms.RadioButton
    Private rbModeHtml As System.Windows.Forms.RadioButton
    Private pnlControls As System.Windows.Forms.Panel
    Private btnStart As System.Windows.Forms.Button
    Private btnStop As System.Windows.Forms.Button
    Private btnUpdateOutput As System.Windows.Forms.Button
    Private lblDeleteBattle As System.Windows.Forms.Label
    Private numDeleteBattle As System.Windows.Forms.NumericUpDown
    Private btnDeleteBattle As System.Windows.Forms.Button
    Private pnlStats As System.Windows.Forms.Panel
    Private lblStatus As System.Windows.Forms.Label
    Private txtLog As System.Windows.Forms.TextBox
End Class
End Namespace

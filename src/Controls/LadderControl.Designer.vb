Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LadderControl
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.rbModeObs = New System.Windows.Forms.RadioButton()
        Me.rbModeHtml = New System.Windows.Forms.RadioButton()
        Me.txtWidgetPath = New System.Windows.Forms.TextBox()
        Me.btnCopyWidgetPath = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pnlSquad = New System.Windows.Forms.Panel()
        Me.pnlSquadBody = New System.Windows.Forms.Panel()
        Me.lstPlayers = New System.Windows.Forms.ListBox()
        Me.pnlSquadRight = New System.Windows.Forms.Panel()
        Me.btnAddPlayer = New System.Windows.Forms.Button()
        Me.btnRemovePlayer = New System.Windows.Forms.Button()
        Me.lblPlayers = New System.Windows.Forms.Label()
        Me.pnlLog = New System.Windows.Forms.Panel()
        Me.lvwLog = New System.Windows.Forms.ListView()
        Me.lblLogHeader = New System.Windows.Forms.Label()
        Me.btnLadderHelp = New System.Windows.Forms.Button()
        Me.pnlStairs = New System.Windows.Forms.Panel()
        Me.flpStairs = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlStairFooter = New System.Windows.Forms.Panel()
        Me.btnAddStair = New System.Windows.Forms.Button()
        Me.pnlStairHeader = New System.Windows.Forms.Panel()
        Me.lblColNum = New System.Windows.Forms.Label()
        Me.lblColDamage = New System.Windows.Forms.Label()
        Me.lblColFrags = New System.Windows.Forms.Label()
        Me.lblColPrize = New System.Windows.Forms.Label()
        Me.lblColRetries = New System.Windows.Forms.Label()
        Me.pnlControls.SuspendLayout()
        Me.pnlSquad.SuspendLayout()
        Me.pnlSquadBody.SuspendLayout()
        Me.pnlSquadRight.SuspendLayout()
        Me.pnlLog.SuspendLayout()
        Me.pnlStairs.SuspendLayout()
        Me.pnlStairFooter.SuspendLayout()
        Me.pnlStairHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlControls
        '
        Me.pnlControls.Controls.Add(Me.btnStart)
        Me.pnlControls.Controls.Add(Me.btnStop)
        Me.pnlControls.Controls.Add(Me.rbModeObs)
        Me.pnlControls.Controls.Add(Me.rbModeHtml)
        Me.pnlControls.Controls.Add(Me.txtWidgetPath)
        Me.pnlControls.Controls.Add(Me.btnCopyWidgetPath)
        Me.pnlControls.Controls.Add(Me.lblStatus)
        Me.pnlControls.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlControls.Location = New System.Drawing.Point(0, 840)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Padding = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.pnlControls.Size = New System.Drawing.Size(1636, 72)
        Me.pnlControls.TabIndex = 3
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(6, 6)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(80, 28)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = My.Resources.Strings.Ladder_Start
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(92, 6)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(80, 28)
        Me.btnStop.TabIndex = 1
        Me.btnStop.Text = My.Resources.Strings.Ladder_Stop
        '
        'rbModeObs
        '
        Me.rbModeObs.AutoSize = True
        Me.rbModeObs.Location = New System.Drawing.Point(184, 10)
        Me.rbModeObs.Name = "rbModeObs"
        Me.rbModeObs.Size = New System.Drawing.Size(47, 19)
        Me.rbModeObs.TabIndex = 2
        Me.rbModeObs.Text = "OBS"
        '
        'rbModeHtml
        '
        Me.rbModeHtml.AutoSize = True
        Me.rbModeHtml.Checked = True
        Me.rbModeHtml.Location = New System.Drawing.Point(236, 10)
        Me.rbModeHtml.Name = "rbModeHtml"
        Me.rbModeHtml.Size = New System.Drawing.Size(57, 19)
        Me.rbModeHtml.TabIndex = 3
        Me.rbModeHtml.TabStop = True
        Me.rbModeHtml.Text = "HTML"
        '
        'txtWidgetPath
        '
        Me.txtWidgetPath.Font = New System.Drawing.Font("Segoe UI", 7.5!)
        Me.txtWidgetPath.Location = New System.Drawing.Point(6, 40)
        Me.txtWidgetPath.Name = "txtWidgetPath"
        Me.txtWidgetPath.ReadOnly = True
        Me.txtWidgetPath.Size = New System.Drawing.Size(460, 21)
        Me.txtWidgetPath.TabIndex = 4
        '
        'btnCopyWidgetPath
        '
        Me.btnCopyWidgetPath.Font = New System.Drawing.Font("Segoe UI", 7.5!)
        Me.btnCopyWidgetPath.Location = New System.Drawing.Point(470, 38)
        Me.btnCopyWidgetPath.Name = "btnCopyWidgetPath"
        Me.btnCopyWidgetPath.Size = New System.Drawing.Size(50, 24)
        Me.btnCopyWidgetPath.TabIndex = 5
        Me.btnCopyWidgetPath.Text = "Copy"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.ForeColor = System.Drawing.Color.Gray
        Me.lblStatus.Location = New System.Drawing.Point(292, 11)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 15)
        Me.lblStatus.TabIndex = 6
        '
        'pnlSquad
        '
        Me.pnlSquad.Controls.Add(Me.pnlSquadBody)
        Me.pnlSquad.Controls.Add(Me.lblPlayers)
        Me.pnlSquad.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSquad.Location = New System.Drawing.Point(0, 0)
        Me.pnlSquad.Name = "pnlSquad"
        Me.pnlSquad.Padding = New System.Windows.Forms.Padding(4)
        Me.pnlSquad.Size = New System.Drawing.Size(220, 840)
        Me.pnlSquad.TabIndex = 2
        '
        'pnlSquadBody
        '
        Me.pnlSquadBody.Controls.Add(Me.lstPlayers)
        Me.pnlSquadBody.Controls.Add(Me.pnlSquadRight)
        Me.pnlSquadBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSquadBody.Location = New System.Drawing.Point(4, 26)
        Me.pnlSquadBody.Name = "pnlSquadBody"
        Me.pnlSquadBody.Size = New System.Drawing.Size(212, 810)
        Me.pnlSquadBody.TabIndex = 0
        '
        'lstPlayers
        '
        Me.lstPlayers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstPlayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPlayers.ItemHeight = 15
        Me.lstPlayers.Location = New System.Drawing.Point(0, 0)
        Me.lstPlayers.Name = "lstPlayers"
        Me.lstPlayers.Size = New System.Drawing.Size(176, 810)
        Me.lstPlayers.TabIndex = 0
        '
        'pnlSquadRight
        '
        Me.pnlSquadRight.Controls.Add(Me.btnAddPlayer)
        Me.pnlSquadRight.Controls.Add(Me.btnRemovePlayer)
        Me.pnlSquadRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSquadRight.Location = New System.Drawing.Point(176, 0)
        Me.pnlSquadRight.Name = "pnlSquadRight"
        Me.pnlSquadRight.Size = New System.Drawing.Size(36, 810)
        Me.pnlSquadRight.TabIndex = 1
        '
        'btnAddPlayer
        '
        Me.btnAddPlayer.Location = New System.Drawing.Point(2, 2)
        Me.btnAddPlayer.Name = "btnAddPlayer"
        Me.btnAddPlayer.Size = New System.Drawing.Size(32, 28)
        Me.btnAddPlayer.TabIndex = 0
        Me.btnAddPlayer.Text = "+"
        '
        'btnRemovePlayer
        '
        Me.btnRemovePlayer.Font = New System.Drawing.Font("Segoe UI", 7.0!)
        Me.btnRemovePlayer.Location = New System.Drawing.Point(0, 34)
        Me.btnRemovePlayer.Name = "btnRemovePlayer"
        Me.btnRemovePlayer.Size = New System.Drawing.Size(36, 22)
        Me.btnRemovePlayer.TabIndex = 1
        Me.btnRemovePlayer.Text = "−"
        '
        'lblPlayers
        '
        Me.lblPlayers.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPlayers.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblPlayers.Location = New System.Drawing.Point(4, 4)
        Me.lblPlayers.Name = "lblPlayers"
        Me.lblPlayers.Size = New System.Drawing.Size(212, 22)
        Me.lblPlayers.TabIndex = 1
        Me.lblPlayers.Text = "Players"
        Me.lblPlayers.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlLog
        '
        Me.pnlLog.Controls.Add(Me.lvwLog)
        Me.pnlLog.Controls.Add(Me.lblLogHeader)
        Me.pnlLog.Controls.Add(Me.btnLadderHelp)
        Me.pnlLog.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlLog.Location = New System.Drawing.Point(1416, 0)
        Me.pnlLog.Name = "pnlLog"
        Me.pnlLog.Padding = New System.Windows.Forms.Padding(4, 4, 4, 0)
        Me.pnlLog.Size = New System.Drawing.Size(220, 840)
        Me.pnlLog.TabIndex = 1
        '
        'lvwLog
        '
        Me.lvwLog.Columns.Add("Map", 90)
        Me.lvwLog.Columns.Add("Dmg", 44)
        Me.lvwLog.Columns.Add("K", 26)
        Me.lvwLog.Columns.Add("Result", 48)
        Me.lvwLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwLog.FullRowSelect = True
        Me.lvwLog.GridLines = True
        Me.lvwLog.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwLog.Location = New System.Drawing.Point(4, 26)
        Me.lvwLog.Name = "lvwLog"
        Me.lvwLog.Size = New System.Drawing.Size(212, 814)
        Me.lvwLog.TabIndex = 0
        Me.lvwLog.UseCompatibleStateImageBehavior = False
        Me.lvwLog.View = System.Windows.Forms.View.Details
        '
        'lblLogHeader
        '
        Me.lblLogHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLogHeader.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblLogHeader.Location = New System.Drawing.Point(4, 4)
        Me.lblLogHeader.Name = "lblLogHeader"
        Me.lblLogHeader.Size = New System.Drawing.Size(212, 22)
        Me.lblLogHeader.TabIndex = 1
        Me.lblLogHeader.Text = "Battle Log"
        Me.lblLogHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnLadderHelp
        '
        Me.btnLadderHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLadderHelp.Cursor = System.Windows.Forms.Cursors.Help
        Me.btnLadderHelp.FlatAppearance.BorderSize = 0
        Me.btnLadderHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLadderHelp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnLadderHelp.Location = New System.Drawing.Point(193, 1)
        Me.btnLadderHelp.Name = "btnLadderHelp"
        Me.btnLadderHelp.Size = New System.Drawing.Size(22, 22)
        Me.btnLadderHelp.TabIndex = 2
        Me.btnLadderHelp.TabStop = False
        Me.btnLadderHelp.Text = "?"
        Me.btnLadderHelp.BringToFront()
        '
        'pnlStairs
        '
        Me.pnlStairs.Controls.Add(Me.flpStairs)
        Me.pnlStairs.Controls.Add(Me.pnlStairFooter)
        Me.pnlStairs.Controls.Add(Me.pnlStairHeader)
        Me.pnlStairs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStairs.Location = New System.Drawing.Point(220, 0)
        Me.pnlStairs.Name = "pnlStairs"
        Me.pnlStairs.Size = New System.Drawing.Size(1196, 840)
        Me.pnlStairs.TabIndex = 0
        '
        'flpStairs
        '
        Me.flpStairs.AutoScroll = True
        Me.flpStairs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpStairs.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpStairs.Location = New System.Drawing.Point(0, 22)
        Me.flpStairs.Name = "flpStairs"
        Me.flpStairs.Size = New System.Drawing.Size(1196, 780)
        Me.flpStairs.TabIndex = 0
        Me.flpStairs.WrapContents = False
        '
        'pnlStairFooter
        '
        Me.pnlStairFooter.Controls.Add(Me.btnAddStair)
        Me.pnlStairFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlStairFooter.Location = New System.Drawing.Point(0, 802)
        Me.pnlStairFooter.Name = "pnlStairFooter"
        Me.pnlStairFooter.Size = New System.Drawing.Size(1196, 38)
        Me.pnlStairFooter.TabIndex = 1
        '
        'btnAddStair
        '
        Me.btnAddStair.Location = New System.Drawing.Point(4, 5)
        Me.btnAddStair.Name = "btnAddStair"
        Me.btnAddStair.Size = New System.Drawing.Size(100, 28)
        Me.btnAddStair.TabIndex = 0
        Me.btnAddStair.Text = My.Resources.Strings.Ladder_AddStair
        '
        'pnlStairHeader
        '
        Me.pnlStairHeader.Controls.Add(Me.lblColNum)
        Me.pnlStairHeader.Controls.Add(Me.lblColDamage)
        Me.pnlStairHeader.Controls.Add(Me.lblColFrags)
        Me.pnlStairHeader.Controls.Add(Me.lblColPrize)
        Me.pnlStairHeader.Controls.Add(Me.lblColRetries)
        Me.pnlStairHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStairHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlStairHeader.Name = "pnlStairHeader"
        Me.pnlStairHeader.Size = New System.Drawing.Size(1196, 22)
        Me.pnlStairHeader.TabIndex = 2
        '
        'lblColNum
        '
        Me.lblColNum.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblColNum.Location = New System.Drawing.Point(2, 2)
        Me.lblColNum.Name = "lblColNum"
        Me.lblColNum.Size = New System.Drawing.Size(28, 18)
        Me.lblColNum.TabIndex = 0
        Me.lblColNum.Text = "#"
        Me.lblColNum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblColDamage
        '
        Me.lblColDamage.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblColDamage.Location = New System.Drawing.Point(34, 2)
        Me.lblColDamage.Name = "lblColDamage"
        Me.lblColDamage.Size = New System.Drawing.Size(82, 18)
        Me.lblColDamage.TabIndex = 1
        Me.lblColDamage.Text = "Damage Goal"
        Me.lblColDamage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColFrags
        '
        Me.lblColFrags.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblColFrags.Location = New System.Drawing.Point(120, 2)
        Me.lblColFrags.Name = "lblColFrags"
        Me.lblColFrags.Size = New System.Drawing.Size(52, 18)
        Me.lblColFrags.TabIndex = 2
        Me.lblColFrags.Text = "Frags"
        Me.lblColFrags.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColPrize
        '
        Me.lblColPrize.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblColPrize.Location = New System.Drawing.Point(176, 2)
        Me.lblColPrize.Name = "lblColPrize"
        Me.lblColPrize.Size = New System.Drawing.Size(62, 18)
        Me.lblColPrize.TabIndex = 3
        Me.lblColPrize.Text = "Prize"
        Me.lblColPrize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColRetries
        '
        Me.lblColRetries.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblColRetries.Location = New System.Drawing.Point(242, 2)
        Me.lblColRetries.Name = "lblColRetries"
        Me.lblColRetries.Size = New System.Drawing.Size(52, 18)
        Me.lblColRetries.TabIndex = 4
        Me.lblColRetries.Text = "Retries"
        Me.lblColRetries.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LadderControl
        '
        Me.Controls.Add(Me.pnlStairs)
        Me.Controls.Add(Me.pnlLog)
        Me.Controls.Add(Me.pnlSquad)
        Me.Controls.Add(Me.pnlControls)
        Me.Name = "LadderControl"
        Me.Size = New System.Drawing.Size(1636, 912)
        Me.pnlControls.ResumeLayout(False)
        Me.pnlControls.PerformLayout()
        Me.pnlSquad.ResumeLayout(False)
        Me.pnlSquadBody.ResumeLayout(False)
        Me.pnlSquadRight.ResumeLayout(False)
        Me.pnlLog.ResumeLayout(False)
        Me.pnlStairs.ResumeLayout(False)
        Me.pnlStairFooter.ResumeLayout(False)
        Me.pnlStairHeader.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private pnlControls As Panel
    Private btnStart As Button
    Private btnStop As Button
    Friend rbModeObs As RadioButton
    Friend rbModeHtml As RadioButton
    Friend txtWidgetPath As TextBox
    Friend btnCopyWidgetPath As Button
    Private pnlSquad As Panel
    Private lblPlayers As Label
    Private pnlSquadBody As Panel
    Private pnlSquadRight As Panel
    Private btnAddPlayer As Button
    Private btnRemovePlayer As Button
    Private lstPlayers As ListBox
    Private pnlLog As Panel
    Private lblLogHeader As Label
    Friend lvwLog As ListView
    Friend btnLadderHelp As Button
    Private pnlStairs As Panel
    Private pnlStairHeader As Panel
    Private lblColNum As Label
    Private lblColDamage As Label
    Private lblColFrags As Label
    Private lblColPrize As Label
    Private lblColRetries As Label
    Private pnlStairFooter As Panel
    Private btnAddStair As Button
    Friend flpStairs As FlowLayoutPanel
    Friend lblStatus As Label
End Class
End Namespace

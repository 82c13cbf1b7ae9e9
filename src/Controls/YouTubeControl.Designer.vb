Namespace Controls
Partial Class YouTubeControl
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    Private pnlTop As System.Windows.Forms.Panel
    Private lblStatus As System.Windows.Forms.Label
    Private btnConnect As System.Windows.Forms.Button
    Private btnDisconnect As System.Windows.Forms.Button

    Private pnlStats As System.Windows.Forms.Panel
    Private lblStreamTitle As System.Windows.Forms.Label
    Private lblLikesCaption As System.Windows.Forms.Label
    Private lblLikes As System.Windows.Forms.Label
    Private lblViewersCaption As System.Windows.Forms.Label
    Private lblViewers As System.Windows.Forms.Label

    Private pnlSettings As System.Windows.Forms.Panel
    Private lblPollInterval As System.Windows.Forms.Label
    Private nudPollInterval As System.Windows.Forms.NumericUpDown
    Private rbModeObs As System.Windows.Forms.RadioButton
    Private rbModeHtml As System.Windows.Forms.RadioButton
    Private lblWidgetPathCaption As System.Windows.Forms.Label
    Private txtWidgetPath As System.Windows.Forms.TextBox
    Private btnCopyPath As System.Windows.Forms.Button

    Private pnlChat As System.Windows.Forms.Panel
    Private lblXpPerBattle As System.Windows.Forms.Label
    Private nudXpPerBattle As System.Windows.Forms.NumericUpDown
    Private lblSoundsFolder As System.Windows.Forms.Label
    Private txtSoundsFolder As System.Windows.Forms.TextBox
    Private btnBrowseSounds As System.Windows.Forms.Button
    Private dgvSounds As System.Windows.Forms.DataGridView
    Private colSoundName As System.Windows.Forms.DataGridViewTextBoxColumn
    Private colSoundFile As System.Windows.Forms.DataGridViewTextBoxColumn
    Private colSoundCost As System.Windows.Forms.DataGridViewTextBoxColumn

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.btnDisconnect = New System.Windows.Forms.Button()
        Me.pnlStats = New System.Windows.Forms.Panel()
        Me.lblStreamTitle = New System.Windows.Forms.Label()
        Me.lblLikesCaption = New System.Windows.Forms.Label()
        Me.lblLikes = New System.Windows.Forms.Label()
        Me.lblViewersCaption = New System.Windows.Forms.Label()
        Me.lblViewers = New System.Windows.Forms.Label()
        Me.pnlSettings = New System.Windows.Forms.Panel()
        Me.lblPollInterval = New System.Windows.Forms.Label()
        Me.nudPollInterval = New System.Windows.Forms.NumericUpDown()
        Me.rbModeObs = New System.Windows.Forms.RadioButton()
        Me.rbModeHtml = New System.Windows.Forms.RadioButton()
        Me.lblWidgetPathCaption = New System.Windows.Forms.Label()
        Me.txtWidgetPath = New System.Windows.Forms.TextBox()
        Me.btnCopyPath = New System.Windows.Forms.Button()
        Me.pnlChat = New System.Windows.Forms.Panel()
        Me.lblXpPerBattle = New System.Windows.Forms.Label()
        Me.nudXpPerBattle = New System.Windows.Forms.NumericUpDown()
        Me.lblSoundsFolder = New System.Windows.Forms.Label()
        Me.txtSoundsFolder = New System.Windows.Forms.TextBox()
        Me.btnBrowseSounds = New System.Windows.Forms.Button()
        Me.dgvSounds = New System.Windows.Forms.DataGridView()
        Me.colSoundName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSoundFile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSoundCost = New System.Windows.Forms.DataGridViewTextBoxColumn()

        ' ── Top panel (status + connect buttons) ──────────────────────────
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Height = 80
        Me.pnlTop.Padding = New System.Windows.Forms.Padding(8)

        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(8, 10)
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)

        Me.btnConnect.Location = New System.Drawing.Point(8, 38)
        Me.btnConnect.Size = New System.Drawing.Size(150, 28)

        Me.btnDisconnect.Location = New System.Drawing.Point(168, 38)
        Me.btnDisconnect.Size = New System.Drawing.Size(100, 28)
        Me.btnDisconnect.Enabled = False

        Me.pnlTop.Controls.AddRange({Me.lblStatus, Me.btnConnect, Me.btnDisconnect})

        ' ── Stats panel ───────────────────────────────────────────────────
        Me.pnlStats.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStats.Height = 100
        Me.pnlStats.Padding = New System.Windows.Forms.Padding(8, 4, 8, 4)

        Me.lblStreamTitle.AutoSize = True
        Me.lblStreamTitle.Location = New System.Drawing.Point(8, 8)
        Me.lblStreamTitle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)

        Me.lblLikesCaption.AutoSize = True
        Me.lblLikesCaption.Location = New System.Drawing.Point(8, 34)
        Me.lblLikesCaption.Text = "Likes:"

        Me.lblLikes.AutoSize = True
        Me.lblLikes.Location = New System.Drawing.Point(80, 30)
        Me.lblLikes.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblLikes.Text = "—"

        Me.lblViewersCaption.AutoSize = True
        Me.lblViewersCaption.Location = New System.Drawing.Point(8, 64)
        Me.lblViewersCaption.Text = "Viewers:"

        Me.lblViewers.AutoSize = True
        Me.lblViewers.Location = New System.Drawing.Point(80, 60)
        Me.lblViewers.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblViewers.Text = "—"

        Me.pnlStats.Controls.AddRange({Me.lblStreamTitle, Me.lblLikesCaption, Me.lblLikes, Me.lblViewersCaption, Me.lblViewers})

        ' ── Settings panel ────────────────────────────────────────────────
        Me.pnlSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSettings.Height = 130
        Me.pnlSettings.Padding = New System.Windows.Forms.Padding(8, 4, 8, 4)

        Me.lblPollInterval.AutoSize = True
        Me.lblPollInterval.Location = New System.Drawing.Point(8, 8)
        Me.lblPollInterval.Text = "Poll interval (s):"

        Me.nudPollInterval.Location = New System.Drawing.Point(130, 6)
        Me.nudPollInterval.Size = New System.Drawing.Size(60, 24)
        Me.nudPollInterval.Minimum = 10
        Me.nudPollInterval.Maximum = 60
        Me.nudPollInterval.Value = 15

        Me.rbModeObs.AutoSize = True
        Me.rbModeObs.Location = New System.Drawing.Point(8, 40)
        Me.rbModeObs.Text = "OBS mode"

        Me.rbModeHtml.AutoSize = True
        Me.rbModeHtml.Location = New System.Drawing.Point(100, 40)
        Me.rbModeHtml.Text = "HTML widget"
        Me.rbModeHtml.Checked = True

        Me.lblWidgetPathCaption.AutoSize = True
        Me.lblWidgetPathCaption.Location = New System.Drawing.Point(8, 72)
        Me.lblWidgetPathCaption.Text = "Widget path:"

        Me.txtWidgetPath.Location = New System.Drawing.Point(8, 92)
        Me.txtWidgetPath.Size = New System.Drawing.Size(340, 24)
        Me.txtWidgetPath.ReadOnly = True

        Me.btnCopyPath.Location = New System.Drawing.Point(356, 90)
        Me.btnCopyPath.Size = New System.Drawing.Size(60, 26)
        Me.btnCopyPath.Text = "Copy"

        Me.pnlSettings.Controls.AddRange({Me.lblPollInterval, Me.nudPollInterval, Me.rbModeObs, Me.rbModeHtml,
                                          Me.lblWidgetPathCaption, Me.txtWidgetPath, Me.btnCopyPath})

        ' ── Chat settings panel (fills remaining space) ────────────────────
        Me.pnlChat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChat.Padding = New System.Windows.Forms.Padding(8, 4, 8, 8)

        Me.lblXpPerBattle.AutoSize = True
        Me.lblXpPerBattle.Location = New System.Drawing.Point(8, 8)
        Me.lblXpPerBattle.Text = "XP per battle:"

        Me.nudXpPerBattle.Location = New System.Drawing.Point(130, 6)
        Me.nudXpPerBattle.Size = New System.Drawing.Size(70, 24)
        Me.nudXpPerBattle.Minimum = 1
        Me.nudXpPerBattle.Maximum = 999
        Me.nudXpPerBattle.Value = 10

        Me.lblSoundsFolder.AutoSize = True
        Me.lblSoundsFolder.Location = New System.Drawing.Point(8, 40)
        Me.lblSoundsFolder.Text = "Sounds folder:"

        Me.txtSoundsFolder.Location = New System.Drawing.Point(8, 60)
        Me.txtSoundsFolder.Size = New System.Drawing.Size(340, 24)
        Me.txtSoundsFolder.ReadOnly = True

        Me.btnBrowseSounds.Location = New System.Drawing.Point(356, 58)
        Me.btnBrowseSounds.Size = New System.Drawing.Size(70, 26)
        Me.btnBrowseSounds.Text = "Browse"

        colSoundName.HeaderText = "Name"
        colSoundName.DataPropertyName = "DisplayName"
        colSoundName.Width = 160
        colSoundName.ReadOnly = False

        colSoundFile.HeaderText = "File"
        colSoundFile.DataPropertyName = "FileName"
        colSoundFile.Width = 180
        colSoundFile.ReadOnly = True

        colSoundCost.HeaderText = "XP Cost"
        colSoundCost.DataPropertyName = "Cost"
        colSoundCost.Width = 70
        colSoundCost.ReadOnly = False

        Me.dgvSounds.Location = New System.Drawing.Point(8, 94)
        Me.dgvSounds.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgvSounds.Size = New System.Drawing.Size(430, 160)
        Me.dgvSounds.AllowUserToAddRows = False
        Me.dgvSounds.AllowUserToDeleteRows = False
        Me.dgvSounds.RowHeadersVisible = False
        Me.dgvSounds.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvSounds.Columns.AddRange({colSoundName, colSoundFile, colSoundCost})

        Me.pnlChat.Controls.AddRange({Me.lblXpPerBattle, Me.nudXpPerBattle, Me.lblSoundsFolder, Me.txtSoundsFolder, Me.btnBrowseSounds, Me.dgvSounds})

        ' ── Assemble (order matters: Fill last) ────────────────────────────
        Me.Controls.Add(Me.pnlChat)
        Me.Controls.Add(Me.pnlSettings)
        Me.Controls.Add(Me.pnlStats)
        Me.Controls.Add(Me.pnlTop)
    End Sub
End Class
End Namespace

Partial Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Private tabMain As System.Windows.Forms.TabControl
    Private tabStatistics As System.Windows.Forms.TabPage
    Private tabOnslaught As System.Windows.Forms.TabPage
    Private tabLadder As System.Windows.Forms.TabPage
    Private tabVersus As System.Windows.Forms.TabPage
    Private tabSettings As System.Windows.Forms.TabPage
    Private tabAbout As System.Windows.Forms.TabPage
    Private tabYouTube As System.Windows.Forms.TabPage

    Private statisticsControl As WotStreamPlus.Controls.StatisticsTrackerControl
    Private onslaughtControl As WotStreamPlus.Controls.OnslaughtTrackerControl
    Private ladderControl As WotStreamPlus.Controls.LadderControl
    Private versusControl As WotStreamPlus.Controls.VersusControl
    Private settingsControl As WotStreamPlus.Controls.SettingsControl
    Private aboutControl As WotStreamPlus.Controls.AboutControl
    Private youTubeControl As WotStreamPlus.Controls.YouTubeControl
    Private notify As System.Windows.Forms.NotifyIcon
    Private trayMenu As System.Windows.Forms.ContextMenuStrip
    Private trayShowItem As System.Windows.Forms.ToolStripMenuItem
    Private trayExitItem As System.Windows.Forms.ToolStripMenuItem

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabStatistics = New System.Windows.Forms.TabPage()
        Me.tabOnslaught = New System.Windows.Forms.TabPage()
        Me.tabLadder = New System.Windows.Forms.TabPage()
        Me.tabVersus = New System.Windows.Forms.TabPage()
        Me.tabSettings = New System.Windows.Forms.TabPage()
        Me.tabAbout = New System.Windows.Forms.TabPage()
        Me.tabYouTube = New System.Windows.Forms.TabPage()
        Me.statisticsControl = New WotStreamPlus.Controls.StatisticsTrackerControl()
        Me.onslaughtControl = New WotStreamPlus.Controls.OnslaughtTrackerControl()
        Me.ladderControl = New WotStreamPlus.Controls.LadderControl()
        Me.versusControl = New WotStreamPlus.Controls.VersusControl()
        Me.settingsControl = New WotStreamPlus.Controls.SettingsControl()
        Me.aboutControl = New WotStreamPlus.Controls.AboutControl()
        Me.youTubeControl = New WotStreamPlus.Controls.YouTubeControl()
        Me.notify = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.trayMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.trayShowItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.trayExitItem = New System.Windows.Forms.ToolStripMenuItem()
        '
        'tabMain
        '
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Controls.Add(Me.tabStatistics)
        Me.tabMain.Controls.Add(Me.tabOnslaught)
        Me.tabMain.Controls.Add(Me.tabLadder)
        Me.tabMain.Controls.Add(Me.tabVersus)
        Me.tabMain.Controls.Add(Me.tabYouTube)
        Me.tabMain.Controls.Add(Me.tabSettings)
        Me.tabMain.Controls.Add(Me.tabAbout)
        '
        'tabStatistics
        '
        Me.tabStatistics.Text = My.Resources.Strings.Tab_Statistics
        '
        'statisticsControl
        '
        Me.statisticsControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabStatistics.Controls.Add(Me.statisticsControl)
        '
        'tabOnslaught
        '
        Me.tabOnslaught.Text = My.Resources.Strings.Tab_Onslaught
        '
        'onslaughtControl
        '
        Me.onslaughtControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabOnslaught.Controls.Add(Me.onslaughtControl)
        '
        'tabLadder
        '
        Me.tabLadder.Text = My.Resources.Strings.Tab_Ladder
        '
        'ladderControl
        '
        Me.ladderControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabLadder.Controls.Add(Me.ladderControl)
        '
        'tabVersus
        '
        Me.tabVersus.Text = My.Resources.Strings.Tab_Versus
        '
        'versusControl
        '
        Me.versusControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabVersus.Controls.Add(Me.versusControl)
        '
        'tabYouTube
        '
        Me.tabYouTube.Text = My.Resources.Strings.Tab_YouTube
        '
        'youTubeControl
        '
        Me.youTubeControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabYouTube.Controls.Add(Me.youTubeControl)
        '
        'tabSettings
        '
        Me.tabSettings.Text = My.Resources.Strings.Tab_Settings
        '
        'settingsControl
        '
        Me.settingsControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSettings.Controls.Add(Me.settingsControl)
        '
        'tabAbout
        '
        Me.tabAbout.Text = My.Resources.Strings.Tab_About
        '
        'aboutControl
        '
        Me.aboutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabAbout.Controls.Add(Me.aboutControl)
        '
        'trayMenu
        '
        Me.trayShowItem.Text = My.Resources.Strings.Tray_Show
        Me.trayExitItem.Text = My.Resources.Strings.Tray_Exit
        Me.trayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.trayShowItem, Me.trayExitItem})
        '
        'notify
        '
        ' Mono's NotifyIcon(IContainer) does not add the icon to the container, so it is added
        ' here; the container disposes it with the form (Dispose above).
        Me.components.Add(Me.notify)
        Me.notify.ContextMenuStrip = Me.trayMenu
        Me.notify.Icon = System.Drawing.SystemIcons.Application
        Me.notify.Text = "WotStreamPlus"
        '
        'MainForm
        '
        Me.Text = "WotStreamPlus"
        Me.ClientSize = New System.Drawing.Size(1200, 720)
        Me.Controls.Add(Me.tabMain)
        AddHandler Me.trayShowItem.Click, AddressOf Me.TrayShowClick
        AddHandler Me.trayExitItem.Click, AddressOf Me.TrayExitClick
        AddHandler Me.Resize, AddressOf Me.MainForm_Resize
    End Sub

End Class

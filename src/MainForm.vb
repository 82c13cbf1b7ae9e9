' Hosts the main window. It wires the settings tab's events, builds one shared ObsService, and
' hands that service and the game install path to each feature tab. It then refreshes the
' server-bound subscription plan and turns its components into visible tabs. A 30-minute UI timer
' watches subscription expiry and escalates from periodic tray reminders to a one-time final
' warning, then to a grace phase that stops the statistics tracker after 60 minutes. Handlers that
' may be called off the UI thread re-post themselves with BeginInvoke before touching controls.
Imports WotStreamPlus.Controls

Partial Friend Class MainForm
    Inherits Form

    Public Sub New()
        InitializeComponent()
        Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)

        AddHandler settingsControl.SettingsApplied, AddressOf OnSettingsApplied
        AddHandler settingsControl.LanguageChanged, AddressOf OnLanguageChanged
        AddHandler settingsControl.ConnectObsRequested, AddressOf OnConnectObsRequested
        AddHandler settingsControl.UpdateWotmodRequested, AddressOf OnUpdateWotmodRequested
        AddHandler settingsControl.UpdateIconsRequested, AddressOf OnUpdateIconsRequested
        AddHandler settingsControl.ExpiryIntervalChanged, AddressOf OnExpiryIntervalChanged
        AddHandler Services.WotService.TokenExpired, AddressOf OnWotTokenExpired
        ' ApplySettingsToServices is Async Sub, so control returns here at its first incomplete
        ' Await; the subscription refresh and timer start finish later on the UI thread.
        ApplySettingsToServices()
    End Sub

    ''' <summary>
    ''' Paths are set here directly as well because, when auto-connect is on,
    ''' ApplySettingsToServices reaches its own SetWotInstallPath calls only after ConnectAsync
    ''' completes, while these take effect immediately.
    ''' </summary>
    Private Sub OnSettingsApplied()
        ApplySettingsToServices()
        onslaughtControl.SetWotInstallPath(My.Settings.WotInstallPath)
        statisticsControl.SetWotInstallPath(My.Settings.WotInstallPath)
        ladderControl.SetWotInstallPath(My.Settings.WotInstallPath)
        versusControl.SetWotInstallPath(My.Settings.WotInstallPath)
    End Sub

    ''' <summary>
    ''' Created once on the first ApplySettingsToServices and afterwards only reconfigured, so
    ''' StatusChanged is subscribed a single time and every tab shares this one instance.
    ''' </summary>
    Private _obs As Services.ObsService


    ''' <summary>
    ''' Compared with Date.Today, so RefreshSubscriptionIfNeededAsync fetches at most once per
    ''' calendar day; login and token renewal also set it after a successful fetch.
    ''' </summary>
    Private _lastSubscriptionDate As Date = Date.MinValue ' tracks last refresh (once per day)

    ''' <summary>
    ''' Only onslaught and statistics receive their plan component directly; ladder, versus and
    ''' YouTube are governed solely through tab visibility.
    ''' </summary>
    Private Sub ApplySubscriptionToControls(plan As Services.SubscriptionPlan)
        onslaughtControl.ApplySubscription(plan.GetComponent("onslaught"))
        statisticsControl.ApplySubscription(plan.GetComponent("statistics"))
        ApplyTabVisibility(plan)
    End Sub

    ''' <summary>
    ''' Rebuilds the tab strip from scratch in a fixed order: enabled features appear as Statistics,
    ''' Onslaught, Ladder, Versus, YouTube, followed by Settings and About, which are never hidden.
    ''' </summary>
    Private Sub ApplyTabVisibility(plan As Services.SubscriptionPlan)
        Dim showStats = plan.GetComponent("statistics").Enabled
        Dim showOnslaught = plan.GetComponent("onslaught").Enabled
        ' Track which tab was active so we can restore it after rebuild
        Dim previousTab As TabPage = tabMain.SelectedTab
        tabMain.SuspendLayout()
        tabMain.TabPages.Clear()
        If showStats Then tabMain.TabPages.Add(tabStatistics)
        If showOnslaught Then tabMain.TabPages.Add(tabOnslaught)
        If plan.GetComponent("ladder").Enabled Then tabMain.TabPages.Add(tabLadder)
        If plan.GetComponent("versus").Enabled Then tabMain.TabPages.Add(tabVersus)
        If plan.GetComponent("youtube").Enabled Then tabMain.TabPages.Add(tabYouTube)
        tabMain.TabPages.Add(tabSettings)
        tabMain.TabPages.Add(tabAbout)
        tabMain.ResumeLayout()
        ' Restore previous tab selection if it still exists, else default to Settings
        If previousTab IsNot Nothing AndAlso tabMain.TabPages.Contains(previousTab) Then
            tabMain.SelectedTab = previousTab
        Else
            ' Example: if Ladder was selected and the new plan disables "ladder", tabLadder is no
            ' longer in TabPages, so Settings is selected.
            tabMain.SelectedTab = tabSettings
        End If
    End Sub

    ''' <summary>
    ''' Used at startup and after login: the status line shows the updater's message only when
    ''' something was deployed, and a null gameVersion keeps the stored version on the label.
    ''' </summary>
    Private Sub RunWotmodUpdate()
        Dim result = Services.WotModUpdater.TryUpdate(My.Settings.WotInstallPath)
        settingsControl.UpdateGameVersionLabel(If(result.gameVersion, My.Settings.WotGameVersion))
        If result.deployed Then settingsControl.SetObsStatus(result.message)
    End Sub

    ''' <summary>
    ''' Manual variant from the settings tab: unlike RunWotmodUpdate it always reports the updater's
    ''' message, deployed or not.
    ''' </summary>
    Private Sub OnUpdateWotmodRequested()
        Dim result = Services.WotModUpdater.TryUpdate(My.Settings.WotInstallPath)
        settingsControl.UpdateGameVersionLabel(If(result.gameVersion, My.Settings.WotGameVersion))
        settingsControl.SetObsStatus(result.message)
    End Sub

    ''' <summary>
    ''' Expiry escalation state, read and written only by OnExpiryCheckTick on the UI thread;
    ''' MinValue means "not yet" for both timestamps, and a tick seeing more than 24 remaining
    ''' resets all four values below.
    ''' </summary>
    Private _expiryCheckTimer As System.Windows.Forms.Timer
    Private _lastExpiryNotificationAt As DateTimeOffset = DateTimeOffset.MinValue
    Private _graceStartedAt As DateTimeOffset = DateTimeOffset.MinValue
    Private _graceWarning10Sent As Boolean = False
    Private _oneHourWarningSent As Boolean = False

    ''' <summary>
    ''' When called off the UI thread, the method re-posts itself with BeginInvoke and returns, so
    ''' SetObsStatus runs only on the UI thread.
    ''' </summary>
    Private Sub OnObsStatusChanged(message As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf OnObsStatusChanged), message)
            Return
        End If
        settingsControl.SetObsStatus(message)
    End Sub

    Private Sub OnLanguageChanged(newLang As String)
        Localization.LocalizationManager.ApplyCulture(Me, newLang)
        ' Update tab texts
        tabStatistics.Text = My.Resources.Strings.Tab_Statistics
        tabOnslaught.Text = My.Resources.Strings.Tab_Onslaught
        tabLadder.Text = My.Resources.Strings.Tab_Ladder
        tabVersus.Text = My.Resources.Strings.Tab_Versus
        tabYouTube.Text = My.Resources.Strings.Tab_YouTube
        tabSettings.Text = My.Resources.Strings.Tab_Settings
        trayShowItem.Text = My.Resources.Strings.Tray_Show
        trayExitItem.Text = My.Resources.Strings.Tray_Exit
        tabAbout.Text = My.Resources.Strings.Tab_About

        ' Update control UIs
        ladderControl.ApplyLocalizedText()
        versusControl.ApplyLocalizedText()
        youTubeControl.ApplyLocalizedText()
    End Sub

    ''' <summary>
    ''' Applies only when the MinimizeToTray setting is on: minimizing hides the window and leaves
    ''' just the tray icon, from which TrayShowClick restores it.
    ''' </summary>
    Private Sub MainForm_Resize(sender As Object, e As EventArgs)
        If My.Settings.MinimizeToTray AndAlso Me.WindowState = FormWindowState.Minimized Then
            notify.Visible = True
            Me.Hide()
            notify.ShowBalloonTip(1000, "WotStreamPlus", My.Resources.Strings.Tray_Minimized, ToolTipIcon.Info)
        End If
    End Sub

    ''' <summary>
    ''' The window was hidden while minimized, so WindowState is reset to Normal before activating;
    ''' otherwise it would reappear minimized.
    ''' </summary>
    Private Sub TrayShowClick(sender As Object, e As EventArgs)
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub

    Private Sub TrayExitClick(sender As Object, e As EventArgs)
        notify.Visible = False
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Called on every settings apply, so any earlier timer is stopped, unhooked and disposed
    ''' first; without this each apply would add another timer firing OnExpiryCheckTick. The first
    ''' tick comes 30 minutes after start, not immediately.
    ''' </summary>
    Private Sub StartExpiryCheckTimer()
        If _expiryCheckTimer IsNot Nothing Then
            _expiryCheckTimer.Stop()
            RemoveHandler _expiryCheckTimer.Tick, AddressOf OnExpiryCheckTick
            _expiryCheckTimer.Dispose()
        End If
        _expiryCheckTimer = New System.Windows.Forms.Timer()
        _expiryCheckTimer.Interval = 30 * 60 * 1000 ' every 30 minutes
        AddHandler _expiryCheckTimer.Tick, AddressOf OnExpiryCheckTick
        _expiryCheckTimer.Start()
    End Sub

    ''' <summary>
    ''' Each tick reads the interval from My.Settings; with the timestamp at MinValue, UtcNow minus
    ''' it exceeds any interval, so the next tick in the reminder band notifies at once.
    ''' </summary>
    Private Sub OnExpiryIntervalChanged(newIntervalHours As Integer)
        ' Reset the last notification so the new interval takes effect immediately
        _lastExpiryNotificationAt = DateTimeOffset.MinValue
    End Sub

    Private Sub ShowExpiryNotification(hoursLeft As Integer)
        Dim message As String = String.Format(My.Resources.Strings.Subscription_ExpiresIn, hoursLeft)
        notify.Visible = True
        notify.ShowBalloonTip(6000, My.Resources.Strings.Subscription_ExpiredTitle, message, ToolTipIcon.Warning)
    End Sub

    ''' <summary>
    ''' Besides the tray balloon, a modal MessageBox appears only when the window is visible and not
    ''' minimized, so a user working from the tray gets no dialog.
    ''' </summary>
    Private Sub ShowOneHourWarning()
        Dim title As String = My.Resources.Strings.Subscription_ExpiredTitle
        Dim msg As String = My.Resources.Strings.Subscription_OneHourWarning
        notify.Visible = True
        notify.ShowBalloonTip(10000, title, msg, ToolTipIcon.Warning)
        If Me.Visible AndAlso Me.WindowState <> FormWindowState.Minimized Then
            MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub ShowExpiredGrace()
        Dim title As String = My.Resources.Strings.Subscription_ExpiredTitle
        Dim msg As String = My.Resources.Strings.Subscription_ExpiredGrace
        notify.Visible = True
        notify.ShowBalloonTip(10000, title, msg, ToolTipIcon.Error)
        If Me.Visible AndAlso Me.WindowState <> FormWindowState.Minimized Then
            MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub ShowGraceWarning(minutesLeft As Integer)
        Dim msg As String = String.Format(My.Resources.Strings.Subscription_GraceWarning, minutesLeft)
        notify.Visible = True
        notify.ShowBalloonTip(8000, My.Resources.Strings.Subscription_ExpiredTitle, msg, ToolTipIcon.Warning)
    End Sub

    ''' <summary>
    ''' Runs at construction and after each settings apply. The order matters: OBS is configured
    ''' before the tabs receive it, WotService gets its token before the mod update and subscription
    ''' refresh, and the expiry timer starts only after the first refresh attempt.
    ''' </summary>
    Private Async Sub ApplySettingsToServices()
        If _obs Is Nothing Then
            _obs = New Services.ObsService()
            _obs.DebugMode = True
            AddHandler _obs.StatusChanged, AddressOf OnObsStatusChanged
        End If
        ' Runs on every call, so a changed host, port or password reaches the existing instance.
        _obs.Configure(My.Settings.ObsHost, My.Settings.ObsPort, My.Settings.ObsPassword)

        ' Distribute OBS service to independent tabs (Statistics, Onslaught, Ladder, Versus, YouTube)
        statisticsControl.SetObsService(_obs)
        onslaughtControl.SetObsService(_obs)
        ladderControl.SetObsService(_obs)
        versusControl.SetObsService(_obs)
        youTubeControl.SetObsService(_obs)

        ' Awaiting here delays everything below, including the install-path hand-off and the
        ' subscription refresh, until the connection attempt completes.
        If My.Settings.ObsAutoConnect Then
            Await _obs.ConnectAsync()
        End If

        ' Pass WoT install path to tabs that read the system log directly
        onslaughtControl.SetWotInstallPath(My.Settings.WotInstallPath)
        statisticsControl.SetWotInstallPath(My.Settings.WotInstallPath)
        ladderControl.SetWotInstallPath(My.Settings.WotInstallPath)
        versusControl.SetWotInstallPath(My.Settings.WotInstallPath)

        ' Configure WotService with the stored auth token (subscription is server-bound)
        Services.WotService.Configure(My.Settings.ServerAuthToken)

        RunWotmodUpdate()

        ' Check subscription and start periodic expiry monitoring
        Await RefreshSubscriptionIfNeededAsync()
        StartExpiryCheckTimer()
    End Sub

    ''' <summary>
    ''' Skips the network call if today's fetch already succeeded; a null plan leaves
    ''' _lastSubscriptionDate unchanged, so the next call tries again.
    ''' </summary>
    Public Async Function RefreshSubscriptionIfNeededAsync() As Task
        If _lastSubscriptionDate = Date.Today Then Return
        Dim plan = Await Services.WotService.RefreshSubscriptionAsync()
        If plan Is Nothing Then Return
        _lastSubscriptionDate = Date.Today
        ApplySubscriptionToControls(plan)
    End Function

    Public Async Function LoginWithWotAsync() As Task
        ' An empty or missing WotRealm falls back to "eu".
        Dim region = If(String.IsNullOrEmpty(My.Settings.WotRealm), "eu", My.Settings.WotRealm)

        Dim authService As New Services.WotAuthService()
        Dim result = Await authService.StartLoginAsync(region, Nothing, 120)

        ' A null result returns before any setting is touched, so the previous token and identity
        ' stay in place.
        If result Is Nothing Then
            settingsControl.SetObsStatus("WoT login cancelled or timed out.")
            Return
        End If

        ' Persist identity info
        My.Settings.WotAccountId = result.AccountId
        My.Settings.WotNickname = result.Nickname
        My.Settings.ServerAuthToken = result.Token
        My.Settings.Save()

        ' Configure WotService with the newly obtained token
        Services.WotService.Configure(result.Token)

        ' Fetch subscription
        Dim plan = Await Services.WotService.RefreshSubscriptionAsync()
        If plan IsNot Nothing Then
            _lastSubscriptionDate = Date.Today
            ApplySubscriptionToControls(plan)
        End If

        settingsControl.SetObsStatus($"Logged in as {result.Nickname} (ID {result.AccountId})")
        RunWotmodUpdate()
    End Function

    Private Async Sub OnUpdateIconsRequested()
        Try
            ' The updater runs on a thread-pool thread so the form stays responsive; after the
            ' Await, execution resumes on the UI thread for the status label and message boxes.
            ' Exceptions from either side land in the Catch and are shown as an error.
            Dim result = Await Task.Run(Function()
                                            Return Services.WotIconUpdater.TryUpdateIcons(My.Settings.WotInstallPath)
                                        End Function)
            settingsControl.SetObsStatus(result.message)
            If result.updated Then
                MessageBox.Show(result.message, My.Resources.Strings.Onslaught_UpdateIcons, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(result.message, My.Resources.Strings.Onslaught_UpdateIcons, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            settingsControl.SetObsStatus("Icon update failed: " & ex.Message)
            MessageBox.Show(ex.Message, My.Resources.Strings.Onslaught_UpdateIcons, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Async Sub OnConnectObsRequested()
        Await _obs.ConnectAsync()
    End Sub

    ''' <summary>
    ''' Re-posts itself to the UI thread when needed, because it shows a modal dialog and edits
    ''' controls.
    ''' </summary>
    Private Async Sub OnWotTokenExpired()
        If InvokeRequired Then
            BeginInvoke(New Action(AddressOf OnWotTokenExpired))
            Return
        End If

        ' Clear saved credentials
        My.Settings.ServerAuthToken = String.Empty
        My.Settings.WotAccountId = 0
        My.Settings.WotNickname = String.Empty
        My.Settings.Save()

        ' Ask the user to log in again to renew their token
        If New LoginForm().ShowDialog(Me) <> DialogResult.OK Then
            ' Any dialog result other than OK exits the whole application instead of continuing
            ' without a token.
            notify.Visible = False
            Application.Exit()
            Return
        End If

        ' Refreshes the plan right away, bypassing the once-per-day check, and marks today as
        ' fetched only on success.
        Dim plan = Await Services.WotService.RefreshSubscriptionAsync()
        If plan IsNot Nothing Then
            _lastSubscriptionDate = Date.Today
            ApplySubscriptionToControls(plan)
        End If
    End Sub

    ''' <summary>
    ''' Each tick fetches the remaining value d and picks one band: above 24 resets all warning
    ''' state, above 1 reminds every intervalHours, above 0 warns once, and zero or below runs the
    ''' grace logic. A null reply skips the tick and leaves state unchanged.
    ''' </summary>
    Private Async Sub OnExpiryCheckTick(sender As Object, e As EventArgs)
        Dim days As Double? = Await Services.WotService.CheckExpiryAsync()
        If days Is Nothing Then Return

        Dim d = days.Value
        ' Settings below 1 fall back to 4; for example, 0 gives 4-hour spacing between reminders.
        Dim intervalHours = If(My.Settings.SubExpiryCheckIntervalHours >= 1, My.Settings.SubExpiryCheckIntervalHours, 4)

        If d > 24 Then
            ' More than a day left: reset notification state
            _lastExpiryNotificationAt = DateTimeOffset.MinValue
            _oneHourWarningSent = False
            _graceStartedAt = DateTimeOffset.MinValue
            _graceWarning10Sent = False
        ElseIf d > 1 Then
            ' Periodic reminders at user-configured interval
            If (DateTimeOffset.UtcNow - _lastExpiryNotificationAt).TotalHours >= intervalHours Then
                ' Rounded up for the message; for example, d = 5.2 gives 6.
                Dim hoursLeft = CInt(Math.Ceiling(d))
                ShowExpiryNotification(hoursLeft)
                _lastExpiryNotificationAt = DateTimeOffset.UtcNow
            End If
        ElseIf d > 0 Then
            ' Last hour warning — show once
            If Not _oneHourWarningSent Then
                _oneHourWarningSent = True
                ShowOneHourWarning()
            End If
        Else
            ' Grace period started
            If _graceStartedAt = DateTimeOffset.MinValue Then
                ' Recorded only once and kept until a tick sees more than 24, so later ticks
                ' measure elapsed minutes from the first expired reading.
                _graceStartedAt = DateTimeOffset.UtcNow
                ShowExpiredGrace()
            End If

            ' 1-hour grace stop logic
            If statisticsControl.IsTrackerRunning Then
                ' The 10-minute warning and the stop both apply only while the statistics tracker
                ' runs; without it, the grace phase shows only the first message.
                Dim elapsedMinutes = (DateTimeOffset.UtcNow - _graceStartedAt).TotalMinutes
                If elapsedMinutes >= 60 Then
                    statisticsControl.GracefulStop(My.Resources.Strings.Subscription_GraceStopped)
                ElseIf elapsedMinutes >= 50 AndAlso Not _graceWarning10Sent Then
                    _graceWarning10Sent = True
                    ' Sent once; for example, 52.4 minutes elapsed gives CInt(7.6) = 8 minutes
                    ' left.
                    ShowGraceWarning(CInt(60 - elapsedMinutes))
                End If
            End If
        End If
    End Sub
End Class

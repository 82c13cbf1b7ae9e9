' Hosts an Onslaught tracker that writes a widget HTML file and can also mirror results to OBS. On
' load it restores the start points and output mode from settings and creates the widget file in
' the writable directory if it is absent. Start saves the mode, builds a TrackerConfig, replaces
' any running tracker, subscribes to its events, and in OBS mode connects and registers a source
' that points at the widget's file URL. Tracker events are marshalled to the UI thread with
' BeginInvoke before they touch controls. Stop unsubscribes, stores the last rating's points as
' the next start value, disposes the tracker and, in OBS mode, disconnects OBS.
Imports System.IO
Imports System.Text
Imports WotStreamPlus.Services

Namespace Controls
Partial Public Class OnslaughtTrackerControl
    ''' <summary>
    ''' An empty value makes BtnStart_Click fall back to My.Settings.WotInstallPath.
    ''' </summary>
    Private _wotInstallPath As String = String.Empty
    ''' <summary>
    ''' Nothing while stopped; only BtnStart_Click creates it and only StopTracker clears it.
    ''' </summary>
    Private _tracker As OnslaughtTracker
    ''' <summary>
    ''' Stays Nothing until Load runs; it is then the tracker output, the copied path and URL, and
    ''' the OBS source target.
    ''' </summary>
    Private _widgetFullPath As String
    Private ReadOnly _syncRoot As New Object()

    Private _obs As ObsService
    ''' <summary>
    ''' Also read in StopTracker; the radio buttons are disabled while running, so it still matches
    ''' the mode used at start.
    ''' </summary>
    Private _outputMode As TrackerOutputMode = TrackerOutputMode.Obs
    Private _componentPlan As New ComponentPlan() With {.Enabled = True}

    Public Sub New()
        InitializeComponent()

        AddHandler btnStart.Click, AddressOf BtnStart_Click
        AddHandler btnStop.Click, AddressOf BtnStop_Click
        AddHandler btnCopyFsPath.Click, AddressOf BtnCopyFsPath_Click
        AddHandler btnCopyFileUrl.Click, AddressOf BtnCopyFileUrl_Click
        AddHandler rbModeObs.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler rbModeHtml.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler btnHelp.Click, AddressOf BtnHelp_Click
        AddHandler Me.Load, AddressOf OnslaughtTrackerControl_Load
    End Sub

    Public Sub SetWotInstallPath(path As String)
        ' Null is normalized to empty so that the fallback check at start sees no path.
        _wotInstallPath = If(path, String.Empty)
    End Sub

    Public Sub SetObsService(obs As ObsService)
        _obs = obs
    End Sub

    Public Sub ApplySubscription(plan As ComponentPlan)
        ' A null plan is replaced by an enabled default rather than stored.
        _componentPlan = If(plan, New ComponentPlan() With {.Enabled = True})
    End Sub

    ' ── Lifecycle ─────────────────────────────────────────────────────────────

    Private Sub OnslaughtTrackerControl_Load(sender As Object, e As EventArgs)
        numStartPoints.Value = My.Settings.StartPoints

        _widgetFullPath = Path.Combine(AppPaths.WritableDir, "onslaught-widget.html")
        txtWidgetPath.Text = _widgetFullPath

        ' The widget is seeded from the template only when missing, so an existing file is left
        ' untouched.
        If Not File.Exists(_widgetFullPath) Then
            OnslaughtTracker.WriteInitialWidget(
                Path.Combine(AppPaths.InstallDir, "templates", "onslaught-template.html"),
                _widgetFullPath)
        End If

        ' Runs after the seeding attempt, so a tint shows the file is still absent.
        UpdatePathVisualState()

        ' The mode is persisted as an integer; setting Checked raises OnOutputModeChanged, and the
        ' field is then assigned again so it holds the stored value.
        Dim savedMode = CType(My.Settings.OnslaughtOutputMode, TrackerOutputMode)
        rbModeObs.Checked = (savedMode = TrackerOutputMode.Obs)
        rbModeHtml.Checked = (savedMode = TrackerOutputMode.HtmlWidget)
        _outputMode = savedMode
    End Sub

    Private Sub OnOutputModeChanged(sender As Object, e As EventArgs)
        ' Both buttons raise this on a switch, once unchecking and once checking; both calls give
        ' the same result because it reads only rbModeObs.
        _outputMode = If(rbModeObs.Checked, TrackerOutputMode.Obs, TrackerOutputMode.HtmlWidget)
    End Sub

    Private Sub BtnStop_Click(sender As Object, e As EventArgs)
        StopTracker()
    End Sub

    ''' <summary>
    ''' With no tracker it still resets the buttons and status and may disconnect OBS, so repeated
    ''' calls are harmless.
    ''' </summary>
    Friend Sub StopTracker()
        If _tracker IsNot Nothing Then
            ' Handlers are detached before Dispose so events raised during teardown do not reach
            ' this control.
            RemoveHandler _tracker.LogMessage, AddressOf OnTrackerLog
            RemoveHandler _tracker.StatusChanged, AddressOf OnTrackerStatus
            RemoveHandler _tracker.TrackerError, AddressOf OnTrackerError
            RemoveHandler _tracker.BattleProcessed, AddressOf OnBattleProcessed
            ' The rating is read before Dispose while the tracker is still usable.
            SaveLastRating(_tracker.GetLastRating())
            _tracker.Dispose()
            _tracker = Nothing
            AppendLog("Tracker stopped.")
        End If

        SetRunningState(False)
        UpdateStatus(My.Resources.Strings.Onslaught_StatusIdle)

        If _outputMode = TrackerOutputMode.Obs AndAlso _obs IsNot Nothing AndAlso
           _obs.IsConnected Then
            _obs.Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' With no rating the stored start points stay as they were, but settings are still saved.
    ''' </summary>
    Private Sub SaveLastRating(lastRating As OnslaughtRating)
        If lastRating IsNot Nothing Then
            My.Settings.StartPoints = lastRating.Points
        End If
        My.Settings.Save()
    End Sub

    Private Function BuildConfig(wotPath As String) As TrackerConfig
        ' For OBS mode the template is InstallDir\templates\onslaught-template-obs.html, otherwise
        ' onslaught-template.html; both modes write to the same widget file.
        Return New TrackerConfig() With {
            .WotInstallPath = wotPath,
            .StartPoints = CInt(numStartPoints.Value),
            .Template = Path.Combine(AppPaths.InstallDir,
                If(_outputMode = TrackerOutputMode.Obs, "templates\onslaught-template-obs.html", "templates\onslaught-template.html")),
            .Output = _widgetFullPath
            }
    End Function

    ''' <summary>
    ''' No UI marshalling here, since only _obs is used; the push is not awaited, so its failures do
    ''' not surface in this method.
    ''' </summary>
    Private Sub OnBattleProcessed(rating As OnslaughtRating,
            history As IReadOnlyList(Of OnslaughtHistoryItem),
            boost As Integer, qualActive As Boolean)

        If _outputMode = TrackerOutputMode.Obs AndAlso
           _obs IsNot Nothing AndAlso
           _obs.IsConnected Then

            Dim dto As ObsOnslaughtDto = ObsOnslaughtDto.FromOnslaughtState(
                    rating, history, boost, qualActive)
            _obs.PushOnslaughtAsync(dto)
        End If
    End Sub


    ''' <summary>
    ''' Locks the start-time inputs while running so the mode and start points cannot drift from the
    ''' active config.
    ''' </summary>
    Private Sub SetRunningState(isRunning As Boolean)
        btnStart.Enabled = Not isRunning
        btnStop.Enabled = isRunning
        numStartPoints.Enabled = Not isRunning
        rbModeObs.Enabled = Not isRunning
        rbModeHtml.Enabled = Not isRunning
    End Sub

    ' ── File URL helpers ──────────────────────────────────────────────────────

    Private Sub BtnCopyFsPath_Click(sender As Object, e As EventArgs)
        Try
            Clipboard.SetText(_widgetFullPath)
            MessageBox.Show("Path copied to clipboard.", "Copied", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Could not copy path: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnCopyFileUrl_Click(sender As Object, e As EventArgs)
        Try
            Dim url = New Uri(_widgetFullPath)
            Clipboard.SetText(url.AbsoluteUri)
            MessageBox.Show("URL copied to clipboard.", "Copied", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Could not copy URL: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub UpdatePathVisualState()
        txtWidgetPath.BackColor = If(File.Exists(_widgetFullPath), SystemColors.Window, Drawing.Color.MistyRose)
    End Sub

    ' ── Tracker event handlers ────────────────────────────────────────────────

    Private Sub OnTrackerLog(message As String)
        If Me.InvokeRequired Then
            ' BeginInvoke queues the call without blocking the tracker's thread.
            Me.BeginInvoke(New Action(Of String)(AddressOf AppendLog), message)
        Else
            AppendLog(message)
        End If
    End Sub

    Private Sub OnTrackerStatus(status As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String)(AddressOf UpdateStatus), status)
        Else
            UpdateStatus(status)
        End If
    End Sub

    Private Sub OnTrackerError(message As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String)(AddressOf AppendLog), "ERROR: " & message)
        Else
            AppendLog("ERROR: " & message)
        End If
    End Sub

    Private Sub AppendLog(message As String)
        ' Null messages are dropped silently.
        If message Is Nothing Then Return

        SyncLock _syncRoot
            ' The "u" pattern is applied to local time as is, so the trailing Z does not mean UTC
            ' here.
            Dim logLine = $"[{DateTime.Now.ToString("u")}] {message}"
            ' The separator goes only between entries, so the log never ends with a blank line.
            If txtLog.TextLength > 0 Then txtLog.AppendText(Environment.NewLine)
            txtLog.AppendText(logLine)
            ' Moving the caret to the end before scrolling keeps the newest entry visible.
            txtLog.SelectionStart = txtLog.TextLength
            txtLog.ScrollToCaret()
        End SyncLock
    End Sub

    Private Sub UpdateStatus(status As String)
        lblStatus.Text = "Status: " & status
    End Sub

    ' ── Help dialog ───────────────────────────────────────────────────────────

    Private Sub BtnHelp_Click(sender As Object, e As EventArgs)
        ShowHelpDialog()
    End Sub

    Private Sub ShowHelpDialog()
        Dim sb = New StringBuilder()
        ' Sections come from resources, each header framed by rule characters and followed by a
        ' blank line.
        sb.AppendLine(My.Resources.Strings.Help_Onslaught_Overview)
        sb.AppendLine()
        sb.AppendLine("── " & My.Resources.Strings.Help_Onslaught_Settings_Header & " ──")
        sb.AppendLine(My.Resources.Strings.Help_Onslaught_Settings_Body)
        sb.AppendLine()
        sb.AppendLine("── " & My.Resources.Strings.Help_Onslaught_Widget_Header & " ──")
        sb.AppendLine(My.Resources.Strings.Help_Onslaught_Widget_Body)
        sb.AppendLine()
        sb.AppendLine("── " & My.Resources.Strings.Help_Onslaught_Logger_Header & " ──")
        sb.AppendLine(My.Resources.Strings.Help_Onslaught_Logger_Body)

        ' Using disposes the dialog and its text box once the modal call returns.
        Using dlg As New Form()
            dlg.Text = My.Resources.Strings.Help_Onslaught_Title
            dlg.Size = New Drawing.Size(620, 540)
            dlg.MinimumSize = New Drawing.Size(400, 300)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.ShowInTaskbar = False

            Dim txt As New TextBox()
            txt.Multiline = True
            txt.ReadOnly = True
            txt.ScrollBars = ScrollBars.Vertical
            txt.Dock = DockStyle.Fill
            txt.Font = New Drawing.Font("Segoe UI", 9.5F)
            txt.BackColor = SystemColors.Window
            txt.Text = sb.ToString()

            dlg.Controls.Add(txt)
            dlg.ShowDialog(Me)
        End Using
    End Sub

    ' ── Start ─────────────────────────────────────────────────────────────────

    Private Async Sub BtnStart_Click(sender As Object, e As EventArgs)
        Try
            ' An explicitly set path wins over the saved setting.
            Dim wotPath = If(String.IsNullOrEmpty(_wotInstallPath),
                             My.Settings.WotInstallPath,
                             _wotInstallPath)

            If Not Directory.Exists(wotPath) Then
                Throw New DirectoryNotFoundException("WoT directory not found: " & wotPath)
            End If

            ' The mode is saved before the tracker starts, so it persists even if a later step
            ' fails.
            My.Settings.OnslaughtOutputMode = CInt(_outputMode)
            My.Settings.Save()

            ' Built before StopTracker, so the config uses the spinner value on screen rather than
            ' the points StopTracker saves.
            Dim config = BuildConfig(wotPath)

            ' Guarantees at most one tracker; in OBS mode this may also drop a live OBS
            ' connection, which is reopened below.
            StopTracker()
            _tracker = New OnslaughtTracker(config)
            AddHandler _tracker.LogMessage, AddressOf OnTrackerLog
            AddHandler _tracker.StatusChanged, AddressOf OnTrackerStatus
            AddHandler _tracker.TrackerError, AddressOf OnTrackerError
            AddHandler _tracker.BattleProcessed, AddressOf OnBattleProcessed

            _tracker.Start()
            ' Initial state is pushed only after Start, so the widget reflects the configured
            ' starting points at once.
            _tracker.PushInitialState()

            AppendLog("Tracker started.")
            SetRunningState(True)

            ' OBS connect only for OBS output mode
            If _outputMode = TrackerOutputMode.Obs Then
                If _obs Is Nothing Then
                    AppendLog("OBS service unavailable.")
                    Return
                End If

                ' Without a host the tracker keeps running and writing the widget; only OBS is
                ' skipped.
                If String.IsNullOrEmpty(My.Settings.ObsHost) Then
                    AppendLog("Warning: OBS host not configured in Settings.")
                    Return
                End If

                If Not _obs.IsConnected Then
                    Await _obs.ConnectAsync()
                End If

                ' The connected state is checked again rather than assumed after ConnectAsync.
                If _obs.IsConnected Then
                    ' OBS is given the same file URL that the copy button produces.
                    Await _obs.EnsureOnslaughtSourceAsync(New Uri(_widgetFullPath).AbsoluteUri)
                End If
            End If

        Catch ex As Exception
            ' Failures after _tracker.Start, such as OBS errors, leave the tracker running with
            ' its buttons already in the running state.
            MessageBox.Show(ex.Message, "Unable to start tracker", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace

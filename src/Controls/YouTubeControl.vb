' A WinForms control that signs in to YouTube, finds the channel's live video, and polls its
' likes, viewer count and chat. Load restores saved settings and tries a silent sign-in; either
' that or the Connect button leads to OnConnectedAsync, which starts the live and chat pollers
' and, in OBS mode, registers the widget as a browser source. Service callbacks update shared
' fields, then marshal label updates to the UI thread, where each count change rewrites the HTML
' widget file. Chat messages go to the ledger and command processor, whose sound requests fill a
' small queue that a one-second timer drains through OBS, at most one sound every five seconds.
Imports System.Windows.Forms
Imports WotStreamPlus.Services

Namespace Controls
Public Partial Class YouTubeControl
    Inherits UserControl

    ' ── Services ─────────────────────────────────────────────────────────────
    Private _auth As New YouTubeAuthService()
    Private _live As New YouTubeLiveService()
    Private _chat As New YouTubeChatService()
    Private _ledger As New ChatXpLedger()
    Private _sounds As New SoundLibrary()
    ''' <summary>
    ''' Created in the constructor with the same SoundLibrary instance that the folder browser loads
    ''' and the grid edits.
    ''' </summary>
    Private _processor As ChatCommandProcessor
    ''' <summary>
    ''' Stays Nothing until SetObsService is called; each use checks for Nothing, so OBS source
    ''' registration and sound playback are skipped without it.
    ''' </summary>
    Private _obs As ObsService

    ''' <summary>
    ''' Overwritten on Load from the saved setting and on every radio change; only Obs mode triggers
    ''' source registration when connecting.
    ''' </summary>
    Private _outputMode As TrackerOutputMode = TrackerOutputMode.HtmlWidget
    ''' <summary>
    ''' Assigned on Load and shared by WriteWidget, the copy button and OBS registration.
    ''' </summary>
    Private _widgetFullPath As String
    ''' <summary>
    ''' Replaced on each Connect click, with the previous source disposed first; its two-minute
    ''' timeout bounds how long ConnectAsync may wait.
    ''' </summary>
    Private _connectCts As Threading.CancellationTokenSource

    ' ── State ────────────────────────────────────────────────────────────────
    Private _likes As Long = 0
    ''' <summary>
    ''' The last values from the live service, kept so WriteWidget can write both counts when either
    ''' one changes.
    ''' </summary>
    Private _viewers As Long = 0
    Private _liveChatId As String = Nothing
    ''' <summary>
    ''' Makes the missing-sound status appear at most once in the control's lifetime, since nothing
    ''' resets it.
    ''' </summary>
    Private _soundsMissingWarningShown As Boolean = False

    ' Sound queue and async timer
    Private ReadOnly _soundQueue As New Queue(Of String)()
    ''' <summary>
    ''' MinValue makes the first queued sound eligible on the first tick.
    ''' </summary>
    Private _lastSoundAt As DateTime = DateTime.MinValue
    Private _soundTimer As System.Windows.Forms.Timer

    ' ─────────────────────────────────────────────────────────────────────────

    Public Sub New()
        InitializeComponent()

        _processor = New ChatCommandProcessor(_sounds)

        ' Wire control events
        AddHandler btnConnect.Click, AddressOf BtnConnect_Click
        AddHandler btnDisconnect.Click, AddressOf BtnDisconnect_Click
        AddHandler btnCopyPath.Click, AddressOf BtnCopyPath_Click
        AddHandler btnBrowseSounds.Click, AddressOf BtnBrowseSounds_Click
        AddHandler nudPollInterval.ValueChanged, AddressOf OnPollIntervalChanged
        AddHandler nudXpPerBattle.ValueChanged, AddressOf OnXpPerBattleChanged
        AddHandler rbModeObs.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler rbModeHtml.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler dgvSounds.CellValueChanged, AddressOf OnSoundGridCellChanged

        AddHandler Me.Load, AddressOf YouTubeControl_Load

        ' ── Wire service events (all fire on background thread) ───────────
        AddHandler _live.LikesUpdated, AddressOf OnLikesUpdated
        AddHandler _live.ViewersUpdated, AddressOf OnViewersUpdated
        AddHandler _live.StreamEnded, AddressOf OnStreamEnded
        AddHandler _live.QuotaExceeded, AddressOf OnQuotaExceeded
        AddHandler _live.ErrorOccurred, AddressOf OnLiveError

        AddHandler _chat.MessageReceived, AddressOf OnChatMessage
        AddHandler _chat.QuotaExceeded, AddressOf OnQuotaExceeded
        AddHandler _chat.ErrorOccurred, AddressOf OnLiveError

        AddHandler _processor.SoundRequested, AddressOf OnSoundRequested
        AddHandler _processor.ChatReplyRequested, AddressOf OnChatReplyRequested

        ' Sound playback timer (ticks every 1 second)
        _soundTimer = New System.Windows.Forms.Timer()
        _soundTimer.Interval = 1000
        AddHandler _soundTimer.Tick, AddressOf SoundTimer_Tick
        _soundTimer.Start()
    End Sub

    ''' <summary>
    ''' Must be called before connecting for OBS registration to happen; calling it later still
    ''' enables sound playback on later ticks.
    ''' </summary>
    Public Sub SetObsService(obs As ObsService)
        _obs = obs
    End Sub

    ''' <summary>
    ''' Public so the host can run it again; caption labels get a trailing colon appended to the
    ''' resource text.
    ''' </summary>
    Public Sub ApplyLocalizedText()
        btnConnect.Text = My.Resources.Strings.YouTube_Connect
        btnDisconnect.Text = My.Resources.Strings.YouTube_Disconnect
        lblLikesCaption.Text = My.Resources.Strings.YouTube_Likes & ":"
        lblViewersCaption.Text = My.Resources.Strings.YouTube_Viewers & ":"
        lblPollInterval.Text = My.Resources.Strings.YouTube_PollInterval & ":"
        lblXpPerBattle.Text = My.Resources.Strings.YouTube_XpPerBattle & ":"
        lblSoundsFolder.Text = My.Resources.Strings.YouTube_SoundsFolder & ":"
        btnBrowseSounds.Text = My.Resources.Strings.YouTube_Browse
        colSoundName.HeaderText = My.Resources.Strings.YouTube_SoundName
        colSoundFile.HeaderText = My.Resources.Strings.YouTube_SoundFile
        colSoundCost.HeaderText = My.Resources.Strings.YouTube_SoundCost
    End Sub

    ' ── Load ─────────────────────────────────────────────────────────────────

    Private Async Sub YouTubeControl_Load(sender As Object, e As EventArgs)
        ' Compute widget path
        _widgetFullPath = System.IO.Path.Combine(AppPaths.WritableDir, "youtube-widget.html")
        txtWidgetPath.Text = _widgetFullPath

        ' Restore settings
        nudPollInterval.Value = Math.Max(nudPollInterval.Minimum, Math.Min(nudPollInterval.Maximum,
                                         My.Settings.YouTubePollInterval))
        nudXpPerBattle.Value = Math.Max(nudXpPerBattle.Minimum, Math.Min(nudXpPerBattle.Maximum,
                                         My.Settings.ChatXpPerBattle))

        ' Checking the radios raises OnOutputModeChanged, which also saves the setting; the field
        ' is then set directly from the cast value. A value matching neither member leaves both
        ' radios unchecked.
        Dim mode = CType(My.Settings.YouTubeOutputMode, TrackerOutputMode)
        rbModeObs.Checked = (mode = TrackerOutputMode.Obs)
        rbModeHtml.Checked = (mode = TrackerOutputMode.HtmlWidget)
        _outputMode = mode

        ' Load sounds folder
        If Not String.IsNullOrEmpty(My.Settings.SoundsFolderPath) Then
            txtSoundsFolder.Text = My.Settings.SoundsFolderPath
            _sounds.LoadFolder(My.Settings.SoundsFolderPath)
            RefreshSoundGrid()
        End If

        ApplyLocalizedText()
        SetStatus(My.Resources.Strings.YouTube_NotConnected)

        ' Try silent OAuth restore
        If Await _auth.TryRestoreAsync() Then
            Await OnConnectedAsync()
        End If
    End Sub

    ' ── Connect / Disconnect ─────────────────────────────────────────────────

    Private Async Sub BtnConnect_Click(sender As Object, e As EventArgs)
        If String.IsNullOrEmpty(My.Settings.YouTubeClientId) Then
            MessageBox.Show(
                "YouTube Client ID is not configured. Set YouTubeClientId in application settings.",
                "WotStreamPlus",
                MessageBoxButtons.OK,
                MessageBoxIcon.Warning)
            Return
        End If

        SetStatus(My.Resources.Strings.YouTube_Connecting)
        btnConnect.Enabled = False

        ' The null-conditional handles the first click, when no source exists yet.
        _connectCts?.Dispose()
        _connectCts = New Threading.CancellationTokenSource(TimeSpan.FromMinutes(2))
        Dim success = Await _auth.ConnectAsync(_connectCts.Token)
        ' On failure or timeout, the button is re-enabled; on success, OnConnectedAsync keeps
        ' Connect disabled.
        If success Then
            Await OnConnectedAsync()
        Else
            SetStatus(My.Resources.Strings.YouTube_NotConnected)
            btnConnect.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Polling stops and the ledger is disabled before the auth disconnect, then the UI is reset.
    ''' _likes and _viewers keep their old values, so the next widget write uses them until new
    ''' counts arrive.
    ''' </summary>
    Private Async Sub BtnDisconnect_Click(sender As Object, e As EventArgs)
        _live.StopPolling()
        _chat.StopPolling()
        _ledger.Disable()
        Await _auth.DisconnectAsync()
        SetConnectedState(False)
        lblStreamTitle.Text = String.Empty
        lblLikes.Text = "—"
        lblViewers.Text = "—"
        _liveChatId = Nothing
        SetStatus(My.Resources.Strings.YouTube_NotConnected)
    End Sub

    ''' <summary>
    ''' Shared by silent restore and the Connect button. The control is marked connected before the
    ''' live lookup, so when no stream is found, Disconnect stays available.
    ''' </summary>
    Private Async Function OnConnectedAsync() As Task
        SetStatus(My.Resources.Strings.YouTube_Connected)
        SetConnectedState(True)

        Dim info = Await _live.FindLiveVideoAsync(_auth.GetCredential())
        If info Is Nothing Then
            lblStreamTitle.Text = My.Resources.Strings.YouTube_NoStream
            Return
        End If

        _liveChatId = info.LiveChatId
        lblStreamTitle.Text = info.VideoId

        ' The poll interval is read only here; later spinner changes are saved to settings but do
        ' not reach a running poller.
        _live.StartPolling(info.VideoId, _auth.GetCredential(), Convert.ToInt32(nudPollInterval.Value))

        ' Chat polling and the XP ledger start only when the video reports a live chat id.
        If info.LiveChatId IsNot Nothing Then
            _chat.StartPolling(info.LiveChatId, _auth.GetCredential())
            _ledger.Enable()
        End If

        ' Register browser source in OBS (OBS mode)
        If _outputMode = TrackerOutputMode.Obs AndAlso _obs IsNot Nothing Then
            Await _obs.EnsureYouTubeSourceAsync(New Uri(_widgetFullPath).AbsoluteUri)
        End If
    End Function

    Private Sub SetConnectedState(connected As Boolean)
        btnConnect.Enabled = Not connected
        btnDisconnect.Enabled = connected
    End Sub

    ' ── Service event handlers (background thread → marshal with BeginInvoke) ─

    Private Sub OnLikesUpdated(count As Long)
        ' The field is written on the calling thread. BeginInvoke then posts the label update
        ' without blocking the poller.
        _likes = count
        If InvokeRequired Then
            BeginInvoke(New Action(Sub() UpdateLikesLabel(count)))
        Else
            UpdateLikesLabel(count)
        End If
    End Sub

    Private Sub OnViewersUpdated(count As Long)
        _viewers = count
        If InvokeRequired Then
            BeginInvoke(New Action(Sub() UpdateViewersLabel(count)))
        Else
            UpdateViewersLabel(count)
        End If
    End Sub

    ''' <summary>
    ''' Stops only chat and the ledger; the live poller, _liveChatId and the connected buttons are
    ''' left as they are.
    ''' </summary>
    Private Sub OnStreamEnded()
        If InvokeRequired Then
            BeginInvoke(New Action(Sub()
                lblStreamTitle.Text = My.Resources.Strings.YouTube_NoStream
                lblLikes.Text = "—"
                lblViewers.Text = "—"
                _chat.StopPolling()
                _ledger.Disable()
            End Sub))
        Else
            lblStreamTitle.Text = My.Resources.Strings.YouTube_NoStream
            lblLikes.Text = "—"
            lblViewers.Text = "—"
            _chat.StopPolling()
            _ledger.Disable()
        End If
    End Sub

    Private Sub OnQuotaExceeded()
        If InvokeRequired Then
            BeginInvoke(New Action(Sub() SetStatus(My.Resources.Strings.YouTube_QuotaExceeded)))
        Else
            SetStatus(My.Resources.Strings.YouTube_QuotaExceeded)
        End If
    End Sub

    Private Sub OnLiveError(message As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Sub() SetStatus($"Error: {message}")))
        Else
            SetStatus($"Error: {message}")
        End If
    End Sub

    ''' <summary>
    ''' Runs without marshalling; any UI effects come back through the processor's SoundRequested
    ''' and ChatReplyRequested events.
    ''' </summary>
    Private Sub OnChatMessage(channelId As String, displayName As String, text As String)
        _ledger.RecordActivity(channelId)
        _processor.ProcessMessage(channelId, displayName, text)
    End Sub

    Private Sub OnSoundRequested(filePath As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Sub() EnqueueSound(filePath)))
        Else
            EnqueueSound(filePath)
        End If
    End Sub

    ''' <summary>
    ''' Caps the backlog at three pending sounds, and extra requests are dropped, so a fourth
    ''' request while three wait is lost. This runs on the UI thread, like the timer's dequeue, so
    ''' the Queue is never touched from two threads.
    ''' </summary>
    Private Sub EnqueueSound(filePath As String)
        If _soundQueue.Count < 3 Then
            _soundQueue.Enqueue(filePath)
        End If
    End Sub

    Private Sub UpdateLikesLabel(count As Long)
        ' N0 adds group separators for the current culture, so 12345 shows as 12,345 in en-US.
        lblLikes.Text = count.ToString("N0")
        WriteWidget()
    End Sub

    Private Sub UpdateViewersLabel(count As Long)
        lblViewers.Text = count.ToString("N0")
        WriteWidget()
    End Sub

    Private Sub WriteWidget()
        ' Any write failure, such as a locked file, is swallowed, and the widget keeps its
        ' previous content.
        Try
            YouTubeHtmlWriter.Write(_likes, _viewers, _widgetFullPath)
        Catch
        End Try
    End Sub

    ' ── Sound library handlers ────────────────────────────────────────────────

    Private Sub BtnBrowseSounds_Click(sender As Object, e As EventArgs)
        Using dlg As New FolderBrowserDialog()
            dlg.Description = My.Resources.Strings.YouTube_SoundsFolder
            If Not String.IsNullOrEmpty(My.Settings.SoundsFolderPath) Then
                dlg.SelectedPath = My.Settings.SoundsFolderPath
            End If
            If dlg.ShowDialog() = DialogResult.OK Then
                ' The path is saved before loading, so it persists even if the folder holds no
                ' sounds.
                My.Settings.SoundsFolderPath = dlg.SelectedPath
                My.Settings.Save()
                txtSoundsFolder.Text = dlg.SelectedPath
                _sounds.LoadFolder(dlg.SelectedPath)
                RefreshSoundGrid()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Rows are added in Entries order, so row i maps to Entries(i); the cell-change handler relies
    ''' on this.
    ''' </summary>
    Private Sub RefreshSoundGrid()
        dgvSounds.Rows.Clear()
        For Each entry In _sounds.Entries
            dgvSounds.Rows.Add(entry.DisplayName, entry.FileName, entry.Cost)
        Next
    End Sub

    Private Sub OnSoundGridCellChanged(sender As Object, e As DataGridViewCellEventArgs)
        ' Rows beyond Entries, such as a new-row placeholder, are ignored.
        If e.RowIndex >= 0 AndAlso e.RowIndex < _sounds.Entries.Count Then
            Dim entry = _sounds.Entries(e.RowIndex)
            Dim cell = dgvSounds.Rows(e.RowIndex).Cells(e.ColumnIndex)
            ' Column 0 holds the name and column 2 the cost; edits to column 1 are not written
            ' back, but SaveConfig still runs.
            If e.ColumnIndex = 0 Then ' DisplayName
                ' If keeps the old name when the cell is cleared to Nothing, while an empty string
                ' is still accepted.
                entry.DisplayName = If(CStr(cell.Value), entry.DisplayName)
            ElseIf e.ColumnIndex = 2 Then ' Cost
                Dim newCost As Integer
                ' Non-numeric or sub-1 costs leave the model unchanged; typing 0 or abc keeps the
                ' old Cost even though the cell shows the typed text.
                If Integer.TryParse(CStr(cell.Value), newCost) AndAlso newCost >= 1 Then
                    entry.Cost = newCost
                End If
            End If
            _sounds.SaveConfig()
        End If
    End Sub

    ' ── Settings changed handlers ─────────────────────────────────────────────

    Private Sub OnPollIntervalChanged(sender As Object, e As EventArgs)
        ' Saved on every change, including the clamped assignment made during Load.
        My.Settings.YouTubePollInterval = Convert.ToInt32(nudPollInterval.Value)
        My.Settings.Save()
    End Sub

    Private Sub OnXpPerBattleChanged(sender As Object, e As EventArgs)
        My.Settings.ChatXpPerBattle = Convert.ToInt32(nudXpPerBattle.Value)
        My.Settings.Save()
    End Sub

    Private Sub OnOutputModeChanged(sender As Object, e As EventArgs)
        ' Both radios route here, so one switch fires twice (one unchecks, one checks); each pass
        ' reads rbModeObs and saves the same result.
        _outputMode = If(rbModeObs.Checked, TrackerOutputMode.Obs, TrackerOutputMode.HtmlWidget)
        My.Settings.YouTubeOutputMode = CInt(_outputMode)
        My.Settings.Save()
    End Sub

    Private Sub BtnCopyPath_Click(sender As Object, e As EventArgs)
        Clipboard.SetText(_widgetFullPath)
    End Sub

    ' ── UI helpers ────────────────────────────────────────────────────────────

    Private Sub SetStatus(text As String)
        lblStatus.Text = text
    End Sub

    ' ── Reply handler (async fire-and-forget) ─────────────────────────────────

    Private Async Sub OnChatReplyRequested(text As String)
        ' As an Async Sub, the processor's raise does not wait for the post, and an exception from
        ' PostReplyAsync surfaces on the UI context instead of to the caller.
        Await _chat.PostReplyAsync(text)
    End Sub

    ' ── Sound playback timer ──────────────────────────────────────────────────

    Private Async Sub SoundTimer_Tick(sender As Object, e As EventArgs)
        ' Throttles playback to one sound per five seconds, checked every one-second tick; two
        ' sounds queued together play at the first tick and about five to six seconds later.
        If _soundQueue.Count > 0 AndAlso (DateTime.Now - _lastSoundAt).TotalSeconds >= 5 Then
            Dim soundPath = _soundQueue.Dequeue()
            ' The timestamp is taken before awaiting playback, so the gap counts from when a sound
            ' starts, and a sound is consumed even when no ObsService is set.
            _lastSoundAt = DateTime.Now

            If _obs IsNot Nothing Then
                Dim played = Await _obs.PlaySoundAsync(soundPath)
                ' A False result from OBS shows the warning once; later failures stay silent.
                If Not played AndAlso Not _soundsMissingWarningShown Then
                    _soundsMissingWarningShown = True
                    SetStatus(My.Resources.Strings.YouTube_SoundsMissingWarning)
                End If
            End If
        End If
    End Sub

End Class
End Namespace

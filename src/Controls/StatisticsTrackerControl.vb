' A user control that sets up, starts, pauses and stops a battle statistics tracker and shows its
' live results. On Load, saved settings fill the controls and a zeroed display is shown; Start
' saves the settings, builds a config and creates one tracker, whose log, status, error and stats
' events are moved onto the UI thread. Each stats update refreshes the per-field labels, the
' battle list and the output. That output is written to an HTML file in every case, and is also
' pushed to OBS in OBS mode when the service is connected. A grid of reorderable rows, rebuilt
' from _fieldOrder, sets which fields are output and in what order.
Imports System.Drawing
Imports System.Text
Imports WotStreamPlus.Services

Namespace Controls
''' <summary>Hosts the battle stats tracker UI, backed by BattleStatsTracker.</summary>
Partial Public Class StatisticsTrackerControl
    Inherits UserControl

    ''' <summary>
    ''' Raised by UpdateStatsDisplay on every display refresh, including the zeroed refresh on Load,
    ''' before the battle list is rebuilt.
    ''' </summary>
    Public Event SessionStatsUpdated(stats As BattleSessionStats)

    ''' <summary>
    ''' Set by the host. When empty, BtnStart_Click falls back to the saved install path.
    ''' </summary>
    Private _wotInstallPath As String = String.Empty
    ''' <summary>
    ''' Nothing means no tracker. IsTrackerRunning, StopTracker and the button handlers all test
    ''' this field.
    ''' </summary>
    Private _tracker As BattleStatsTracker
    Private ReadOnly _syncRoot As New Object()
    ''' <summary>
    ''' Battle count from the last displayed stats, so it is 0 until the first update. It only
    ''' controls whether the delete controls are enabled.
    ''' </summary>
    Private _battleCount As Integer = 0
    Private _obs As ObsService
    Private _outputMode As TrackerOutputMode = TrackerOutputMode.Obs
    ''' <summary>
    ''' True only while an existing tracker has been paused by unchecking Enabled. StopTracker
    ''' clears it.
    ''' </summary>
    Private _trackerPaused As Boolean = False
    ''' <summary>
    ''' One widget file, overwritten on every output push and again at start.
    ''' </summary>
    Private ReadOnly _htmlFilePath As String = IO.Path.Combine(AppPaths.WritableDir, "wot_stats_widget.html")
    ''' <summary>
    ''' Display and output order of field keys, persisted as a comma-joined string.
    ''' </summary>
    Private _fieldOrder As New List(Of String)
    ''' <summary>
    ''' Keyed by field key and refilled by RebuildStatsPanelLayout, so entries always point at the
    ''' live row controls.
    ''' </summary>
    Private ReadOnly _checkboxes As New Dictionary(Of String, CheckBox)(StringComparer.Ordinal)
    Private ReadOnly _valueLabels As New Dictionary(Of String, Label)(StringComparer.Ordinal)
    Private _componentPlan As New ComponentPlan With {.Enabled = True}

    Public Sub New()
        InitializeComponent()
        ' Handlers are wired here, after InitializeComponent, because the designer controls must
        ' already exist.
        AddHandler btnStart.Click, AddressOf BtnStart_Click
        AddHandler btnStop.Click, AddressOf BtnStop_Click
        AddHandler btnDeleteBattle.Click, AddressOf BtnDeleteBattle_Click
        AddHandler chkStatsSquadMode.CheckedChanged, AddressOf UpdateSquadDependentControls
        AddHandler rbModeObs.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler rbModeHtml.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler Me.Load, AddressOf StatisticsTrackerControl_Load
        AddHandler btnHelp.Click, AddressOf BtnHelp_Click
        AddHandler btnUpdateOutput.Click, AddressOf BtnUpdateOutput_Click
        AddHandler chkStatsEnabled.CheckedChanged, AddressOf OnStatsEnabledChanged
    End Sub

    Public Sub SetWotInstallPath(path As String)
        ' Null is stored as empty so that the emptiness test in BtnStart_Click falls back to
        ' settings.
        _wotInstallPath = If(path, String.Empty)
    End Sub

    Public Sub SetObsService(obs As ObsService)
        _obs = obs
    End Sub

    Public Sub ApplySubscription(plan As ComponentPlan)
        ' A null plan is replaced with an enabled default plan.
        _componentPlan = If(plan, New ComponentPlan With {.Enabled = True})
    End Sub

    Public ReadOnly Property IsTrackerRunning As Boolean
        Get
            ' A paused tracker still counts as running, because pausing keeps the instance.
            Return _tracker IsNot Nothing
        End Get
    End Property

    Public Sub GracefulStop(reason As String)
        ' Can be called from any thread. Off the UI thread it reposts itself with BeginInvoke and
        ' returns at once, so the log line and the stop happen later on the UI thread.
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf GracefulStop), reason)
            Return
        End If
        AppendLog(reason)
        StopTracker()
    End Sub

    ''' <summary>
    ''' Settings must load first so the field rows exist. The zeroed display that follows also
    ''' raises SessionStatsUpdated and writes a zeroed HTML file.
    ''' </summary>
    Private Sub StatisticsTrackerControl_Load(sender As Object, e As EventArgs)
        LoadSettingsToControls()
        UpdateStatsDisplay(New BattleSessionStats())
    End Sub

    Private Sub LoadSettingsToControls()
        chkStatsEnabled.Checked = My.Settings.StatsEnabled
        chkStatsSquadMode.Checked = My.Settings.StatsSquadMode
        chkStatsShowAsGrid.Checked = My.Settings.StatsShowAsGrid
        txtSquadMembers.Text = My.Settings.StatsSquadMembers
        txtTrackOnly.Text = My.Settings.StatsTrackOnly
        ' Saved bonuses below 1 are raised to 1. BuildConfig applies the same floor again.
        numVictoryBonus.Value = If(My.Settings.StatsVictoryBonus >= 1, My.Settings.StatsVictoryBonus, 1)
        numKillBonus.Value = If(My.Settings.StatsKillBonus >= 1, My.Settings.StatsKillBonus, 1)

        ' Setting the radio buttons fires OnOutputModeChanged. Assigning _outputMode afterwards
        ' makes it end equal to the saved value, whatever those events set on the way.
        Dim savedMode As TrackerOutputMode = CType(My.Settings.StatsOutputMode, TrackerOutputMode)
        rbModeObs.Checked = (savedMode = TrackerOutputMode.Obs)
        rbModeHtml.Checked = (savedMode = TrackerOutputMode.HtmlWidget)
        _outputMode = savedMode

        ' Merges the saved order with the known keys: saved keys that are still defined keep their
        ' order, unknown ones are dropped, and new keys are appended. For example, known a,b,c
        ' with saved "c,x,a" gives c,a,b.
        Dim allKeys = HtmlStatsWriter.FieldDefs.Select(Function(f) f.key).ToList()
        Dim savedOrder = My.Settings.StatsFieldOrder.Split({","c}, StringSplitOptions.RemoveEmptyEntries).ToList()
        _fieldOrder = savedOrder.Where(Function(k) allKeys.Contains(k)).ToList()
        For Each k In allKeys
            If Not _fieldOrder.Contains(k) Then _fieldOrder.Add(k)
        Next

        ' The rows must be rebuilt before restoring checkbox states, because the rebuild recreates
        ' every checkbox.
        RebuildStatsPanelLayout()

        Dim visStr As String = My.Settings.StatsWidgetVisible
        ' An empty setting means every field is visible. "a,c" checks only a and c.
        Dim visibleKeys As New HashSet(Of String)(visStr.Split({","c}, StringSplitOptions.RemoveEmptyEntries), StringComparer.Ordinal)
        Dim showAll As Boolean = (visibleKeys.Count = 0)
        For Each kvp In _checkboxes
            kvp.Value.Checked = showAll OrElse visibleKeys.Contains(kvp.Key)
        Next

        ' Called directly because the squad checkbox may not raise CheckedChanged if its value did
        ' not change.
        UpdateSquadDependentControls(Nothing, EventArgs.Empty)
    End Sub

    Private Sub SaveSettingsFromControls()
        My.Settings.StatsEnabled = chkStatsEnabled.Checked
        My.Settings.StatsSquadMode = chkStatsSquadMode.Checked
        My.Settings.StatsShowAsGrid = chkStatsShowAsGrid.Checked
        My.Settings.StatsSquadMembers = txtSquadMembers.Text
        My.Settings.StatsTrackOnly = txtTrackOnly.Text
        My.Settings.StatsVictoryBonus = CInt(numVictoryBonus.Value)
        My.Settings.StatsKillBonus = CInt(numKillBonus.Value)
        My.Settings.StatsOutputMode = CInt(_outputMode)
        My.Settings.StatsFieldOrder = String.Join(",", _fieldOrder)
        ' Stores only the checked keys, in display order.
        My.Settings.StatsWidgetVisible = String.Join(",", GetVisibleFields())
        My.Settings.Save()
    End Sub

    Private Function GetVisibleFields() As List(Of String)
        ' Follows _fieldOrder, so output fields appear in the same order as the panel rows.
        Return _fieldOrder.Where(Function(k) _checkboxes.ContainsKey(k) AndAlso _checkboxes(k).Checked).ToList()
    End Function

    ''' <summary>
    ''' Tears down and recreates every row. Checkbox states are lost, so callers that need them must
    ''' save and restore them.
    ''' </summary>
    Private Sub RebuildStatsPanelLayout()
        pnlStats.SuspendLayout()

        ' The controls are copied to a list before clearing, then disposed along with their fonts.
        Dim existing = pnlStats.Controls.Cast(Of Control).ToList()
        pnlStats.Controls.Clear()
        For Each ctrl In existing
            ctrl.Dispose()
        Next
        _checkboxes.Clear()
        _valueLabels.Clear()

        Dim total As Integer = _fieldOrder.Count
        ' With no fields, the panel is left empty.
        If total = 0 Then
            pnlStats.ResumeLayout()
            Return
        End If
        ' Rows are split into two columns, and the first column takes the odd row. With 7 fields,
        ' perCol is 4: indexes 0–3 go in column 0 and indexes 4–6 go in column 1 at rows 0–2.
        ' Index 5 therefore sits at x 270, y 1*28+4 = 32.
        Dim perCol As Integer = CInt(Math.Ceiling(total / 2.0))
        Const colWidth As Integer = 270
        Const rowHeight As Integer = 28

        ' ToDictionary throws ArgumentException if FieldDefs holds a duplicate key.
        Dim fieldDefDict = HtmlStatsWriter.FieldDefs.ToDictionary(Function(f) f.key)

        For i As Integer = 0 To total - 1
            Dim key As String = _fieldOrder(i)
            Dim col As Integer = If(i >= perCol, 1, 0)
            Dim row As Integer = If(i < perCol, i, i - perCol)
            Dim x0 As Integer = col * colWidth
            Dim y0 As Integer = row * rowHeight + 4

            Dim btnUp As New Button()
            btnUp.Text = "▲"
            btnUp.Font = New Font("Segoe UI", 7.0F)
            btnUp.Location = New Point(x0 + 2, y0)
            btnUp.Size = New Size(22, 22)
            ' The Tag carries the field key, so the shared move handlers know which row was
            ' clicked.
            btnUp.Tag = key
            btnUp.TabStop = False
            AddHandler btnUp.Click, AddressOf OnStatMoveUp

            Dim btnDown As New Button()
            btnDown.Text = "▼"
            btnDown.Font = New Font("Segoe UI", 7.0F)
            btnDown.Location = New Point(x0 + 26, y0)
            btnDown.Size = New Size(22, 22)
            btnDown.Tag = key
            btnDown.TabStop = False
            AddHandler btnDown.Click, AddressOf OnStatMoveDown

            Dim chk As New CheckBox()
            chk.Location = New Point(x0 + 50, y0 + 1)
            chk.Size = New Size(22, 22)
            chk.TabStop = False
            ' The checkbox has no text; the name label beside it identifies the field.
            _checkboxes(key) = chk

            Dim lblName As New Label()
            lblName.AutoSize = False
            lblName.Location = New Point(x0 + 74, y0 + 3)
            lblName.Size = New Size(130, 18)
            ' A key with no definition shows as its raw key.
            lblName.Text = If(fieldDefDict.ContainsKey(key), fieldDefDict(key).label, key)

            Dim lblVal As New Label()
            lblVal.AutoSize = False
            lblVal.Location = New Point(x0 + 206, y0 + 3)
            lblVal.Size = New Size(60, 18)
            lblVal.Font = New Font("Segoe UI", 9.0F, FontStyle.Bold)
            ' Placeholder until UpdateStatsDisplay fills in the value.
            lblVal.Text = "0"
            _valueLabels(key) = lblVal

            pnlStats.Controls.Add(btnUp)
            pnlStats.Controls.Add(btnDown)
            pnlStats.Controls.Add(chk)
            pnlStats.Controls.Add(lblName)
            pnlStats.Controls.Add(lblVal)
        Next

        pnlStats.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Swaps the field with the one above it, then restores the checked states after the rebuild.
    ''' For example, clicking up on b in a,b,c gives b,a,c.
    ''' </summary>
    Private Sub OnStatMoveUp(sender As Object, e As EventArgs)
        Dim key As String = CStr(CType(sender, Button).Tag)
        Dim idx As Integer = _fieldOrder.IndexOf(key)
        ' Ignores the first row (0) and a key that was not found (-1).
        If idx <= 0 Then Return
        _fieldOrder.RemoveAt(idx)
        _fieldOrder.Insert(idx - 1, key)
        Dim saved = _checkboxes.ToDictionary(Function(kvp) kvp.Key, Function(kvp) kvp.Value.Checked)
        RebuildStatsPanelLayout()
        For Each kvp In saved
            If _checkboxes.ContainsKey(kvp.Key) Then _checkboxes(kvp.Key).Checked = kvp.Value
        Next
    End Sub

    Private Sub OnStatMoveDown(sender As Object, e As EventArgs)
        Dim key As String = CStr(CType(sender, Button).Tag)
        Dim idx As Integer = _fieldOrder.IndexOf(key)
        ' Ignores the last row and a key that was not found.
        If idx < 0 OrElse idx >= _fieldOrder.Count - 1 Then Return
        _fieldOrder.RemoveAt(idx)
        _fieldOrder.Insert(idx + 1, key)
        Dim saved = _checkboxes.ToDictionary(Function(kvp) kvp.Key, Function(kvp) kvp.Value.Checked)
        RebuildStatsPanelLayout()
        For Each kvp In saved
            If _checkboxes.ContainsKey(kvp.Key) Then _checkboxes(kvp.Key).Checked = kvp.Value
        Next
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, and it fires for the one being unchecked too. Reading
    ''' rbModeObs gives the final choice either way.
    ''' </summary>
    Private Sub OnOutputModeChanged(sender As Object, e As EventArgs)
        _outputMode = If(rbModeObs.Checked, TrackerOutputMode.Obs, TrackerOutputMode.HtmlWidget)
    End Sub

    ''' <summary>
    ''' Pauses or resumes the existing tracker without discarding its battles. With no tracker, only
    ''' the checkbox changes.
    ''' </summary>
    Private Sub OnStatsEnabledChanged(sender As Object, e As EventArgs)
        If chkStatsEnabled.Checked Then
            If _tracker IsNot Nothing AndAlso _trackerPaused Then
                _tracker.Resume()
                _trackerPaused = False
                AppendLog("Tracking resumed. New time marker set.")
            End If
        Else
            If _tracker IsNot Nothing Then
                ' No is the default button.
                Dim result = MessageBox.Show(
                    My.Resources.Strings.Stats_DisableConfirmMsg,
                    My.Resources.Strings.Confirm,
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If result = DialogResult.No Then
                    ' Re-checking the box re-enters this handler. _trackerPaused is still false at
                    ' that point, so nothing is resumed.
                    chkStatsEnabled.Checked = True
                    Return
                End If
                _tracker.Pause()
                _trackerPaused = True
                AppendLog("Tracking paused. Battle history preserved.")
            End If
        End If
    End Sub

    Private Sub BtnStop_Click(sender As Object, e As EventArgs)
        StopTracker()
    End Sub

    Private Sub BtnUpdateOutput_Click(sender As Object, e As EventArgs)
        ' Re-pushes the current stats on demand. Does nothing without a tracker.
        If _tracker Is Nothing Then Return
        PushStatsToOutput(_tracker.GetCurrentStats(), _tracker.GetSquadMemberStats())
    End Sub

    Private Sub BtnDeleteBattle_Click(sender As Object, e As EventArgs)
        If _tracker Is Nothing Then
            AppendLog("Tracker is not running.")
            Return
        End If
        ' Passes the spin-box value as is; what that number selects is decided by RemoveBattle.
        _tracker.RemoveBattle(CInt(numDeleteBattle.Value))
    End Sub

    ''' <summary>
    ''' Also works with no tracker: it still clears the pause flag, re-enables the config controls
    ''' and resets the status.
    ''' </summary>
    Friend Sub StopTracker()
        If _tracker IsNot Nothing Then
            ' Handlers are detached before Dispose so that late tracker events no longer reach
            ' this control.
            RemoveHandler _tracker.LogMessage, AddressOf OnTrackerLog
            RemoveHandler _tracker.StatusChanged, AddressOf OnTrackerStatus
            RemoveHandler _tracker.TrackerError, AddressOf OnTrackerError
            RemoveHandler _tracker.StatsUpdated, AddressOf OnStatsUpdated
            _tracker.Dispose()
            _tracker = Nothing
            AppendLog("Stats tracker stopped.")
        End If

        _trackerPaused = False
        SetRunningState(False)
        UpdateStatus(My.Resources.Strings.Stats_StatusIdle)

        ' OBS is only disconnected in OBS mode.
        If _outputMode = TrackerOutputMode.Obs AndAlso _obs IsNot Nothing AndAlso _obs.IsConnected Then
            _obs.Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' Bonuses are floored at 1. SquadMembers is set only in squad mode and otherwise keeps its
    ''' BattleStatsConfig default.
    ''' </summary>
    Private Function BuildConfig(wotPath As String) As BattleStatsConfig
        Dim cfg As New BattleStatsConfig() With {
            .WotInstallPath = wotPath,
            .SquadMode = chkStatsSquadMode.Checked,
            .TrackOnly = txtTrackOnly.Text,
            .VictoryBonus = If(CInt(numVictoryBonus.Value) >= 1, CInt(numVictoryBonus.Value), 1),
            .KillBonus = If(CInt(numKillBonus.Value) >= 1, CInt(numKillBonus.Value), 1)
        }
        If cfg.SquadMode Then
            ' Splits on any line ending, with vbCrLf tried first so it counts as one break. Blank
            ' lines are dropped.
            cfg.SquadMembers = New List(Of String)(txtSquadMembers.Text.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries))
        End If
        Return cfg
    End Function

    ''' <summary>
    ''' Configuration controls are locked while running, so the config the tracker was built from
    ''' stays in step with the UI.
    ''' </summary>
    Private Sub SetRunningState(isRunning As Boolean)
        btnStart.Enabled = Not isRunning
        btnStop.Enabled = isRunning
        btnUpdateOutput.Enabled = isRunning

        Dim canEditConfig As Boolean = Not isRunning
        chkStatsSquadMode.Enabled = canEditConfig
        txtTrackOnly.Enabled = canEditConfig
        lblTrackOnly.Enabled = canEditConfig
        numVictoryBonus.Enabled = canEditConfig
        lblVictoryBonus.Enabled = canEditConfig
        numKillBonus.Enabled = canEditConfig
        lblKillBonus.Enabled = canEditConfig
        lblOutputMode.Enabled = canEditConfig
        rbModeObs.Enabled = canEditConfig
        rbModeHtml.Enabled = canEditConfig

        ' When stopped, the squad controls follow the squad checkbox; while running, all three are
        ' disabled.
        If Not isRunning Then
            UpdateSquadDependentControls(Nothing, EventArgs.Empty)
        Else
            chkStatsShowAsGrid.Enabled = False
            txtSquadMembers.Enabled = False
            lblSquadMembers.Enabled = False
        End If

        UpdateDeleteButtonState()
    End Sub

    Private Sub UpdateDeleteButtonState()
        Dim hasBattles As Boolean = _battleCount > 0
        btnDeleteBattle.Enabled = hasBattles
        numDeleteBattle.Enabled = hasBattles
        lblDeleteBattle.Enabled = hasBattles
    End Sub

    Private Sub UpdateSquadDependentControls(sender As Object, e As EventArgs)
        Dim squadModeEnabled As Boolean = chkStatsSquadMode.Checked
        chkStatsShowAsGrid.Enabled = squadModeEnabled
        txtSquadMembers.Enabled = squadModeEnabled
        lblSquadMembers.Enabled = squadModeEnabled
    End Sub

    ''' <summary>
    ''' Tracker events may arrive on another thread. BeginInvoke queues the UI work without blocking
    ''' the tracker.
    ''' </summary>
    Private Sub OnTrackerLog(message As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf AppendLog), message)
        Else
            AppendLog(message)
        End If
    End Sub

    Private Sub OnTrackerStatus(status As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf UpdateStatus), status)
        Else
            UpdateStatus(status)
        End If
    End Sub

    Private Sub OnTrackerError(message As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf AppendLog), "ERROR: " & message)
        Else
            AppendLog("ERROR: " & message)
        End If
    End Sub

    ''' <summary>
    ''' The lambda captures both arguments for the deferred call.
    ''' </summary>
    Private Sub OnStatsUpdated(stats As BattleSessionStats, squadStats As IReadOnlyDictionary(Of String, SquadPlayerStats))
        If InvokeRequired Then
            BeginInvoke(New Action(Sub() UpdateStatsDisplay(stats, squadStats)))
        Else
            UpdateStatsDisplay(stats, squadStats)
        End If
    End Sub

    ''' <summary>
    ''' The Load call passes no squad stats, so PushStatsToOutput takes its single-session branch
    ''' even in grid mode.
    ''' </summary>
    Private Sub UpdateStatsDisplay(stats As BattleSessionStats, Optional squadStats As IReadOnlyDictionary(Of String, SquadPlayerStats) = Nothing)
        Dim dto = ObsStatsDto.FromSessionStats(stats)

        For Each fd In HtmlStatsWriter.FieldDefs
            If _valueLabels.ContainsKey(fd.key) Then
                ' Only fields that have a row are updated, and the text comes from each
                ' definition's getValue.
                _valueLabels(fd.key).Text = fd.getValue.Invoke(dto)
            End If
        Next

        _battleCount = stats.BattleCount

        UpdateDeleteButtonState()
        RaiseEvent SessionStatsUpdated(stats)
        ' Steps run in this order: battle count, delete controls, event, battle list, then output.
        RebuildBattleLog()
        PushStatsToOutput(stats, squadStats)
    End Sub

    Private Sub RebuildBattleLog()
        ' Without a tracker, the list is left as it is.
        If _tracker Is Nothing Then Return

        Dim battles As IReadOnlyList(Of BattleData) = _tracker.GetBattles()

        lvBattleLog.BeginUpdate()
        lvBattleLog.Items.Clear()

        For i As Integer = 0 To battles.Count - 1
            Dim b = battles(i)
            ' Date.MinValue counts as no date and shows a blank cell.
            Dim dateStr As String = If(b.RecordedAt <> Date.MinValue, b.RecordedAt.ToString("yyyy-MM-dd HH:mm"), "")

            ' The first column is the battle's 1-based position in the tracker's list.
            Dim item As New ListViewItem((i + 1).ToString())
            item.SubItems.Add(dateStr)
            item.SubItems.Add(b.Map)
            item.SubItems.Add(b.Tank)
            item.SubItems.Add(b.DamageDealt.ToString())

            lvBattleLog.Items.Add(item)
        Next

        lvBattleLog.EndUpdate()

        ' Scrolls to the newest battle.
        If lvBattleLog.Items.Count > 0 Then
            lvBattleLog.EnsureVisible(lvBattleLog.Items.Count - 1)
        End If
    End Sub

    Private Function GetSquadMemberOrder() As IReadOnlyList(Of String)
        ' Reads the textbox on each call. It is disabled while running, so the order matches the
        ' names given to the tracker.
        Return txtSquadMembers.Text.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
    End Function

    Private Sub PushStatsToOutput(stats As BattleSessionStats, squadStats As IReadOnlyDictionary(Of String, SquadPlayerStats))
        ' Grid output needs both checkboxes checked and non-null squad stats; otherwise
        ' single-session output is written.
        Dim gridMode As Boolean = chkStatsShowAsGrid.Checked AndAlso chkStatsSquadMode.Checked
        Dim fields As List(Of String) = GetVisibleFields()

        If gridMode AndAlso squadStats IsNot Nothing Then
            Dim memberOrder As IReadOnlyList(Of String) = GetSquadMemberOrder()

            Try
                ' IO errors are logged and the OBS push still runs. Other exceptions propagate to
                ' the caller.
                HtmlStatsWriter.WriteSquad(memberOrder, squadStats, fields, _htmlFilePath, Nothing)
            Catch ex As IO.IOException
                AppendLog("HTML write error: " & ex.Message)
            End Try

            If _outputMode = TrackerOutputMode.Obs AndAlso _obs IsNot Nothing AndAlso _obs.IsConnected Then
                Dim squadDto = ObsStatsDto.FromSquadStats(memberOrder, squadStats)
                ' The returned task is not awaited.
                _obs.PushSquadStatsAsync(squadDto)
            End If
        Else
            Dim dto = ObsStatsDto.FromSessionStats(stats)

            Try
                HtmlStatsWriter.Write(dto, fields, _htmlFilePath, Nothing)
            Catch ex As IO.IOException
                AppendLog("HTML write error: " & ex.Message)
            End Try

            If _outputMode = TrackerOutputMode.Obs AndAlso _obs IsNot Nothing AndAlso _obs.IsConnected Then
                _obs.PushStatsAsync(dto)
            End If
        End If
    End Sub

    Private Sub AppendLog(message As String)
        ' Null messages are ignored.
        If message Is Nothing Then Return

        SyncLock _syncRoot
            ' The "u" pattern is sortable and ends in Z, but it formats local time without
            ' converting it.
            Dim logLine As String = String.Format("[{0}] {1}", DateTime.Now.ToString("u"), message)

            ' A newline goes only between entries, so the log never starts with a blank line.
            If txtLog.TextLength > 0 Then
                txtLog.AppendText(Environment.NewLine)
            End If

            txtLog.AppendText(logLine)
            txtLog.SelectionStart = txtLog.TextLength
            txtLog.ScrollToCaret()
        End SyncLock
    End Sub

    Private Sub UpdateStatus(status As String)
        lblStatus.Text = "Status: " & status
    End Sub

    Private Sub BtnHelp_Click(sender As Object, e As EventArgs)
        ShowHelpDialog()
    End Sub

    Private Sub ShowHelpDialog()
        Dim sb As New StringBuilder()
        sb.AppendLine(My.Resources.Strings.Help_Overview)
        sb.AppendLine()
        sb.AppendLine("── " & My.Resources.Strings.Help_Settings_Header & " ──")
        sb.AppendLine(My.Resources.Strings.Help_Settings_Body)
        sb.AppendLine()
        sb.AppendLine("── " & My.Resources.Strings.Help_BattleLog_Header & " ──")
        sb.AppendLine(My.Resources.Strings.Help_BattleLog_Body)
        sb.AppendLine()
        sb.AppendLine("── " & My.Resources.Strings.Help_Statistics_Header & " ──")
        sb.AppendLine(My.Resources.Strings.Help_Statistics_Body)
        sb.AppendLine()
        sb.AppendLine("── " & My.Resources.Strings.Help_Logger_Header & " ──")
        sb.AppendLine(My.Resources.Strings.Help_Logger_Body)

        ' Using disposes the dialog and its textbox once the modal dialog closes.
        Using dlg As New Form()
            dlg.Text = My.Resources.Strings.Help_Title
            dlg.Size = New Size(620, 580)
            dlg.MinimumSize = New Size(400, 300)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.ShowInTaskbar = False

            Dim tb As New TextBox()
            tb.Multiline = True
            tb.ReadOnly = True
            tb.ScrollBars = ScrollBars.Vertical
            tb.Dock = DockStyle.Fill
            tb.Font = New Font("Segoe UI", 9.5F)
            tb.BackColor = SystemColors.Window
            tb.Text = sb.ToString()
            dlg.Controls.Add(tb)

            dlg.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' An Async Sub cannot return errors to the caller, so the Try shows any failure, including a
    ''' failed OBS connect, in a message box.
    ''' </summary>
    Private Async Sub BtnStart_Click(sender As Object, e As EventArgs)
        Try
            ' The path set by the host takes priority over the saved setting.
            Dim wotPath As String = If(Not String.IsNullOrEmpty(_wotInstallPath), _wotInstallPath, My.Settings.WotInstallPath)
            If Not IO.Directory.Exists(wotPath) Then
                Throw New IO.DirectoryNotFoundException("WoT directory not found: " & wotPath)
            End If

            ' Checking the box fires OnStatsEnabledChanged. If a paused earlier tracker exists, it
            ' is resumed here and then stopped below.
            If Not chkStatsEnabled.Checked Then
                chkStatsEnabled.Checked = True
            End If

            ' Settings are saved before building the config, so the saved and running values
            ' match.
            SaveSettingsFromControls()

            Dim cfg As BattleStatsConfig = BuildConfig(wotPath)

            ' Any earlier tracker is stopped first so that only one exists. Its list rows are
            ' cleared.
            StopTracker()
            lvBattleLog.Items.Clear()

            _tracker = New BattleStatsTracker(cfg)
            ' Handlers are attached before Start so the first events are not missed.
            AddHandler _tracker.LogMessage, AddressOf OnTrackerLog
            AddHandler _tracker.StatusChanged, AddressOf OnTrackerStatus
            AddHandler _tracker.TrackerError, AddressOf OnTrackerError
            AddHandler _tracker.StatsUpdated, AddressOf OnStatsUpdated
            _tracker.Start()
            AppendLog("Stats tracker started.")
            SetRunningState(True)

            Dim visibleFields As List(Of String) = GetVisibleFields()
            ' Writes an empty widget straight away. An IO error here goes to the outer Catch with
            ' the tracker already running.
            If chkStatsShowAsGrid.Checked AndAlso chkStatsSquadMode.Checked Then
                HtmlStatsWriter.WriteSquad(GetSquadMemberOrder(),
                                          New Dictionary(Of String, SquadPlayerStats)(),
                                          visibleFields,
                                          _htmlFilePath,
                                          Nothing)
            Else
                HtmlStatsWriter.Write(ObsStatsDto.FromSessionStats(New BattleSessionStats()),
                                      visibleFields,
                                      _htmlFilePath,
                                      Nothing)
            End If
            AppendLog("HTML widget: " & _htmlFilePath)

            ' A connect is attempted only in OBS mode, with a service set, a host configured and
            ' no existing connection.
            If _outputMode = TrackerOutputMode.Obs Then
                If _obs Is Nothing Then
                    AppendLog("OBS service unavailable.")
                ElseIf String.IsNullOrEmpty(My.Settings.ObsHost) Then
                    AppendLog("Warning: OBS host not configured in Settings.")
                ElseIf Not _obs.IsConnected Then
                    Await _obs.ConnectAsync()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Unable to start tracker", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace

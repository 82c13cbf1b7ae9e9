' Lets the user edit a squad player list and an ordered list of stair rows, saves them through
' LadderConfigStore, and on Start turns them into a LadderConfig that drives a new
' StairsProcessor. Processor events can arrive off the UI thread and are re-posted with
' BeginInvoke. State changes mark reached rows and rewrite the HTML widget file, and battle
' results are prepended to both _battleLog and the list view. _isRunning alone decides which
' inputs UpdateControlsState locks. In OBS mode, Start also connects and points a ladder source at
' the widget file's URI before the processor runs.
Imports System.IO
Imports WotStreamPlus.Services

Namespace Controls
''' <summary>Ladder tracker tab control. Left panel = squad players, centre = stair list, right panel = battle log.</summary>
Public Partial Class LadderControl
    Inherits UserControl

    'Stair rows, in display order.
    Private _stairRows As New List(Of StairRowControl)

    ''' <summary>
    ''' Set True by Start and False by Stop, and it is the only input UpdateControlsState reads.
    ''' </summary>
    Private _isRunning As Boolean = False
    ''' <summary>
    ''' Never Nothing, because SetWotInstallPath maps Nothing to an empty string.
    ''' </summary>
    Private _wotInstallPath As String = String.Empty
    ''' <summary>
    ''' Replaced on each Start and disposed on Stop or on replacement, with its handlers detached
    ''' first so a disposed processor cannot reach this control.
    ''' </summary>
    Private _processor As StairsProcessor
    Private _obs As ObsService
    ''' <summary>
    ''' The HtmlWidget default is overwritten in Load from settings, then kept in step with the
    ''' radio buttons.
    ''' </summary>
    Private _outputMode As TrackerOutputMode = TrackerOutputMode.HtmlWidget
    ''' <summary>
    ''' Stays Nothing until Load runs.
    ''' </summary>
    Private _widgetFullPath As String
    ''' <summary>
    ''' Newest entry first, and it only reaches the widget in Obs mode.
    ''' </summary>
    Private ReadOnly _battleLog As New List(Of LadderBattleLogEntry)

    Public Sub New()
        InitializeComponent()
        AddHandler btnAddPlayer.Click, AddressOf BtnAddPlayer_Click
        AddHandler btnRemovePlayer.Click, AddressOf BtnRemovePlayer_Click
        AddHandler btnAddStair.Click, AddressOf BtnAddStair_Click
        AddHandler btnStart.Click, AddressOf BtnStart_Click
        AddHandler btnStop.Click, AddressOf BtnStop_Click
        AddHandler rbModeObs.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler rbModeHtml.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler btnCopyWidgetPath.Click, AddressOf BtnCopyWidgetPath_Click
        AddHandler btnLadderHelp.Click, AddressOf BtnLadderHelp_Click
        AddHandler Me.Load, AddressOf LadderControl_Load
    End Sub

    Private Sub LadderControl_Load(sender As Object, e As EventArgs)
        _widgetFullPath = Path.Combine(AppPaths.WritableDir, "ladder-widget.html")
        txtWidgetPath.Text = _widgetFullPath
        ' The mode is stored as an Integer, written by Start, and cast back here.
        Dim mode As TrackerOutputMode = CType(My.Settings.LadderOutputMode, TrackerOutputMode)
        rbModeObs.Checked = (mode = TrackerOutputMode.Obs)
        rbModeHtml.Checked = (mode = TrackerOutputMode.HtmlWidget)
        ' Assigned directly because CheckedChanged fires only when a Checked value actually
        ' changes.
        _outputMode = mode
        ApplyLocalizedText()
        UpdateControlsState()
        LoadSavedConfig()
    End Sub

    Public Sub SetWotInstallPath(path As String)
        _wotInstallPath = If(path, String.Empty)
    End Sub

    Public Sub SetObsService(obs As ObsService)
        _obs = obs
    End Sub

    Private Sub OnOutputModeChanged(sender As Object, e As EventArgs)
        _outputMode = If(rbModeObs.Checked, TrackerOutputMode.Obs, TrackerOutputMode.HtmlWidget)
    End Sub

    Public Sub ApplyLocalizedText()
        lblPlayers.Text = My.Resources.Strings.Ladder_Players
        btnAddPlayer.Text = "+"
        btnRemovePlayer.Text = "−"
        lblLogHeader.Text = My.Resources.Strings.Ladder_BattleLog
        btnAddStair.Text = My.Resources.Strings.Ladder_AddStair
        btnStart.Text = My.Resources.Strings.Ladder_Start
        btnStop.Text = My.Resources.Strings.Ladder_Stop
        lblColNum.Text = My.Resources.Strings.Ladder_StairNum
        lblColDamage.Text = My.Resources.Strings.Ladder_DamageGoal
        lblColFrags.Text = My.Resources.Strings.Ladder_Frags
        lblColPrize.Text = My.Resources.Strings.Ladder_Prize
        lblColRetries.Text = My.Resources.Strings.Ladder_Retries
    End Sub

#Region "Persistence"

    Private Sub LoadSavedConfig()
        Dim saved = LadderConfigStore.Load()
        ' Nothing means no stored config, so the list and rows are left as they are.
        If saved Is Nothing Then Return

        ' The player list is replaced, while stairs are appended after any rows already present.
        lstPlayers.Items.Clear()
        For Each p In saved.Players
            lstPlayers.Items.Add(p)
        Next

        For Each s In saved.Stairs
            ' The number comes from the row's position and ignores the saved s.Number, so with two
            ' existing rows the first loaded stair becomes 3.
            Dim row = New StairRowControl() With {.StairNumber = _stairRows.Count + 1}
            row.Margin = New Padding(0, 0, 0, 2)
            row.SetValues(s.DamageGoal, s.FragsGoal, s.Prize, s.Retries)
            ' Same handler as a manually added row, so loaded rows can be deleted too.
            AddHandler row.DeleteRequested, AddressOf OnStairDeleteRequested
            _stairRows.Add(row)
            flpStairs.Controls.Add(row)
        Next
    End Sub

    Private Sub SaveConfig()
        ' Players are stored as their ToString text, and stairs are snapshotted from the rows in
        ' display order.
        LadderConfigStore.Save(
            lstPlayers.Items.Cast(Of Object)().Select(Function(o) o.ToString()),
            _stairRows.Select(Function(r) New LadderStair With {
                .Number = r.StairNumber, .DamageGoal = r.DamageGoal,
                .FragsGoal = r.FragsGoal, .Prize = r.Prize, .Retries = r.Retries}).ToList())
    End Sub

#End Region

#Region "Squad"

    Private Sub BtnAddPlayer_Click(sender As Object, e As EventArgs)
        Using dlg As New AddPlayerForm()
            ' Blank or whitespace names are ignored, but duplicates are not checked.
            If dlg.ShowDialog(Me) = DialogResult.OK AndAlso
               Not String.IsNullOrWhiteSpace(dlg.PlayerName) Then
                lstPlayers.Items.Add(dlg.PlayerName)
            End If
        End Using
    End Sub

    Private Sub BtnRemovePlayer_Click(sender As Object, e As EventArgs)
        ' SelectedIndex is -1 when nothing is selected.
        If lstPlayers.SelectedIndex >= 0 Then
            lstPlayers.Items.RemoveAt(lstPlayers.SelectedIndex)
        End If
    End Sub

#End Region

#Region "Stairs"

    Private Sub BtnAddStair_Click(sender As Object, e As EventArgs)
        ' One past the current count keeps numbers contiguous as 1..n.
        Dim row = New StairRowControl() With {.StairNumber = _stairRows.Count + 1}
        row.Margin = New Padding(0, 0, 0, 2)
        AddHandler row.DeleteRequested, AddressOf OnStairDeleteRequested
        _stairRows.Add(row)
        flpStairs.Controls.Add(row)
    End Sub

    Private Sub OnStairDeleteRequested(row As StairRowControl)
        ' Unhooked so the removed row no longer holds a reference back to this control.
        RemoveHandler row.DeleteRequested, AddressOf OnStairDeleteRequested
        _stairRows.Remove(row)
        flpStairs.Controls.Remove(row)
        ' Closes the gap, so deleting stair 2 of 4 turns the old 3 and 4 into 2 and 3.
        RenumberStairs()
    End Sub

    Private Sub RenumberStairs()
        For i = 0 To _stairRows.Count - 1
            _stairRows(i).StairNumber = i + 1
        Next
    End Sub

#End Region

#Region "Start / Stop"

    Private Sub BtnStop_Click(sender As Object, e As EventArgs)
        ' Stop, then detach, then dispose, so no event lands after disposal; clearing the field
        ' makes a second Stop skip this block.
        If _processor IsNot Nothing Then
            _processor.Stop()
            DetachProcessor()
            _processor.Dispose()
            _processor = Nothing
        End If
        _isRunning = False
        ' Clears the reached highlights and both copies of the battle log, the visible one and the
        ' model.
        For Each r In _stairRows
            r.IsReached = False
        Next
        lvwLog.Items.Clear()
        _battleLog.Clear()
        UpdateControlsState()
        SaveConfig()
    End Sub

    Private Sub AttachProcessor()
        AddHandler _processor.StateChanged, AddressOf OnProcessorStateChanged
        AddHandler _processor.LogMessage, AddressOf OnProcessorLog
        AddHandler _processor.StatusChanged, AddressOf OnProcessorStatus
        AddHandler _processor.BattleLogged, AddressOf OnProcessorBattleLogged
    End Sub

    Private Sub DetachProcessor()
        RemoveHandler _processor.StateChanged, AddressOf OnProcessorStateChanged
        RemoveHandler _processor.LogMessage, AddressOf OnProcessorLog
        RemoveHandler _processor.StatusChanged, AddressOf OnProcessorStatus
        RemoveHandler _processor.BattleLogged, AddressOf OnProcessorBattleLogged
    End Sub

    ''' <summary>
    ''' Rebuilds the whole widget from the current rows on every state change, not just the changed
    ''' stair.
    ''' </summary>
    Private Sub OnProcessorStateChanged(currentStairNumber As Integer, passedStairNumbers As IReadOnlyList(Of Integer))
        ' BeginInvoke posts asynchronously, so the raising thread is not blocked waiting on the
        ' UI.
        If InvokeRequired Then
            BeginInvoke(New Action(Of Integer, IReadOnlyList(Of Integer))(AddressOf OnProcessorStateChanged), currentStairNumber, passedStairNumbers)
            Return
        End If
        ' The HashSet gives each row a constant-time membership check.
        Dim reached As New HashSet(Of Integer)(passedStairNumbers)
        For Each r In _stairRows
            r.IsReached = reached.Contains(r.StairNumber)
        Next
        Dim stairs = _stairRows.Select(Function(r) New LadderStair With {
            .Number = r.StairNumber, .DamageGoal = r.DamageGoal,
            .FragsGoal = r.FragsGoal, .Prize = r.Prize, .Retries = r.Retries}).ToList().AsReadOnly()
        ' In HtmlWidget mode the widget gets an empty log, so battle history is written only in
        ' Obs mode.
        Dim log As IReadOnlyList(Of LadderBattleLogEntry) _
            = If(_outputMode <> TrackerOutputMode.Obs,
                 CType(New List(Of LadderBattleLogEntry)(), IReadOnlyList(Of LadderBattleLogEntry)),
                 _battleLog.AsReadOnly())
        LadderHtmlWriter.Write(stairs, currentStairNumber, reached, log, _widgetFullPath)
    End Sub

    Private Sub OnProcessorLog(message As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf OnProcessorLog), message)
            Return
        End If
        ' Each message replaces the previous one, so only the latest is shown.
        lblStatus.Text = message
    End Sub

    Private Sub OnProcessorStatus(status As String)
    End Sub

    Private Sub OnProcessorBattleLogged(mapName As String, damage As Integer, kills As Integer, outcome As BattleOutcome, stairNumber As Integer)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String, Integer, Integer, BattleOutcome, Integer)(AddressOf OnProcessorBattleLogged), mapName, damage, kills, outcome, stairNumber)
            Return
        End If

        ' Inserting at 0 keeps the newest entry first, matching the list view; stairNumber is not
        ' kept.
        _battleLog.Insert(0, New LadderBattleLogEntry() With {.MapName = mapName, .Damage = damage, .Kills = kills, .Outcome = outcome})

        Dim resultText As String
        Select Case outcome
            Case BattleOutcome.Up : resultText = "▲ Up"
            Case BattleOutcome.Down : resultText = "▼ Down"
            ' Any outcome other than Up or Down shows as Stay.
            Case Else : resultText = "— Stay"
        End Select

        ' Sub-item order (map, damage, kills, result) must match lvwLog's column order.
        Dim item = New ListViewItem(mapName)
        item.SubItems.Add(damage.ToString())
        item.SubItems.Add(kills.ToString())
        item.SubItems.Add(resultText)
        lvwLog.Items.Insert(0, item)
    End Sub

#End Region

#Region "Widget"

    Private Sub BtnCopyWidgetPath_Click(sender As Object, e As EventArgs)
        Try
            ' Clipboard errors are swallowed, and the path stays visible in txtWidgetPath anyway.
            Clipboard.SetText(_widgetFullPath)
        Catch
        End Try
    End Sub

    Private Sub BtnLadderHelp_Click(sender As Object, e As EventArgs)
        ' Using disposes the ad-hoc dialog, and the text box it owns, once ShowDialog returns.
        Using dlg As New Form()
            dlg.Text = My.Resources.Strings.Help_Ladder_Title
            dlg.Size = New Size(620, 540)
            dlg.MinimumSize = New Size(400, 300)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.ShowInTaskbar = False
            Dim txt = New TextBox()
            txt.Multiline = True
            txt.ReadOnly = True
            txt.ScrollBars = ScrollBars.Vertical
            txt.Dock = DockStyle.Fill
            txt.Font = New Font("Segoe UI", 9.5F)
            txt.BackColor = SystemColors.Window
            txt.Text = My.Resources.Strings.Help_Ladder_Body
            dlg.Controls.Add(txt)
            dlg.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region "Controls state"

    Private Sub UpdateControlsState()
        ' Start and Stop are mutually exclusive: exactly one of them is enabled at any time.
        Dim locked = _isRunning
        btnAddPlayer.Enabled = Not locked
        btnRemovePlayer.Enabled = Not locked
        lstPlayers.Enabled = Not locked
        btnAddStair.Enabled = Not locked
        rbModeObs.Enabled = Not locked
        rbModeHtml.Enabled = Not locked
        For Each r In _stairRows
            ' Each row is a separate control, so each one locks or unlocks itself.
            If locked Then r.LockInputs() Else r.UnlockInputs()
        Next
        btnStart.Enabled = Not locked
        btnStop.Enabled = locked
    End Sub

    Private Async Sub BtnStart_Click(sender As Object, e As EventArgs)
        ' Built in display order, so stairs(0) is the top row.
        Dim stairs As New List(Of LadderStair)
        For i = 0 To _stairRows.Count - 1
            Dim r = _stairRows(i)
            stairs.Add(New LadderStair With {.Number = r.StairNumber, .DamageGoal = r.DamageGoal,
                                             .FragsGoal = r.FragsGoal, .Prize = r.Prize, .Retries = r.Retries})
        Next
        ' This guard also guarantees that stairs(0) exists for the initial widget write below.
        If stairs.Count = 0 Then
            lblStatus.Text = "Add at least one stair."
            Return
        End If

        ' Persisted as an Integer, and read back in Load.
        My.Settings.LadderOutputMode = CInt(_outputMode)
        My.Settings.Save()
        SaveConfig()

        Dim playerList As New List(Of String)
        For Each item In lstPlayers.Items
            playerList.Add(item.ToString())
        Next

        Dim config = New LadderConfig() With {
            .WotInstallPath = _wotInstallPath,
            .SquadMembers = playerList,
            .Stairs = stairs
        }

        ' Any leftover processor is unhooked and disposed before it is replaced.
        If _processor IsNot Nothing Then
            DetachProcessor()
            _processor.Dispose()
        End If

        _processor = New StairsProcessor(config)
        AttachProcessor()
        _battleLog.Clear()
        _isRunning = True
        UpdateControlsState()
        lblStatus.Text = ""
        lvwLog.Items.Clear()

        ' Writes an initial widget (first stair current, none reached, empty log) so the file
        ' exists before an OBS source points at it.
        LadderHtmlWriter.Write(stairs.AsReadOnly(), stairs(0).Number,
                        New List(Of Integer)(), New List(Of LadderBattleLogEntry)(), _widgetFullPath)

        ' OBS is used only in Obs mode, with a service set and a host configured; if connecting
        ' fails, IsConnected stays False, the source is skipped and the processor still starts.
        If _outputMode = TrackerOutputMode.Obs AndAlso _obs IsNot Nothing AndAlso Not String.IsNullOrEmpty(My.Settings.ObsHost) Then
            If Not _obs.IsConnected Then Await _obs.ConnectAsync()
            If _obs.IsConnected Then Await _obs.EnsureLadderSourceAsync(New Uri(_widgetFullPath).AbsoluteUri)
        End If

        ' Started last, after the awaits, so processor events begin only once the widget and OBS
        ' are ready.
        _processor.Start()
    End Sub

#End Region

End Class
End Namespace

' Hosts the setup screen for a two-sided match and the live tracking around it. The screen covers
' players, an ordered list of field rules, best-of-N, optional point multipliers, widget font and
' output mode, and it is saved through VersusConfigStore. Start saves and snapshots the controls
' into a VersusConfig, then hands it to a new VersusProcessor whose four events are subscribed.
' Each event is marshalled to the UI thread, where it updates the round log, the score label and
' the widget HTML file, and may push a DTO to OBS on the thread pool. _rules and
' _selectedRuleIndex stay in step with the row panels in flpRules by position. _widgetFullPath is
' set only by the Load handler, and both widget writes and the OBS source URI rely on it.
Imports WotStreamPlus.Services

Namespace Controls
''' <summary>
''' Versus battle tracker panel.
''' Hosts team-mode selector, best-of-N input, field selector,
''' win rules, player lists, start controls, and the round log.
'''
''' Each scored round updates the round log, the score display and the HTML widget;
''' in OBS output mode the score is also pushed to OBS in the background.
''' BtnStop_Click calls processor.Stop() and then DetachProcessor().
''' </summary>
Public Class VersusControl
    Inherits UserControl

    ' ── State ─────────────────────────────────────────────────────────────────
    Private _isRunning As Boolean = False
    ''' <summary>
    ''' Never Nothing, because SetWotInstallPath maps Nothing to an empty string; it is copied into
    ''' every config built for a run.
    ''' </summary>
    Private _wotInstallPath As String = String.Empty
    ''' <summary>
    ''' Nothing while idle. Each Start replaces it, and Stop or session completion detaches,
    ''' disposes and clears it.
    ''' </summary>
    Private _processor As VersusProcessor
    Private _obs As ObsService
    ''' <summary>
    ''' Kept in step with the two output radio buttons; it is read at start, on every round and at
    ''' session end.
    ''' </summary>
    Private _outputMode As TrackerOutputMode = TrackerOutputMode.HtmlWidget
    ''' <summary>
    ''' Nothing until the Load handler runs.
    ''' </summary>
    Private _widgetFullPath As String
    ''' <summary>
    ''' Ordered rules; after every RebuildRuleRows, rule i is shown by the i-th row panel in
    ''' flpRules, which is how row clicks map back to a rule.
    ''' </summary>
    Private ReadOnly _rules As New List(Of VersusRule)
    ''' <summary>
    ''' -1 means no rule is selected; removals clamp it back below _rules.Count.
    ''' </summary>
    Private _selectedRuleIndex As Integer = -1
    ' Rolling log of completed rounds (newest first)
    Private ReadOnly _roundLog As New List(Of VersusRoundResult)

    ' ── Constructor ───────────────────────────────────────────────────────────

    Public Sub New()
        InitializeComponent()

        ' Every event hookup is done here, while path, fonts and saved settings wait for the Load
        ' handler.
        AddHandler btnStart.Click, AddressOf BtnStart_Click
        AddHandler btnStop.Click, AddressOf BtnStop_Click
        AddHandler rbOutputObs.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler rbOutputHtml.CheckedChanged, AddressOf OnOutputModeChanged
        AddHandler btnCopyPath.Click, AddressOf BtnCopyPath_Click
        AddHandler btnAddSideA.Click, AddressOf BtnAddSideA_Click
        AddHandler btnRemSideA.Click, AddressOf BtnRemSideA_Click
        AddHandler btnAddSideB.Click, AddressOf BtnAddSideB_Click
        AddHandler btnRemSideB.Click, AddressOf BtnRemSideB_Click
        AddHandler btnAddNewRule.Click, AddressOf BtnAddNewRule_Click
        AddHandler btnAddField.Click, AddressOf BtnAddField_Click
        AddHandler btnRemoveRule.Click, AddressOf BtnRemoveRule_Click
        AddHandler btnRuleUp.Click, AddressOf BtnRuleUp_Click
        AddHandler btnRuleDown.Click, AddressOf BtnRuleDown_Click
        AddHandler chkUsePoints.CheckedChanged, AddressOf OnUsePointsChanged
        AddHandler flpRules.SizeChanged, AddressOf OnFlpRulesSizeChanged
        AddHandler Me.Load, AddressOf VersusControl_Load
        AddHandler btnVersusHelp.Click, AddressOf BtnVersusHelp_Click

        ' Filled here so the picker already has items when ApplyLocalizedText rebuilds it during
        ' Load and restores the selection.
        PopulateFieldPicker()
    End Sub

    ''' <summary>
    ''' Order matters: the font picker must be filled before LoadSavedConfig, because saved font
    ''' choices are matched against its items and would be ignored on an empty list.
    ''' </summary>
    Private Sub VersusControl_Load(sender As Object, e As EventArgs)
        _widgetFullPath = System.IO.Path.Combine(AppPaths.WritableDir, "versus-widget.html")
        txtWidgetPath.Text = _widgetFullPath
        ApplyLocalizedText()
        UpdateControlsState()
        PopulateFontPicker()
        LoadSavedConfig()
    End Sub

    ''' <summary>
    ''' Fills both font pickers; the selected items are later read by BuildCurrentConfig and
    ''' WriteWidget.
    ''' </summary>
    Private Sub PopulateFontPicker()
        ' Font family dropdown — all installed families
        cmbFontFamily.BeginUpdate()
        cmbFontFamily.Items.Clear()
        For Each fam As FontFamily In FontFamily.Families
            cmbFontFamily.Items.Add(fam.Name)
        Next
        cmbFontFamily.EndUpdate()
        ' Default to Segoe UI if present, otherwise first item
        Dim defaultFont = cmbFontFamily.FindStringExact("Segoe UI")
        cmbFontFamily.SelectedIndex = If(defaultFont >= 0, defaultFont, 0)

        ' Font size dropdown
        cmbFontSize.Items.Clear()
        For Each sz In {12, 14, 16, 18, 20, 24, 28, 32, 36, 40}
            cmbFontSize.Items.Add(sz)
        Next
        ' Default to 28 if present, otherwise index 6
        Dim defaultSize = cmbFontSize.FindStringExact("28")
        ' Items are integers but are matched by display text, so "28" finds index 6 in
        ' 12,14,16,18,20,24,28; the fallback 6 is that same entry.
        cmbFontSize.SelectedIndex = If(defaultSize >= 0, defaultSize, 6)
    End Sub

    ' ── Public interface ──────────────────────────────────────────────────────

    Public Sub SetWotInstallPath(path As String)
        ' Nothing becomes an empty string so configs never carry a null path.
        _wotInstallPath = If(path, String.Empty)
    End Sub

    ''' <summary>
    ''' May be Nothing; every OBS path checks for that before use.
    ''' </summary>
    Public Sub SetObsService(obs As ObsService)
        _obs = obs
    End Sub

    ''' <summary>
    ''' Applies localised strings to all labels and buttons.
    ''' Column headers in lvwLog are set once in InitializeComponent and do not change.
    ''' </summary>
    Public Sub ApplyLocalizedText()
        lblSideATitle.Text = My.Resources.Strings.Versus_SideA
        lblSideBTitle.Text = My.Resources.Strings.Versus_SideB
        lblWinRulesTitle.Text = My.Resources.Strings.Versus_WinRules
        btnAddNewRule.Text = My.Resources.Strings.Versus_AddRule
        btnAddField.Text = My.Resources.Strings.Versus_AddField
        btnRemoveRule.Text = My.Resources.Strings.Versus_RemoveRule
        chkUsePoints.Text = My.Resources.Strings.Versus_UsePoints
        lblBestOf.Text = My.Resources.Strings.Versus_BestOf
        lblLogHeader.Text = My.Resources.Strings.Versus_BattleLog
        btnStart.Text = My.Resources.Strings.Ladder_Start
        btnStop.Text = My.Resources.Strings.Ladder_Stop
        rbMode1v1.Text = "1 vs 1"
        rbModeTeam.Text = My.Resources.Strings.Versus_TeamMode
        btnCopyPath.Text = My.Resources.Strings.Versus_CopyPath
        ' Sizes the button to its localised text plus 16 px of padding, never narrower than 50 px.
        btnCopyPath.Width = Math.Max(50, TextRenderer.MeasureText(btnCopyPath.Text, btnCopyPath.Font).Width + 16)
        lblFontFamily.Text = My.Resources.Strings.Versus_FontFamily
        lblFontSize.Text = My.Resources.Strings.Versus_FontSize
        lblKillMult.Text = My.Resources.Strings.Versus_KillMult
        ' Lays out label, box, label, box left to right from each control's right edge, then sizes
        ' the panel to end 4 px past the last box.
        nudKillMult.Left = lblKillMult.Right + 4
        lblWinMult.Text = My.Resources.Strings.Versus_WinMult
        lblWinMult.Left = nudKillMult.Right + 8
        nudWinMult.Left = lblWinMult.Right + 4
        pnlMultipliers.Width = nudWinMult.Right + 4
        ' Rebuild field picker, keeping the current selection
        Dim savedIndex = cmbFieldPicker.SelectedIndex
        PopulateFieldPicker()
        If savedIndex >= 0 AndAlso savedIndex < cmbFieldPicker.Items.Count Then cmbFieldPicker.SelectedIndex = savedIndex
        ' Refresh rule row labels to reflect current locale
        RebuildRuleRows()
    End Sub

    ' ── Initialization ────────────────────────────────────────────────────────

    Private Sub PopulateFieldPicker()
        cmbFieldPicker.Items.Clear()
        ' One item per enum value, in declaration order.
        For Each f In [Enum].GetValues(GetType(VersusField))
            cmbFieldPicker.Items.Add(New VersusFieldItem(CType(f, VersusField)))
        Next
        If cmbFieldPicker.Items.Count > 0 Then cmbFieldPicker.SelectedIndex = 0
    End Sub

    Private Function GetSelectedField() As VersusField?
        Dim item = TryCast(cmbFieldPicker.SelectedItem, VersusFieldItem)
        ' The cast keeps the result nullable; without it Nothing would become the enum's zero
        ' value instead of "no selection".
        Return If(item IsNot Nothing, item.Field, CType(Nothing, VersusField?))
    End Function

    ''' <summary>
    ''' Restores the last saved setup; if nothing is saved, the defaults from Load stay.
    ''' </summary>
    Private Sub LoadSavedConfig()
        Dim saved = VersusConfigStore.Load()
        If saved Is Nothing Then Return
        rbMode1v1.Checked = (saved.Mode = 0)
        rbModeTeam.Checked = (saved.Mode = 1)
        ' Saved counts below 1 become 1.
        nudBestOf.Value = Math.Max(1, saved.BestOfN)
        chkUsePoints.Checked = saved.UsePoints
        ' Clamps into 0..Maximum through Double, so a saved -2 becomes 0 and an oversized value
        ' becomes the box's Maximum.
        nudKillMult.Value = CType(Math.Min(CDbl(nudKillMult.Maximum), Math.Max(0, saved.KillMultiplier)), Decimal)
        nudWinMult.Value = CType(Math.Min(CDbl(nudWinMult.Maximum), Math.Max(0, saved.WinMultiplier)), Decimal)
        ' Set directly because CheckedChanged fires only when the value actually changes, so the
        ' handler may not run.
        pnlMultipliers.Visible = saved.UsePoints
        ' OutputMode: 0=Obs, 1=Widget
        _outputMode = If(saved.OutputMode = 0, TrackerOutputMode.Obs, TrackerOutputMode.HtmlWidget)
        ' Setting these raises OnOutputModeChanged, which derives the same mode again.
        rbOutputObs.Checked = (_outputMode = TrackerOutputMode.Obs)
        rbOutputHtml.Checked = (_outputMode = TrackerOutputMode.HtmlWidget)
        ' Only set SideAName/SideBName if the saved value is non-empty (designer defaults are "Side A"/"Side B")
        If Not String.IsNullOrEmpty(saved.SideAName) Then txtSideAName.Text = saved.SideAName
        If Not String.IsNullOrEmpty(saved.SideBName) Then txtSideBName.Text = saved.SideBName
        ' Font
        If Not String.IsNullOrEmpty(saved.FontFamily) Then
            ' A saved family that is no longer installed is ignored and the default chosen in Load
            ' stays.
            Dim fi = cmbFontFamily.FindStringExact(saved.FontFamily)
            If fi >= 0 Then cmbFontFamily.SelectedIndex = fi
        End If
        If saved.FontSize > 0 Then
            ' Matched by text, so a saved size outside the fixed list, such as 22, is ignored.
            Dim si = cmbFontSize.FindStringExact(saved.FontSize.ToString())
            If si >= 0 Then cmbFontSize.SelectedIndex = si
        End If
        lstSideA.Items.Clear()
        For Each psName In saved.SideAPlayers
            lstSideA.Items.Add(psName)
        Next
        lstSideB.Items.Clear()
        For Each psName In saved.SideBPlayers
            lstSideB.Items.Add(psName)
        Next
        ' Rules and their rows are cleared together so the index mapping starts empty.
        _rules.Clear()
        flpRules.Controls.Clear()
        _selectedRuleIndex = -1
        For Each savedRule In saved.Rules
            Dim r As New VersusRule()
            For Each f In savedRule.Fields
                ' Stored field numbers not defined in the enum are dropped; a rule with no fields
                ' left is skipped entirely, so row numbers stay contiguous.
                If [Enum].IsDefined(GetType(VersusField), f) Then
                    r.Fields.Add(CType(f, VersusField))
                End If
            Next
            If r.Fields.Count > 0 Then
                _rules.Add(r)
                ' The row is built for the rule just added, so its label number is Count, e.g.
                ' "3:" for the third kept rule.
                flpRules.Controls.Add(BuildRuleRowPanel(_rules.Count - 1))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Snapshots the current control values; the 1v1 radio maps to PlayerVsPlayer and anything else
    ''' to TeamVsTeam.
    ''' </summary>
    Private Function BuildCurrentConfig() As VersusConfig
        Dim cfg As New VersusConfig With {
            .WotInstallPath = _wotInstallPath,
            .Mode = If(rbMode1v1.Checked, VersusMode.PlayerVsPlayer, VersusMode.TeamVsTeam),
            .BestOfN = CInt(nudBestOf.Value),
            .UsePoints = chkUsePoints.Checked,
            .KillMultiplier = CDbl(nudKillMult.Value),
            .WinMultiplier = CDbl(nudWinMult.Value),
            .SideAName = txtSideAName.Text,
            .SideBName = txtSideBName.Text,
            .FontFamily = If(cmbFontFamily.SelectedItem IsNot Nothing, cmbFontFamily.SelectedItem.ToString(), ""),
            .FontSize = If(cmbFontSize.SelectedItem IsNot Nothing, CInt(cmbFontSize.SelectedItem), 0)
        }
        For Each player In lstSideA.Items
            cfg.SideAPlayers.Add(player.ToString())
        Next
        For Each player In lstSideB.Items
            cfg.SideBPlayers.Add(player.ToString())
        Next
        cfg.Rules.AddRange(_rules)
        Return cfg
    End Function

    ''' <summary>
    ''' Output mode is passed separately because BuildCurrentConfig does not set it.
    ''' </summary>
    Private Sub SaveConfig()
        ' Persists current UI state. OutputMode: 0=Obs, 1=Widget.
        VersusConfigStore.Save(BuildCurrentConfig(), If(_outputMode = TrackerOutputMode.Obs, 0, 1))
    End Sub

    ' ── Player list event handlers ────────────────────────────────────────────

    Private Sub BtnAddSideA_Click(sender As Object, e As EventArgs)
        Using dlg As New AddPlayerForm()
            ' A name is added only on OK with non-blank text; names already present on either side
            ' are not filtered.
            If dlg.ShowDialog(Me) = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(dlg.PlayerName) Then
                lstSideA.Items.Add(dlg.PlayerName)
            End If
        End Using
    End Sub

    Private Sub BtnRemSideA_Click(sender As Object, e As EventArgs)
        ' Does nothing when no player is selected.
        If lstSideA.SelectedIndex >= 0 Then lstSideA.Items.RemoveAt(lstSideA.SelectedIndex)
    End Sub

    Private Sub BtnAddSideB_Click(sender As Object, e As EventArgs)
        Using dlg As New AddPlayerForm()
            If dlg.ShowDialog(Me) = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(dlg.PlayerName) Then
                lstSideB.Items.Add(dlg.PlayerName)
            End If
        End Using
    End Sub

    Private Sub BtnRemSideB_Click(sender As Object, e As EventArgs)
        If lstSideB.SelectedIndex >= 0 Then lstSideB.Items.RemoveAt(lstSideB.SelectedIndex)
    End Sub

    ' ── Rule event handlers ───────────────────────────────────────────────────

    ''' <summary>
    ''' Builds a single rule row panel at the given index:
    ''' a numbered label with the rule text and a × button that deletes the rule.
    ''' </summary>
    Private Function BuildRuleRowPanel(index As Integer) As Panel
        ' Keep a small margin inside the rules panel
        Dim rowWidth = Math.Max(200, flpRules.ClientSize.Width - 4)
        Dim p As New Panel With {
            .Size = New Size(rowWidth, 28),
            .Margin = New Padding(0, 0, 0, 2),
            .Tag = "rule-row",
            .Cursor = Cursors.Hand
            }
        Dim lblText As New Label With {
            .Text = $"{index + 1}: {_rules(index).GetDisplayText()}",
            .Location = New Point(4, 6),
            .Size = New Size(rowWidth - 56, 18),
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right,
            .Tag = "label"
        }
        Dim btnDelRule As New Button With {
            .Text = "×",
            .Size = New Size(26, 22),
            .Anchor = AnchorStyles.Right Or AnchorStyles.Top,
            .Location = New Point(rowWidth - 28, 3),
            .Font = New Font(Me.Font.FontFamily, 7.5F)
        }
        AddHandler btnDelRule.Click, AddressOf OnRuleRowDeleteClick
        p.Controls.Add(lblText)
        p.Controls.Add(btnDelRule)
        ' Clicking the panel or its label selects the row; the × button only deletes.
        AddHandler p.Click, AddressOf OnRuleRowClick
        AddHandler lblText.Click, AddressOf OnRuleRowClick
        Return p
    End Function

    ''' <summary>
    ''' Re-distributes the flpRules ClientSize.Width to all existing row panels.
    ''' </summary>
    Private Sub OnFlpRulesSizeChanged(sender As Object, e As EventArgs)
        ' These constants must match BuildRuleRowPanel (200 minimum, 4 px margin, 56 px reserved,
        ' button at width − 28), or resized rows would differ from freshly built ones.
        Const minWidth As Integer = 200
        Dim clientW As Integer = flpRules.ClientSize.Width
        Dim newWidth = Math.Max(minWidth, clientW - 4)
        For Each ctrl As Control In flpRules.Controls
            Dim p = TryCast(ctrl, Panel)
            ' Non-panel children of flpRules are skipped.
            If p Is Nothing Then Continue For
            p.Width = newWidth
            For Each c As Control In p.Controls
                Dim lbl = TryCast(c, Label)
                If lbl IsNot Nothing Then
                    If "label".Equals(lbl.Tag?.ToString()) Then lbl.Width = newWidth - 56
                Else
                    Dim btn = TryCast(c, Button)
                    If btn IsNot Nothing Then
                        btn.Left = newWidth - 28
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>Rebuilds all rule row panels from scratch and keeps selection valid.</summary>
    Private Sub RebuildRuleRows()
        ' Layout is suspended so adding many rows triggers a single relayout.
        flpRules.SuspendLayout()
        flpRules.Controls.Clear()
        For i = 0 To _rules.Count - 1
            flpRules.Controls.Add(BuildRuleRowPanel(i))
        Next
        ' Example: three rules with index 2 selected; after one is removed the count is 2, so the
        ' index becomes 1, and with no rules it becomes -1.
        If _selectedRuleIndex >= _rules.Count Then _selectedRuleIndex = _rules.Count - 1
        HighlightSelectedRule()
        flpRules.ResumeLayout()
    End Sub

    Private Sub HighlightSelectedRule()
        For i = 0 To flpRules.Controls.Count - 1
            Dim p = TryCast(flpRules.Controls(i), Panel)
            If p IsNot Nothing Then
                ' Row position equals rule index because rows are always rebuilt in rule order;
                ' only the selected row gets the translucent blue tint.
                p.BackColor = If(i = _selectedRuleIndex,
                    Color.FromArgb(50, 100, 140, 200),
                    Color.Transparent)
            End If
        Next
    End Sub

    ''' <summary>Clicking a rule row selects it.</summary>
    Private Sub OnRuleRowClick(sender As Object, e As EventArgs)
        Dim ctrl = TryCast(sender, Control)
        If ctrl Is Nothing Then Return
        ' The sender is either the row panel or its label, whose parent is the row panel.
        Dim container = If(TypeOf ctrl Is Panel, CType(ctrl, Panel), TryCast(ctrl.Parent, Panel))
        If container Is Nothing Then Return
        ' IndexOf gives -1 if the panel is no longer in flpRules, which clears the selection.
        _selectedRuleIndex = flpRules.Controls.IndexOf(container)
        HighlightSelectedRule()
    End Sub

    ''' <summary>× delete button on a rule row — removes that rule.</summary>
    Private Sub OnRuleRowDeleteClick(sender As Object, e As EventArgs)
        Dim btn = TryCast(sender, Button)
        If btn Is Nothing Then Return
        Dim container = TryCast(btn.Parent, Panel)
        If container Is Nothing Then Return
        ' The row's position in flpRules identifies the rule; the range check guards against a
        ' stale row.
        Dim idx = flpRules.Controls.IndexOf(container)
        If idx >= 0 AndAlso idx < _rules.Count Then
            _rules.RemoveAt(idx)
            If _selectedRuleIndex >= _rules.Count Then _selectedRuleIndex = _rules.Count - 1
            RebuildRuleRows()
        End If
    End Sub

    Private Sub BtnAddNewRule_Click(sender As Object, e As EventArgs)
        Dim sel = GetSelectedField()
        If sel Is Nothing Then Return
        Dim newRule As New VersusRule()
        newRule.Fields.Add(sel.Value)
        _rules.Add(newRule)
        ' The new rule becomes selected, so Add Field then extends it.
        _selectedRuleIndex = _rules.Count - 1
        RebuildRuleRows()
    End Sub

    Private Sub BtnAddField_Click(sender As Object, e As EventArgs)
        ' Appends the picked field to the selected rule (nothing happens if none is selected)
        If _selectedRuleIndex < 0 OrElse _selectedRuleIndex >= _rules.Count Then Return
        Dim sel = GetSelectedField()
        If sel Is Nothing Then Return
        ' The picked field is appended even if the rule already contains it.
        _rules(_selectedRuleIndex).Fields.Add(sel.Value)
        RebuildRuleRows()
    End Sub

    Private Sub BtnRemoveRule_Click(sender As Object, e As EventArgs)
        If _selectedRuleIndex < 0 OrElse _selectedRuleIndex >= _rules.Count Then Return
        _rules.RemoveAt(_selectedRuleIndex)
        If _selectedRuleIndex >= _rules.Count Then _selectedRuleIndex = _rules.Count - 1
        RebuildRuleRows()
    End Sub

    Private Sub BtnRuleUp_Click(sender As Object, e As EventArgs)
        ' The top rule (index 0) cannot move up. Example: selection 2 swaps with 1 and the
        ' selection follows to 1.
        If _selectedRuleIndex <= 0 OrElse _selectedRuleIndex >= _rules.Count Then Return
        Dim temp = _rules(_selectedRuleIndex)
        _rules(_selectedRuleIndex) = _rules(_selectedRuleIndex - 1)
        _rules(_selectedRuleIndex - 1) = temp
        _selectedRuleIndex -= 1
        RebuildRuleRows()
    End Sub

    Private Sub BtnRuleDown_Click(sender As Object, e As EventArgs)
        ' The last rule cannot move down; otherwise it swaps with the next rule and the selection
        ' follows.
        If _selectedRuleIndex < 0 OrElse _selectedRuleIndex >= _rules.Count - 1 Then Return
        Dim temp = _rules(_selectedRuleIndex)
        _rules(_selectedRuleIndex) = _rules(_selectedRuleIndex + 1)
        _rules(_selectedRuleIndex + 1) = temp
        _selectedRuleIndex += 1
        RebuildRuleRows()
    End Sub

    ' ── Settings event handlers ───────────────────────────────────────────────

    Private Sub OnUsePointsChanged(sender As Object, e As EventArgs)
        ' Only visibility changes; the multiplier values are still saved and passed to the
        ' processor when hidden.
        pnlMultipliers.Visible = chkUsePoints.Checked
    End Sub

    Private Sub OnOutputModeChanged(sender As Object, e As EventArgs)
        ' Both radio buttons raise this event, and each call yields the same result.
        _outputMode = If(rbOutputObs.Checked, TrackerOutputMode.Obs, TrackerOutputMode.HtmlWidget)
    End Sub

    ' ── Start / Stop ──────────────────────────────────────────────────────────

    Private Async Sub BtnStart_Click(sender As Object, e As EventArgs)
        ' Requires at least one player on either side; one empty side is allowed.
        If lstSideA.Items.Count = 0 AndAlso lstSideB.Items.Count = 0 Then
            lblStatus.Text = "Add players to at least one side."
            Return
        End If
        ' Saved before the run so the setup survives even if the run is never stopped normally.
        SaveConfig()
        Dim cfg = BuildCurrentConfig()
        ' A leftover processor is unsubscribed before disposal so its events cannot reach this
        ' control.
        If _processor IsNot Nothing Then
            DetachProcessor()
            _processor.Dispose()
        End If
        _processor = New VersusProcessor(cfg)
        AttachProcessor()
        ' Log and list are emptied before the processor starts so the first round lands in an
        ' empty log.
        _roundLog.Clear()
        lvwLog.Items.Clear()
        _isRunning = True
        UpdateControlsState()
        lblStatus.Text = ""
        UpdateScoreDisplay(0, 0)
        ' Write initial widget (0-0)
        WriteWidget(0, 0, New List(Of VersusRoundResult)().AsReadOnly())
        ' OBS is used only when a host is configured. If connecting fails, source setup is skipped
        ' and tracking still starts. Later pushes check IsConnected again.
        ' Stop, or Stop and Start again, may be clicked while OBS is awaited: only the processor
        ' made by this click is started, and only while it is still the current one.
        Dim processor = _processor
        ' OBS is only touched in OBS mode, with a service set and a non-empty host setting.
        If _outputMode = TrackerOutputMode.Obs AndAlso _obs IsNot Nothing AndAlso Not String.IsNullOrEmpty(My.Settings.ObsHost) Then
            If Not _obs.IsConnected Then Await _obs.ConnectAsync()
            If _obs.IsConnected Then Await _obs.EnsureVersusSourceAsync(New Uri(_widgetFullPath).AbsoluteUri)
        End If
        ' If Stop cleared _processor during the awaits, this comparison is false and the processor
        ' is not started.
        If processor Is _processor Then processor.Start()
    End Sub

    Private Sub BtnStop_Click(sender As Object, e As EventArgs)
        ' Order: stop the processor, unsubscribe while _processor is still set, dispose, then
        ' clear the field.
        If _processor IsNot Nothing Then
            _processor.Stop()
            DetachProcessor()
            _processor.Dispose()
            _processor = Nothing
        End If
        _isRunning = False
        ' Unlike session completion, Stop wipes the log and resets the score to 0:0.
        lvwLog.Items.Clear()
        _roundLog.Clear()
        UpdateControlsState()
        UpdateScoreDisplay(0, 0)
        SaveConfig()
    End Sub

    ''' <summary>
    ''' Must be paired with DetachProcessor on the same instance before _processor is replaced or
    ''' cleared.
    ''' </summary>
    Private Sub AttachProcessor()
        AddHandler _processor.RoundProcessed, AddressOf OnRoundProcessed
        AddHandler _processor.SessionCompleted, AddressOf OnSessionCompleted
        AddHandler _processor.LogMessage, AddressOf OnProcessorLog
        AddHandler _processor.StatusChanged, AddressOf OnProcessorStatus
    End Sub

    ''' <summary>
    ''' Reads the _processor field, so it must run while that field still holds the processor that
    ''' was attached.
    ''' </summary>
    Private Sub DetachProcessor()
        RemoveHandler _processor.RoundProcessed, AddressOf OnRoundProcessed
        RemoveHandler _processor.SessionCompleted, AddressOf OnSessionCompleted
        RemoveHandler _processor.LogMessage, AddressOf OnProcessorLog
        RemoveHandler _processor.StatusChanged, AddressOf OnProcessorStatus
    End Sub

    ' ── Event sinks ───────────────────────────────────────────────────────────

    ''' <summary>Runs on the UI thread for each scored round.</summary>
    Private Sub OnRoundProcessed(result As VersusRoundResult)
        If InvokeRequired Then
            ' BeginInvoke queues the call without making the processor's thread wait for the UI.
            BeginInvoke(CType(AddressOf OnRoundProcessed, Action(Of VersusRoundResult)), result)
            Return
        End If

        ' Newest round first, matching the list view row inserted at index 0.
        _roundLog.Insert(0, result)

        Dim winnerText As String
        Select Case result.Winner
            Case VersusSide.SideA
                winnerText = "A"
            Case VersusSide.SideB
                winnerText = "B"
            Case Else
                ' Any result other than a win for either side is shown as "=".
                winnerText = "="
        End Select
        Dim item As New ListViewItem(result.MapName)
        ' F0 rounds to a whole number, e.g. 1234.6 shows as "1235".
        item.SubItems.Add(result.SideAScore.ToString("F0"))
        item.SubItems.Add(result.SideBScore.ToString("F0"))
        item.SubItems.Add(winnerText)
        ' Running wins after this round, e.g. "2:1".
        item.SubItems.Add($"{result.SideAWins}:{result.SideBWins}")
        lvwLog.Items.Insert(0, item)
        UpdateScoreDisplay(result.SideAWins, result.SideBWins)

        ' Widget: update with current score and all rounds
        WriteWidget(result.SideAWins, result.SideBWins, _roundLog.AsReadOnly())

        ' OBS: in OBS output mode and when connected, update browser source
        If _outputMode = TrackerOutputMode.Obs AndAlso _obs IsNot Nothing AndAlso _obs.IsConnected Then
            ' The DTO is built here on the UI thread because it reads controls; only the push
            ' itself runs on the thread pool, and its task is not awaited.
            Dim dto = BuildDto(result.SideAWins, result.SideBWins)
            dto.LastWinner = winnerText
            Task.Run(Async Function()
                         Await _obs.PushVersusAsync(dto)
                     End Function)
        End If
    End Sub

    ''' <summary>Runs on the UI thread when the match concludes.</summary>
    Private Sub OnSessionCompleted(winner As VersusSide, sideAWins As Integer, sideBWins As Integer)
        If InvokeRequired Then
            BeginInvoke(CType(AddressOf OnSessionCompleted, Action(Of VersusSide, Integer, Integer)),
                        winner, sideAWins, sideBWins)
            Return
        End If

        ' Any winner value other than SideA shows side B's name.
        Dim winnerName As String = If(winner = VersusSide.SideA, txtSideAName.Text, txtSideBName.Text)
        lblStatus.Text = $"{winnerName} wins the match! ({sideAWins}:{sideBWins})"
        _isRunning = False
        ' Same teardown as Stop, but the log and final score stay visible.
        If _processor IsNot Nothing Then
            DetachProcessor()
            _processor.Dispose()
            _processor = Nothing
        End If
        UpdateControlsState()
        SaveConfig()

        ' OBS: final push on session complete
        If _outputMode = TrackerOutputMode.Obs AndAlso _obs IsNot Nothing AndAlso _obs.IsConnected Then
            Dim dto = BuildDto(sideAWins, sideBWins)
            ' Marks the final push so it carries the match result and the winner's display name.
            dto.SessionDone = True
            dto.SessionWinner = winnerName
            Task.Run(Async Function()
                         Await _obs.PushVersusAsync(dto)
                     End Function)
        End If
    End Sub

    Private Sub OnProcessorLog(message As String)
        If InvokeRequired Then
            BeginInvoke(CType(AddressOf OnProcessorLog, Action(Of String)), message)
            Return
        End If
        ' Each processor message replaces the previous status text.
        lblStatus.Text = message
    End Sub

    ''' <summary>
    ''' Status strings are received but not displayed.
    ''' </summary>
    Private Sub OnProcessorStatus(status As String)
    End Sub

    ' ── Widget output ─────────────────────────────────────────────────────────

    ''' <summary>Writes the current widget HTML file with updated score and round log.</summary>
    Private Sub WriteWidget(sideAWins As Integer,
                            sideBWins As Integer,
                            rounds As IReadOnlyList(Of VersusRoundResult))
        ' The mode text, fonts, names and best-of are read from live controls; they stay fixed
        ' during a run because UpdateControlsState locks them.
        Dim modeStr As String = If(rbMode1v1.Checked, "1v1", "Team")
        Dim fontFam As String = If(cmbFontFamily.SelectedItem IsNot Nothing, cmbFontFamily.SelectedItem.ToString(), "")
        Dim fontSz As Integer = If(cmbFontSize.SelectedItem IsNot Nothing, CInt(cmbFontSize.SelectedItem), 0)
        VersusHtmlWriter.Write(
            txtSideAName.Text, txtSideBName.Text,
            sideAWins, sideBWins,
            CInt(nudBestOf.Value), modeStr, rounds,
            _widgetFullPath, fontFam, fontSz,
            My.Resources.Strings.Versus_Decider,
            My.Resources.Strings.Versus_MatchPoint)
    End Sub

    ' ── Help ─────────────────────────────────────────────────────────────────

    Private Sub BtnVersusHelp_Click(sender As Object, e As EventArgs)
        ' Built on the fly and disposed when the Using block ends after the modal dialog closes.
        Using dlg As New System.Windows.Forms.Form()
            dlg.Text = My.Resources.Strings.Help_Versus_Title
            dlg.Size = New System.Drawing.Size(620, 540)
            dlg.MinimumSize = New System.Drawing.Size(400, 300)
            dlg.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            dlg.ShowInTaskbar = False

            Dim txt As New System.Windows.Forms.TextBox()
            txt.Multiline = True
            txt.ReadOnly = True
            txt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            txt.Dock = System.Windows.Forms.DockStyle.Fill
            txt.Font = New System.Drawing.Font("Segoe UI", 9.5F)
            txt.BackColor = System.Drawing.SystemColors.Window
            txt.Text = My.Resources.Strings.Help_Versus_Body
            dlg.Controls.Add(txt)

            dlg.ShowDialog(Me)
        End Using
    End Sub

    ' ── OBS helpers ───────────────────────────────────────────────────────────

    ''' <summary>Builds a VersusObsDto from live control values + current scores.</summary>
    Private Function BuildDto(sideAWins As Integer, sideBWins As Integer) As VersusObsDto
        ' Callers fill in LastWinner or the session fields after building it.
        Return New VersusObsDto With {
            .SideALabel = txtSideAName.Text,
            .SideBLabel = txtSideBName.Text,
            .SideAWins = sideAWins,
            .SideBWins = sideBWins,
            .BestOfN = CInt(nudBestOf.Value),
            .Mode = If(rbMode1v1.Checked, "1v1", "team")
        }
    End Function

    ' ── UI helpers ────────────────────────────────────────────────────────────

    Private Sub UpdateScoreDisplay(sideAWins As Integer, sideBWins As Integer)
        lblScore.Text = $"A: {sideAWins} — B: {sideBWins}"
    End Sub

    Private Sub BtnCopyPath_Click(sender As Object, e As EventArgs)
        Try
            ' Clipboard failures, such as another process holding the clipboard, are swallowed and
            ' nothing is copied.
            System.Windows.Forms.Clipboard.SetText(_widgetFullPath)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Locks every setup input while running so the widget and OBS output keep matching the config
    ''' the processor got.
    ''' </summary>
    Private Sub UpdateControlsState()
        Dim running As Boolean = _isRunning
        rbMode1v1.Enabled = Not running
        rbModeTeam.Enabled = Not running
        nudBestOf.Enabled = Not running
        lstSideA.Enabled = Not running
        lstSideB.Enabled = Not running
        btnAddSideA.Enabled = Not running
        btnRemSideA.Enabled = Not running
        btnAddSideB.Enabled = Not running
        btnRemSideB.Enabled = Not running
        flpRules.Enabled = Not running
        cmbFieldPicker.Enabled = Not running
        btnAddNewRule.Enabled = Not running
        btnAddField.Enabled = Not running
        btnRemoveRule.Enabled = Not running
        btnRuleUp.Enabled = Not running
        btnRuleDown.Enabled = Not running
        chkUsePoints.Enabled = Not running
        nudKillMult.Enabled = Not running
        nudWinMult.Enabled = Not running
        rbOutputObs.Enabled = Not running
        rbOutputHtml.Enabled = Not running
        ' Names are made read-only rather than disabled, so they stay readable while locked.
        txtSideAName.ReadOnly = running
        txtSideBName.ReadOnly = running
        cmbFontFamily.Enabled = Not running
        cmbFontSize.Enabled = Not running
        btnStart.Enabled = Not running
        ' Stop is the only control enabled solely while running.
        btnStop.Enabled = running
    End Sub

End Class
End Namespace

' Runs a best-of-N head-to-head between two named groups of players on top of the battle poller
' base. The constructor merges both rosters into the poller's squad settings, and each processed
' battle is reduced to aggregated stats per side. Those stats are scored either by points or by
' ordered rules, and the round is credited to one side and reported through RoundProcessed. The
' win counters persist across rounds until Start resets them. Once either side holds a majority of
' BestOfN, SessionCompleted fires and polling stops.
Namespace Services

Public Class VersusProcessor
    Inherits BattlePollerBase

    Private ReadOnly _versusConfig As VersusConfig
    ''' <summary>
    ''' Names match case-insensitively. A name present in both sets is always credited to side A,
    ''' because the side A check runs first in both processing modes.
    ''' </summary>
    Private ReadOnly _sideASet As HashSet(Of String)
    Private ReadOnly _sideBSet As HashSet(Of String)

    Private _sideAWins As Integer
    Private _sideBWins As Integer

    Public Event RoundProcessed(result As VersusRoundResult)
    Public Event SessionCompleted(winner As VersusSide,
                                  sideAWins As Integer,
                                  sideBWins As Integer)

    Public ReadOnly Property SideAWins As Integer
        Get
            Return _sideAWins
        End Get
    End Property

    Public ReadOnly Property SideBWins As Integer
        Get
            Return _sideBWins
        End Get
    End Property

    Public Sub New(cfg As VersusConfig)
        ' The base is built before _versusConfig is assigned, so BuildPollerConfig is Shared and
        ' reads cfg directly.
        MyBase.New(BuildPollerConfig(cfg))
        _versusConfig = cfg
        _sideASet = New HashSet(Of String)(cfg.SideAPlayers, StringComparer.OrdinalIgnoreCase)
        _sideBSet = New HashSet(Of String)(cfg.SideBPlayers, StringComparer.OrdinalIgnoreCase)
    End Sub

    ' ── Control ───────────────────────────────────────────────────────────────

    Public Overrides Sub Start()
        ' Counters are cleared before the base starts polling, so a restarted session counts from
        ' zero.
        _sideAWins = 0
        _sideBWins = 0
        MyBase.Start()
    End Sub

    ' ── Battle processing ─────────────────────────────────────────────────────

    Protected Overrides Sub OnBattleProcessed(battle As BattleData)
        Dim sideA As New VersusAggStats()
        Dim sideB As New VersusAggStats()

        If _versusConfig.Mode = VersusMode.PlayerVsPlayer Then
            ProcessPlayerVsPlayer(battle, sideA, sideB)
        Else
            ProcessTeamVsTeam(battle, sideA, sideB)
        End If

        ' A battle with neither side present is dropped before any win is counted or any event is
        ' raised.
        If Not sideA.HasData AndAlso Not sideB.HasData Then
            RaiseLog("Versus: no matching players in this battle, skipping.")
            Return
        End If

        Dim scoreA As Double = 0
        Dim scoreB As Double = 0
        Dim winner As VersusSide

        ' In points mode both scores come from CalcPoints. Otherwise ApplyRules fills scoreA and
        ' scoreB by reference.
        If _versusConfig.UsePoints Then
            scoreA = CalcPoints(sideA)
            scoreB = CalcPoints(sideB)
            winner = CompareScores(scoreA, scoreB)
        Else
            winner = ApplyRules(sideA, sideB, scoreA, scoreB)
        End If

        ' A tie (None) credits neither side but is still reported through RoundProcessed.
        Select Case winner
            Case VersusSide.SideA : _sideAWins += 1
            Case VersusSide.SideB : _sideBWins += 1
        End Select

        Dim roundResult As New VersusRoundResult() With {
            .MapName = battle.Map,
            .SideAScore = scoreA,
            .SideBScore = scoreB,
            .Winner = winner,
            .SideAWins = _sideAWins,
            .SideBWins = _sideBWins
        }

        RaiseEvent RoundProcessed(roundResult)

        ' A majority of BestOfN: 5 and 4 need 3 wins, 3 needs 2.
        Dim winsNeeded As Integer = _versusConfig.BestOfN \ 2 + 1
        ' Each round credits at most one side, so only one counter can reach the threshold at a
        ' time. For example, with BestOfN 5, winsNeeded is 3, and a 3-1 score ends the session for
        ' side A.
        If _sideAWins >= winsNeeded OrElse _sideBWins >= winsNeeded Then
            Dim sessionWinner As VersusSide = If(_sideAWins >= winsNeeded,
                                                 VersusSide.SideA,
                                                 VersusSide.SideB)
            RaiseEvent SessionCompleted(sessionWinner, _sideAWins, _sideBWins)
            ' Stop runs after both events, so handlers see the final counts before polling ends.
            Me.Stop()
        End If
    End Sub

    ' ── Player-vs-Player ──────────────────────────────────────────────────────

    Private Sub ProcessPlayerVsPlayer(battle As BattleData, sideA As VersusAggStats, sideB As VersusAggStats)
        ' Only the first matching player per side is taken, in the order battle.Detailed
        ' enumerates. Any later matches for that side are ignored, and the loop exits once both
        ' sides are found.
        Dim foundA As Boolean = False
        Dim foundB As Boolean = False

        For Each kvp In battle.Detailed
            Dim p = kvp.Value
            If Not foundA AndAlso _sideASet.Contains(p.Name) Then
                sideA.Accumulate(p, PlayerWin(battle, p))
                foundA = True
            ElseIf Not foundB AndAlso _sideBSet.Contains(p.Name) Then
                sideB.Accumulate(p, PlayerWin(battle, p))
                foundB = True
            End If
            If foundA AndAlso foundB Then Exit For
        Next
    End Sub

    ' ── Team-vs-Team ───────────────────────────────────────────────────────────

    Private Sub ProcessTeamVsTeam(battle As BattleData, sideA As VersusAggStats, sideB As VersusAggStats)
        ' Unlike player mode, every matching player is accumulated into their side's totals.
        For Each kvp In battle.Detailed
            Dim p = kvp.Value
            If _sideASet.Contains(p.Name) Then
                sideA.Accumulate(p, PlayerWin(battle, p))
            ElseIf _sideBSet.Contains(p.Name) Then
                sideB.Accumulate(p, PlayerWin(battle, p))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each side is credited with its own player's result: 1 when the player's team is the
    ''' battle's winning team. A team of 0 never counts as a win.
    ''' </summary>
    Private Shared Function PlayerWin(battle As BattleData, p As BattlePlayerData) As Integer
        Return If(p.Team <> 0 AndAlso p.Team = battle.WinnerTeam, 1, 0)
    End Function

    ' ── Point-based comparison ─────────────────────────────────────────────────

    Private Function CalcPoints(s As VersusAggStats) As Double
        ' For example, damage 2000, assisted 500, credits 30000 and credits after shell costs
        ' 25000 sum to 57500. Then 2 kills at KillMultiplier 100 add 200, and a win at
        ' WinMultiplier 5000 adds 5000, giving 62700.
        Return s.DamageDealt + s.AssistedDamage + s.Credits + s.CreditsAfterShellCosts +
               (s.Kills * _versusConfig.KillMultiplier) +
               (s.BattleWin * _versusConfig.WinMultiplier)
    End Function

    ''' <summary>
    ''' Equal scores, including both being 0, yield None.
    ''' </summary>
    Private Shared Function CompareScores(a As Double, b As Double) As VersusSide
        Return If(a > b, VersusSide.SideA,
               If(b > a, VersusSide.SideB, VersusSide.None))
    End Function

    ' ── Rule-based comparison ─────────────────────────────────────────────────

    Private Function ApplyRules(sideA As VersusAggStats, sideB As VersusAggStats,
                                ByRef scoreA As Double, ByRef scoreB As Double) As VersusSide
        Dim rules As List(Of VersusRule) = _versusConfig.Rules
        ' With no rules configured, dealt damage alone decides the round and also supplies the
        ' reported scores.
        If rules Is Nothing OrElse rules.Count = 0 Then
            scoreA = sideA.DamageDealt
            scoreB = sideB.DamageDealt
            Return CompareScores(scoreA, scoreB)
        End If

        ' The reported scores always come from the first rule, even when a later rule breaks a
        ' tie. For example, if rule 1 is tied at 1500 to 1500 and rule 2 gives kills of 3 to 2,
        ' side A wins with scores of 1500 and 1500.
        Dim scoresSet = False
        For Each rule In rules
            Dim a = SumRule(sideA, rule, _versusConfig)
            Dim b = SumRule(sideB, rule, _versusConfig)

            If Not scoresSet Then
                scoreA = a
                scoreB = b
                scoresSet = True
            End If

            ' Rules act as ordered tie-breakers: the first rule with unequal sums decides. If
            ' every rule ties, the result is None.
            If a > b Then Return VersusSide.SideA
            If b > a Then Return VersusSide.SideB
        Next

        Return VersusSide.None
    End Function

    ' ── Rule field summation ───────────────────────────────────────────────────

    Private Shared Function SumRule(s As VersusAggStats, rule As VersusRule, cfg As VersusConfig) As Double
        Dim total As Double = 0.0
        ' Each listed field adds its side's value once, so a field listed twice counts twice.
        For Each field In rule.Fields
            Select Case field
                Case VersusField.DamageDealt : total += s.DamageDealt
                Case VersusField.AssistedDamage : total += s.AssistedDamage
                Case VersusField.AssistedRadio : total += s.AssistedRadio
                Case VersusField.AssistedTrack : total += s.AssistedTrack
                Case VersusField.AssistedStun : total += s.AssistedStun
                Case VersusField.Kills : total += s.Kills
                Case VersusField.Credits : total += s.Credits
                Case VersusField.CreditsAfterShellCosts : total += s.CreditsAfterShellCosts
                Case VersusField.BattleWin
                    ' A rule made only of BattleWin adds the raw win value. When BattleWin is
                    ' combined with other fields, it adds only if UsePoints is on and
                    ' WinMultiplier exceeds 1, and then the win is scaled by that multiplier.
                    If rule.Fields.Count = 1 Then
                        total += s.BattleWin
                    ElseIf cfg.UsePoints AndAlso cfg.WinMultiplier > 1.0 Then
                        total += s.BattleWin * cfg.WinMultiplier
                    End If
            End Select
        Next
        Return total
    End Function

    ' ── Config helpers ─────────────────────────────────────────────────────────

    Private Shared Function BuildPollerConfig(cfg As VersusConfig) As BattleStatsConfig
        ' Distinct here uses the default case-sensitive comparer, unlike the side sets. SquadMode
        ' is on only when at least one name is configured.
        Dim merged = cfg.SideAPlayers.Concat(cfg.SideBPlayers).Distinct().ToList()
        Return New BattleStatsConfig() With {
            .WotInstallPath = cfg.WotInstallPath,
            .SquadMode = merged.Count > 0,
            .SquadMembers = merged,
            .PollInterval = cfg.PollInterval,
            .MaxRetries = cfg.MaxRetries
        }
    End Function

End Class

End Namespace

' Keeps every processed battle in a list and derives session statistics from it. Each add (through
' the base poller's OnBattleProcessed hook) or removal rebuilds all totals, averages and
' per-squad-member aggregates from the full list, then raises StatsUpdated. All of it goes through
' one BattleTrackerState instance. Recalculation must finish before the event fires, so handlers
' always receive the rebuilt stats.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Services
Friend Class BattleTrackerState

    Public ReadOnly Property Battles As New List(Of BattleData)
    ' Собираеться общая статистика по игрокам в отряд если он указан в конфиг файле
    Public ReadOnly Property SquadMemberStats As New Dictionary(Of String, SquadPlayerStats)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Replaced with a new object on every recalculation, so a reference obtained earlier keeps its
    ''' old values.
    ''' </summary>
    Public Property CurrentStats As New BattleSessionStats()
End Class

Public Class BattleStatsTracker
    Inherits BattlePollerBase

    Private ReadOnly _state As New BattleTrackerState()

    Public Event StatsUpdated(stats As BattleSessionStats, squadStats As IReadOnlyDictionary(Of String, SquadPlayerStats))

    Public Sub New(cfg As BattleStatsConfig)
        MyBase.New(cfg)
    End Sub

    ''' <summary>
    ''' Runs the add, then the rebuild, then the event, in that order, so subscribers never see
    ''' stats that are missing the new battle.
    ''' </summary>
    Protected Overrides Sub OnBattleProcessed(battle As BattleData)
        Me._state.Battles.Add(battle)
        Me.RecalculateStats()
        RaiseEvent StatsUpdated(Me._state.CurrentStats, Me._state.SquadMemberStats)
        Me.RaiseStatus($"{My.Resources.Strings.Tracker_UpdatedAt} {DateTime.Now.ToShortTimeString()}")
    End Sub

    Public Function GetCurrentStats() As BattleSessionStats
        Return Me._state.CurrentStats
    End Function

    ''' <summary>
    ''' Returns the tracker's own list rather than a copy, so later adds and removals show through
    ''' it.
    ''' </summary>
    Public Function GetBattles() As IReadOnlyList(Of BattleData)
        Return Me._state.Battles
    End Function

    ''' <summary>
    ''' The returned dictionary is cleared and refilled on each recalculation, so its entries can
    ''' vanish or change after the call.
    ''' </summary>
    Public Function GetSquadMemberStats() As IReadOnlyDictionary(Of String, SquadPlayerStats)
        Return Me._state.SquadMemberStats
    End Function

    ''' <summary>
    ''' Battle numbers are 1-based. With 3 battles, number 3 maps to index 2. Numbers 0 and 4 are
    ''' only logged, with no removal and no StatsUpdated event.
    ''' </summary>
    Public Sub RemoveBattle(battleNumber As Integer)
        Dim index As Integer = battleNumber - 1

        If index < 0 OrElse index >= Me._state.Battles.Count Then
            Me.RaiseLog($"Invalid battle number {battleNumber}. Must be 1 to {Me._state.Battles.Count}.")
            Exit Sub
        End If

        Dim removedBattle As BattleData = Me._state.Battles(index)
        Me._state.Battles.RemoveAt(index)

        Me.RaiseLog($"Battle {battleNumber} removed: Map={removedBattle.Map}")
        Me.RecalculateStats()
        RaiseEvent StatsUpdated(Me._state.CurrentStats, Me._state.SquadMemberStats)
    End Sub

    ''' <summary>
    ''' Rebuilds everything from the battle list rather than adjusting running totals, which is what
    ''' lets RemoveBattle take any battle out.
    ''' </summary>
    Private Sub RecalculateStats()
        Dim battles As List(Of BattleData) = Me._state.Battles
        Dim battleCount As Integer = battles.Count
        ' Clearing first is required, because AccumulateSquadStats adds onto existing entries;
        ' skipping it would double-count every earlier battle.
        Me._state.SquadMemberStats.Clear()

        If battleCount = 0 Then
            Me._state.CurrentStats = New BattleSessionStats()
            Exit Sub
        End If

        Dim sumDamage As Double = 0
        Dim sumAssistedDamage As Double = 0
        Dim sumKills As Double = 0
        Dim sumCredits As Double = 0
        Dim sumCashBalance As Double = 0
        Dim totalWins As Integer = 0

        For Each battle As BattleData In battles
            sumDamage += battle.DamageDealt ' Добавляем нанесённый урон в общую сумму
            sumAssistedDamage += battle.AssistedDamage ' Добавляем подсвеченный урон в общую сумму
            sumKills += battle.Kills ' Сумма всех уничтоженных игроков
            sumCredits += battle.Credits ' Сумма всех заработанных кредитов
            sumCashBalance += battle.CreditsAfterShellCosts ' Сумма всех заработанных кредитов за вычетом расходов
            totalWins += battle.Win ' Сумму всех побед

            ' Squad entries come only from each battle's Detailed map, which the reader leaves
            ' empty for solo extraction.
            If Me._config.SquadMode Then
                Me.AccumulateSquadStats(battle)
            End If
        Next

        ' Points = damage + kills × KillBonus + wins × VictoryBonus. For example, 3000 damage, 4
        ' kills and 2 wins with bonuses 100 and 500 give 3000 + 400 + 1000 = 4400. The Double sums
        ' are rounded by CInt first.
        Me._state.CurrentStats = New BattleSessionStats With {
            .TotalDamage = sumDamage,
            .AverageDamage = sumDamage / battleCount,
            .TotalAssistedDamage = sumAssistedDamage,
            .AverageAssistedDamage = sumAssistedDamage / battleCount,
            .TotalKills = sumKills,
            .AverageKills = sumKills / battleCount,
            .OverallAverageDamage = (sumDamage + sumAssistedDamage) / battleCount,
            .BattleCount = battleCount,
            .Wins = totalWins,
            .Points = CalculatePoints(CInt(sumDamage), CInt(sumKills), totalWins, Me._config.VictoryBonus, Me._config.KillBonus),
            .TotalCredits = sumCredits,
            .TotalCreditsAfterShellCosts = sumCashBalance
        }

        ' Every member gets the whole session's win count, and their points use a victory bonus of
        ' 1 instead of the configured one.
        For Each kvp As KeyValuePair(Of String, SquadPlayerStats) In Me._state.SquadMemberStats
            Dim squadStats As SquadPlayerStats = kvp.Value

            squadStats.Wins = totalWins
            squadStats.Points = CalculatePoints(
                CInt(squadStats.TotalDamage),
                CInt(squadStats.TotalKills),
                totalWins,
                1,
                Me._config.KillBonus)
        Next
    End Sub

    ''' <summary>
    ''' Members are keyed by the account id used in Detailed. The name is taken from the first
    ''' battle that member appears in. BattleCount counts only that member's battles, so averages
    ''' are per member: 2000 and 1000 damage over two battles average 1500.
    ''' </summary>
    Private Sub AccumulateSquadStats(battle As BattleData)
        For Each kvp As KeyValuePair(Of String, BattlePlayerData) In battle.Detailed
            Dim pd As BattlePlayerData = kvp.Value
            Dim playerDbid As String = kvp.Key

            Dim squadStatsValue As SquadPlayerStats
            If Me._state.SquadMemberStats.ContainsKey(playerDbid) Then
                squadStatsValue = Me._state.SquadMemberStats(playerDbid)
            Else
                squadStatsValue = New SquadPlayerStats With {.Name = pd.Name}
                Me._state.SquadMemberStats(playerDbid) = squadStatsValue
            End If

            With squadStatsValue
                .TotalDamage += pd.DamageDealt ' Общий урон по игрокам в отряде
                .TotalAssistedDamage += pd.AssistedDamage ' Общий подсвеченный урон по игрокам в отряде
                .TotalKills += pd.Kills ' Общее количество уничтоженных игроков в отряде
                .TotalCredits += pd.Credits ' Общее количество заработанных кредитов в отряде 
                .TotalCreditsAfterShellCosts += pd.CreditsAfterShellCosts ' Общее количество заработанных кредитов за вычетом расходов в отряде
                .BattleCount += 1
                .AverageDamage = .TotalDamage / .BattleCount ' Средний урон на одного игрока в отряде
                .AverageAssistedDamage = .TotalAssistedDamage / .BattleCount ' Средний подсвеченный урон на одного игрока в отряде
                .AverageKills = .TotalKills / .BattleCount ' Среденее количество уничтоженных игроков на одного игрока в отряде
                .OverallAverageDamage = (.TotalDamage + .TotalAssistedDamage) / .BattleCount ' Общее количество среднего урона
            End With
        Next
    End Sub

    ''' <summary>
    ''' A pure formula: kills and wins are weighted by their bonuses, while damage counts one point
    ''' each.
    ''' </summary>
    Private Shared Function CalculatePoints(damage As Integer, kills As Integer, wins As Integer, victoryBonus As Integer, killBonus As Integer) As Integer
        Return kills * killBonus + wins * victoryBonus + damage
    End Function

End Class
End Namespace

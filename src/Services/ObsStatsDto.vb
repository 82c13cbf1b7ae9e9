' Turns either one session's stats or per-member squad stats into display strings, and pairs each
' string with a named OBS text source. FromSessionStats gives one value per field, while
' FromSquadStats stacks one line per member, in the order the caller gives. ToSourceValues and
' ToSquadSourceValues then look up each field's source name in SourceNames or SquadSourceNames.
' Both dictionaries must therefore hold a key for every field, or the indexer throws
' KeyNotFoundException. All fractional values except average kills are rounded through RoundInt.
Namespace Services

''' <summary>
''' All values the watcher pushes to OBS every poll tick, pre-formatted for display.
''' </summary>
Public Class ObsStatsDto
    ''' <summary>
    ''' These defaults let a fresh instance show zeros before any stats are loaded; AvgKills
    ''' defaults to one decimal to match its "F1" format.
    ''' </summary>
    Public Property TotalDamage As String = "0"
    Public Property AvgDamage As String = "0"
    Public Property TotalAssisted As String = "0"
    Public Property AvgAssisted As String = "0"
    Public Property TotalKills As String = "0"
    Public Property AvgKills As String = "0.0"
    Public Property OverallAvg As String = "0"
    Public Property BattleCount As String = "0"
    Public Property Wins As String = "0"
    Public Property Points As String = "0"
    Public Property Credits As String = "0"
    Public Property CreditsProfit As String = "0"

    ''' <summary>
    ''' OBS input source names ↔ which field.
    ''' </summary>
    Public Shared ReadOnly SourceNames As New Dictionary(Of String, String)(StringComparer.Ordinal) From {
        {NameOf(TotalDamage), "WotStats_TotalDamage"},
        {NameOf(AvgDamage), "WotStats_AvgDamage"},
        {NameOf(TotalAssisted), "WotStats_TotalAssisted"},
        {NameOf(AvgAssisted), "WotStats_AvgAssisted"},
        {NameOf(TotalKills), "WotStats_TotalKills"},
        {NameOf(AvgKills), "WotStats_AvgKills"},
        {NameOf(OverallAvg), "WotStats_OverallAvg"},
        {NameOf(BattleCount), "WotStats_BattleCount"},
        {NameOf(Wins), "WotStats_Wins"},
        {NameOf(Points), "WotStats_Points"},
        {NameOf(Credits), "WotStats_Credits"},
        {NameOf(CreditsProfit), "WotStats_CreditsProfit"}
    }

    ''' <summary>
    ''' These use the same NameOf keys as SourceNames but with a "_Squad" suffix, so squad lines go
    ''' to sources separate from the solo ones. The Ordinal comparer means keys must match the
    ''' property names exactly, case included.
    ''' </summary>
    Public Shared ReadOnly SquadSourceNames As New Dictionary(Of String, String)(StringComparer.Ordinal) From {
        {NameOf(TotalDamage), "WotStats_TotalDamage_Squad"},
        {NameOf(AvgDamage), "WotStats_AvgDamage_Squad"},
        {NameOf(TotalAssisted), "WotStats_TotalAssisted_Squad"},
        {NameOf(AvgAssisted), "WotStats_AvgAssisted_Squad"},
        {NameOf(TotalKills), "WotStats_TotalKills_Squad"},
        {NameOf(AvgKills), "WotStats_AvgKills_Squad"},
        {NameOf(OverallAvg), "WotStats_OverallAvg_Squad"},
        {NameOf(BattleCount), "WotStats_BattleCount_Squad"},
        {NameOf(Wins), "WotStats_Wins_Squad"},
        {NameOf(Points), "WotStats_Points_Squad"},
        {NameOf(Credits), "WotStats_Credits_Squad"},
        {NameOf(CreditsProfit), "WotStats_CreditsProfit_Squad"}
    }

    ''' <summary>
    ''' Fractional stats are rounded half up through RoundInt, while counts are converted as they
    ''' stand. AvgKills keeps one decimal, so 1.26 becomes "1.3", and its decimal separator follows
    ''' the current culture.
    ''' </summary>
    Public Shared Function FromSessionStats(stats As BattleSessionStats) As ObsStatsDto
        Return New ObsStatsDto With {
            .TotalDamage = CStr(RoundInt(stats.TotalDamage)),
            .AvgDamage = CStr(RoundInt(stats.AverageDamage)),
            .TotalAssisted = CStr(RoundInt(stats.TotalAssistedDamage)),
            .AvgAssisted = CStr(RoundInt(stats.AverageAssistedDamage)),
            .TotalKills = CStr(RoundInt(stats.TotalKills)),
            .AvgKills = stats.AverageKills.ToString("F1"),
            .OverallAvg = CStr(RoundInt(stats.OverallAverageDamage)),
            .BattleCount = CStr(stats.BattleCount),
            .Wins = CStr(stats.Wins),
            .Points = CStr(stats.Points),
            .Credits = CStr(RoundInt(stats.TotalCredits)),
            .CreditsProfit = CStr(RoundInt(stats.TotalCreditsAfterShellCosts))
        }
    End Function

    ''' <summary>
    ''' Lookup is by each player's Name, ignoring case. Two entries whose names differ only in case
    ''' make ToDictionary throw ArgumentException.
    ''' </summary>
    Public Shared Function FromSquadStats(memberOrder As IReadOnlyList(Of String), squadStats As IReadOnlyDictionary(Of String, SquadPlayerStats)) As ObsStatsDto
        Dim byName = squadStats.Values.ToDictionary(Function(s) s.Name, StringComparer.OrdinalIgnoreCase)
        ' A member missing from squadStats gets a SquadPlayerStats with only Name set. Every
        ' member therefore still gets a line, and line positions stay aligned across all the
        ' sources.
        Dim ordered = memberOrder.Select(Function(name)
                                             Dim stats As SquadPlayerStats = Nothing
                                             If Not byName.TryGetValue(name, stats) Then
                                                 stats = New SquadPlayerStats With {.Name = name}
                                             End If
                                             Return stats
                                         End Function).ToList()

        ' Each field joins one line per member with a line feed. For example, members A and B with
        ' average damage 1234.4 and 987.6 give "1234" LF "988". An empty memberOrder leaves every
        ' field an empty string.
        Return New ObsStatsDto With {
            .TotalDamage = String.Join(vbLf, ordered.Select(Function(ps) CStr(RoundInt(ps.TotalDamage)))),
            .AvgDamage = String.Join(vbLf, ordered.Select(Function(ps) CStr(RoundInt(ps.AverageDamage)))),
            .TotalAssisted = String.Join(vbLf, ordered.Select(Function(ps) CStr(RoundInt(ps.TotalAssistedDamage)))),
            .AvgAssisted = String.Join(vbLf, ordered.Select(Function(ps) CStr(RoundInt(ps.AverageAssistedDamage)))),
            .TotalKills = String.Join(vbLf, ordered.Select(Function(ps) CStr(RoundInt(ps.TotalKills)))),
            .AvgKills = String.Join(vbLf, ordered.Select(Function(ps) ps.AverageKills.ToString("F1"))),
            .OverallAvg = String.Join(vbLf, ordered.Select(Function(ps) CStr(RoundInt(ps.OverallAverageDamage)))),
            .BattleCount = String.Join(vbLf, ordered.Select(Function(ps) CStr(ps.BattleCount))),
            .Wins = String.Join(vbLf, ordered.Select(Function(ps) CStr(ps.Wins))),
            .Points = String.Join(vbLf, ordered.Select(Function(ps) CStr(ps.Points))),
            .Credits = String.Join(vbLf, ordered.Select(Function(ps) CStr(RoundInt(ps.TotalCredits)))),
            .CreditsProfit = String.Join(vbLf, ordered.Select(Function(ps) CStr(RoundInt(ps.TotalCreditsAfterShellCosts))))
        }
    End Function

    ''' <summary>
    ''' Builds a new dictionary on each call, mapping each OBS source name to the current field
    ''' text.
    ''' </summary>
    Public Function ToSourceValues() As IEnumerable(Of KeyValuePair(Of String, String))
        Return New Dictionary(Of String, String) From {
            {SourceNames(NameOf(TotalDamage)), TotalDamage},
            {SourceNames(NameOf(AvgDamage)), AvgDamage},
            {SourceNames(NameOf(TotalAssisted)), TotalAssisted},
            {SourceNames(NameOf(AvgAssisted)), AvgAssisted},
            {SourceNames(NameOf(TotalKills)), TotalKills},
            {SourceNames(NameOf(AvgKills)), AvgKills},
            {SourceNames(NameOf(OverallAvg)), OverallAvg},
            {SourceNames(NameOf(BattleCount)), BattleCount},
            {SourceNames(NameOf(Wins)), Wins},
            {SourceNames(NameOf(Points)), Points},
            {SourceNames(NameOf(Credits)), Credits},
            {SourceNames(NameOf(CreditsProfit)), CreditsProfit}
        }
    End Function

    ''' <summary>
    ''' Works the same as ToSourceValues, but every key comes from the "_Squad" names, so the same
    ''' field values are written to the squad sources.
    ''' </summary>
    Public Function ToSquadSourceValues() As IEnumerable(Of KeyValuePair(Of String, String))
        Return New Dictionary(Of String, String) From {
            {SquadSourceNames(NameOf(TotalDamage)), TotalDamage},
            {SquadSourceNames(NameOf(AvgDamage)), AvgDamage},
            {SquadSourceNames(NameOf(TotalAssisted)), TotalAssisted},
            {SquadSourceNames(NameOf(AvgAssisted)), AvgAssisted},
            {SquadSourceNames(NameOf(TotalKills)), TotalKills},
            {SquadSourceNames(NameOf(AvgKills)), AvgKills},
            {SquadSourceNames(NameOf(OverallAvg)), OverallAvg},
            {SquadSourceNames(NameOf(BattleCount)), BattleCount},
            {SquadSourceNames(NameOf(Wins)), Wins},
            {SquadSourceNames(NameOf(Points)), Points},
            {SquadSourceNames(NameOf(Credits)), Credits},
            {SquadSourceNames(NameOf(CreditsProfit)), CreditsProfit}
        }
    End Function

    ''' <summary>
    ''' Floor(value + 0.5) rounds halves upward, so 2.5 gives 3 and -2.5 gives -2, whereas CInt
    ''' alone rounds half to even (2.5 gives 2). A result outside the Integer range throws
    ''' OverflowException.
    ''' </summary>
    Private Shared Function RoundInt(value As Double) As Integer
        Return CInt(Math.Floor(value + 0.5))
    End Function
End Class

End Namespace

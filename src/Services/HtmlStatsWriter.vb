' Renders HTML widget pages of battle statistics and writes them to a file. Write lays out one
' player's values as label/value pairs over at most two rows, while WriteSquad builds a grid with
' a header row of labels and one row per squad member. Both pick columns from the shared FieldDefs
' table in the order the caller lists keys. Both then splice the generated rows into a template
' read from disk, or into the embedded fallback, at the {{TableBody}} marker.
Imports System.IO
Imports System.Net
Imports System.Text

Namespace Services
Public Class HtmlStatsWriter

    ''' <summary>
    ''' Paths are relative and get joined to the base directory in LoadTemplate, so a file placed
    ''' there replaces the embedded fallback below.
    ''' </summary>
    Private Const SoloTemplateName As String = "templates\wot_stats_widget_solo.html"
    Private Const SquadTemplateName As String = "templates\wot_stats_widget_squad.html"

    ''' <summary>
    ''' Used when no solo template file exists. The script reloads the page every 5000 ms so each
    ''' rewrite of the output file shows up, and {{TableBody}} marks the spot the generated rows
    ''' replace.
    ''' </summary>
    Private Shared ReadOnly FallbackSoloTemplate As String =
"<!DOCTYPE html>
<html>
<head>
<meta charset=""utf-8"">
<style>
  * { box-sizing: border-box; margin: 0; padding: 0; }
  body { background: transparent; padding: 10px; font-family: 'Segoe UI', Arial, sans-serif; }
  .widget { display: inline-block; background: rgba(10,10,10,0.85); border-radius: 12px; box-shadow: 0 4px 20px rgba(0,0,0,0.6); padding: 12px 20px; opacity: 0.5; }
  table { border-collapse: separate; border-spacing: 14px 6px; }
  .lbl { color: #f97; font-size: 13px; white-space: nowrap; text-align: right; }
  .val { color: #7f7; font-size: 14px; font-weight: bold; white-space: nowrap; min-width: 30px; }
</style>
</head>
<body>
<div class=""widget""><table>{{TableBody}}</table></div>
<script>setTimeout(function(){ location.reload(); }, 5000);</script>
</body>
</html>"

    ''' <summary>
    ''' Squad counterpart of the solo fallback, with a .player class for the name column and
    ''' smaller, centred cells.
    ''' </summary>
    Private Shared ReadOnly FallbackSquadTemplate As String =
"<!DOCTYPE html>
<html>
<head>
<meta charset=""utf-8"">
<style>
  * { box-sizing: border-box; margin: 0; padding: 0; }
  body { background: transparent; padding: 10px; font-family: 'Segoe UI', Arial, sans-serif; }
  .widget { display: inline-block; background: rgba(10,10,10,0.85); border-radius: 12px; box-shadow: 0 4px 20px rgba(0,0,0,0.6); padding: 12px 20px; opacity: 0.5; }
  table { border-collapse: separate; border-spacing: 10px 4px; }
  .lbl { color: #f97; font-size: 12px; white-space: nowrap; text-align: center; }
  .player { color: #ffe866; font-size: 13px; font-weight: bold; white-space: nowrap; text-align: left; padding-right: 6px; }
  .val { color: #7f7; font-size: 13px; font-weight: bold; white-space: nowrap; min-width: 30px; text-align: center; }
</style>
</head>
<body>
<div class=""widget""><table>{{TableBody}}</table></div>
<script>setTimeout(function(){ location.reload(); }, 5000);</script>
</body>
</html>"

    ''' <summary>
    ''' A template file on disk wins over the fallback and is read as UTF-8. A file lacking
    ''' {{TableBody}} makes the later Replace do nothing, so no table appears.
    ''' </summary>
    Private Shared Function LoadTemplate(templateName As String, baseDir As String, fallback As String) As String
        Dim templatePath As String = Path.Combine(baseDir, templateName)
        If File.Exists(templatePath) Then Return File.ReadAllText(templatePath, Encoding.UTF8)
        Return fallback
    End Function

    ''' <summary>
    ''' Twelve columns with distinct keys, which Write and WriteSquad turn into a dictionary; a
    ''' repeated key would make ToDictionary throw. getValue passes the solo DTO's string through
    ''' unchanged, while getSquadValue formats raw numbers, rounding with RoundInt except AvgKills,
    ''' which keeps one decimal via F1 in the current culture.
    ''' </summary>
    Friend Shared ReadOnly FieldDefs As (key As String, label As String, getValue As Func(Of ObsStatsDto, String), getSquadValue As Func(Of SquadPlayerStats, String))() = {
        ("TotalDamage",     My.Resources.Strings.Stats_TotalDamage,   Function(d) d.TotalDamage,     Function(ps) CStr(RoundInt(ps.TotalDamage))),
        ("AvgDamage",       My.Resources.Strings.Stats_AvgDamage,     Function(d) d.AvgDamage,       Function(ps) CStr(RoundInt(ps.AverageDamage))),
        ("TotalAssisted",   My.Resources.Strings.Stats_TotalAssisted, Function(d) d.TotalAssisted,   Function(ps) CStr(RoundInt(ps.TotalAssistedDamage))),
        ("AvgAssisted",     My.Resources.Strings.Stats_AvgAssisted,   Function(d) d.AvgAssisted,     Function(ps) CStr(RoundInt(ps.AverageAssistedDamage))),
        ("TotalKills",      My.Resources.Strings.Stats_TotalKills,    Function(d) d.TotalKills,      Function(ps) CStr(RoundInt(ps.TotalKills))),
        ("AvgKills",        My.Resources.Strings.Stats_AvgKills,      Function(d) d.AvgKills,        Function(ps) ps.AverageKills.ToString("F1")),
        ("OverallAvg",      My.Resources.Strings.Stats_OverallAvg,    Function(d) d.OverallAvg,      Function(ps) CStr(RoundInt(ps.OverallAverageDamage))),
        ("BattleCount",     My.Resources.Strings.Stats_BattleCount,   Function(d) d.BattleCount,     Function(ps) CStr(ps.BattleCount)),
        ("Wins",            My.Resources.Strings.Stats_Wins,           Function(d) d.Wins,           Function(ps) CStr(ps.Wins)),
        ("Points",          My.Resources.Strings.Stats_Points,         Function(d) d.Points,         Function(ps) CStr(ps.Points)),
        ("Credits",         My.Resources.Strings.Stats_Credits,        Function(d) d.Credits,        Function(ps) CStr(RoundInt(ps.TotalCredits))),
        ("CreditsProfit",   My.Resources.Strings.Stats_CreditsProfit,  Function(d) d.CreditsProfit,   Function(ps) CStr(RoundInt(ps.TotalCreditsAfterShellCosts)))
    }

    Public Shared Sub Write(dto As ObsStatsDto, visibleFields As IReadOnlyList(Of String), filePath As String, Optional baseDir As String = Nothing)
        Dim fieldMap = FieldDefs.ToDictionary(Function(f) f.key)
        ' Keeps the caller's order, drops unknown keys and repeats a key that is listed twice.
        Dim selected = visibleFields.Where(Function(k) fieldMap.ContainsKey(k)).Select(Function(k) fieldMap(k)).ToList()
        ' The first row takes the larger half: 5 fields give 5 / 2 = 2.5, ceiling 3, so 3 pairs
        ' then 2. A single field gives half = 1 and no second row.
        Dim half = If(selected.Count > 0, CInt(Math.Ceiling(selected.Count / 2)), 0)

        Dim sb As New StringBuilder()
        ' With no fields selected this row is still written, only empty.
        sb.AppendLine("    <tr>")
        For Each f In selected.Take(half)
            sb.AppendLine($"      <td class=""lbl"">{f.label}</td><td class=""val"">{f.getValue(dto)}</td>")
        Next
        sb.AppendLine("    </tr>")

        Dim rest = selected.Skip(half).ToList()
        If rest.Count > 0 Then
            sb.AppendLine("    <tr>")
            For Each f In rest
                sb.AppendLine($"      <td class=""lbl"">{f.label}</td><td class=""val"">{f.getValue(dto)}</td>")
            Next
            sb.AppendLine("    </tr>")
        End If

        ' A baseDir of Nothing falls back to the install directory.
        Dim dir = If(baseDir, AppPaths.InstallDir)
        Dim content As String = LoadTemplate(SoloTemplateName, dir, FallbackSoloTemplate).Replace("{{TableBody}}", sb.ToString())
        ' Overwrites any existing file in full on each call.
        File.WriteAllText(filePath, content, Encoding.UTF8)
    End Sub

    Public Shared Sub WriteSquad(memberOrder As IReadOnlyList(Of String),
                                  squadStats As IReadOnlyDictionary(Of String, SquadPlayerStats),
                                  visibleFields As IReadOnlyList(Of String),
                                  filePath As String,
                                  Optional baseDir As String = Nothing)
        Dim fieldMap = FieldDefs.ToDictionary(Function(f) f.key)
        Dim selected = visibleFields.Where(Function(k) fieldMap.ContainsKey(k)).Select(Function(k) fieldMap(k)).ToList()

        ' Looks players up by their Name property, ignoring case, so memberOrder spelling need not
        ' match case; two stats whose names differ only in case make ToDictionary throw. The input
        ' dictionary's own keys play no part.
        Dim statsLookup = squadStats.Values.ToDictionary(Function(s) s.Name, StringComparer.OrdinalIgnoreCase)

        Dim sb As New StringBuilder()
        ' Header row: field labels across top
        sb.AppendLine("    <tr>")
        ' The empty corner cell sits above the player-name column, so each label lines up over its
        ' value column.
        sb.AppendLine("      <td class=""lbl""></td>")
        For Each f In selected
            sb.AppendLine($"      <td class=""lbl"">{f.label}</td>")
        Next
        sb.AppendLine("    </tr>")

        ' Rows follow memberOrder rather than squadStats, so stats for names absent from
        ' memberOrder are never shown.
        For Each name In memberOrder
            Dim ps As SquadPlayerStats = Nothing
            If Not statsLookup.TryGetValue(name, ps) Then
                ' A member without stats still gets a row, built from a fresh SquadPlayerStats
                ' that carries only the name.
                ps = New SquadPlayerStats() With {.Name = name}
            End If
            sb.AppendLine("    <tr>")
            ' The name is HTML-encoded so characters such as < or & show as text.
            sb.AppendLine($"      <td class=""player"">{WebUtility.HtmlEncode(name)}</td>")
            For Each f In selected
                sb.AppendLine($"      <td class=""val"">{f.getSquadValue(ps)}</td>")
            Next
            sb.AppendLine("    </tr>")
        Next

        Dim dir = If(baseDir, AppPaths.InstallDir)
        Dim content As String = LoadTemplate(SquadTemplateName, dir, FallbackSquadTemplate).Replace("{{TableBody}}", sb.ToString())
        File.WriteAllText(filePath, content, Encoding.UTF8)
    End Sub

    ' Regular rounding (round-half-up)
    Private Shared Function RoundInt(value As Double) As Integer
        ' Floor(x + 0.5) gives 3 for 2.5, 2 for 2.4 and -2 for -2.5. CInt throws OverflowException
        ' if the result falls outside the Integer range.
        Return CInt(Math.Floor(value + 0.5))
    End Function

End Class
End Namespace

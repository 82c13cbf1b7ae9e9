' Renders a versus scoreboard as a standalone HTML page and writes it to disk, replacing the
' previous file. Write builds the whole page through BuildHtml before touching the file system.
' BuildHtml derives scaled font sizes and a match-state label from the win counts, then emits
' inline CSS, a small script and the markup. The page reloads itself every five seconds, can take
' live win-count updates through window messages or an OBS custom event, and keeps the round log's
' open state in localStorage across reloads.
Imports System.IO

Namespace Services
''' <summary>
''' Generates an HTML file rendering the current versus state:
''' shared scoreboard, VS/BOn label, conditional state label and a collapsible round log.
''' The file is overwritten on each call.
''' </summary>
Friend NotInheritable Class VersusHtmlWriter
    ''' <summary>
    ''' Callers get no error signal: any exception from building or writing is swallowed by the
    ''' empty Catch, so a bad path or locked file just means no new page is written.
    ''' </summary>
    Public Shared Sub Write(
            sideALabel As String,
            sideBLabel As String,
            sideAWins As Integer,
            sideBWins As Integer,
            bestOfN As Integer,
            mode As String,
            rounds As IReadOnlyList(Of VersusRoundResult),
            outputPath As String,
            fontFamily As String,
            fontSize As Integer,
            deciderLabel As String,
            matchPointLabel As String)
        Try
            Dim html = BuildHtml(sideALabel, sideBLabel, sideAWins, sideBWins, bestOfN, mode, rounds,
                                 fontFamily, fontSize, deciderLabel, matchPointLabel)
            ' Creates the output folder on first use. A bare file name has no folder to create.
            Dim folder = Path.GetDirectoryName(outputPath)
            ' CreateDirectory does nothing when the folder already exists, so calling it on every
            ' write costs nothing extra.
            If Not String.IsNullOrEmpty(folder) Then Directory.CreateDirectory(folder)
            ' The whole page is replaced on each call; the page's own meta refresh then shows the
            ' new content.
            File.WriteAllText(outputPath, html, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full document as one string; fontFamily and fontSize fall back to defaults, and
    ''' the side labels, state label and map names are HTML-escaped.
    ''' </summary>
    Private Shared Function BuildHtml(
            sideALabel As String,
            sideBLabel As String,
            sideAWins As Integer,
            sideBWins As Integer,
            bestOfN As Integer,
            mode As String,
            rounds As IReadOnlyList(Of VersusRoundResult),
            fontFamily As String,
            fontSize As Integer,
            deciderLabel As String,
            matchPointLabel As String) As String

        If String.IsNullOrWhiteSpace(fontFamily) Then fontFamily = "Inter var, Inter, Segoe UI, sans-serif"
        If fontSize <= 0 Then fontSize = 28
        ' Sizes scale from the base: with the default 28, the VS text is CInt(42) = 42px and the
        ' BO label is CInt(16.8) = 17px.
        Dim vsFontSize = CInt(fontSize * 1.5)
        Dim bonFontSize = CInt(vsFontSize * 0.4)

        ' Majority of the series: BO5 needs 3 wins, BO3 needs 2, BO4 needs 3.
        Dim winsNeeded = bestOfN \ 2 + 1
        Dim stateLabel As String = ""
        ' The label appears only while neither side has reached winsNeeded; in a BO5 (3 needed),
        ' 2:2 gives the decider label, 2:1 or 1:2 gives match point, and 1:1 or 3:2 gives none.
        If sideAWins < winsNeeded AndAlso sideBWins < winsNeeded Then
            If sideAWins = winsNeeded - 1 AndAlso sideBWins = winsNeeded - 1 Then
                ' An empty or Nothing custom label falls back to the built-in English text.
                stateLabel = If(Not String.IsNullOrEmpty(deciderLabel), deciderLabel, "DECIDER")
            ElseIf sideAWins = winsNeeded - 1 OrElse sideBWins = winsNeeded - 1 Then
                stateLabel = If(Not String.IsNullOrEmpty(matchPointLabel), matchPointLabel, "MATCH POINT")
            End If
        End If

        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("<!DOCTYPE html>")
        sb.AppendLine("<html lang=""en""><head>")
        sb.AppendLine("<meta charset=""UTF-8"">")
        ' The browser reloads the file every five seconds, which is how rewritten content reaches
        ' the display; the script handlers only patch the win counters between reloads.
        sb.AppendLine("<meta http-equiv=""refresh"" content=""5"">")
        sb.AppendLine("<title>Versus</title>")
        sb.AppendLine("<style>")
        sb.AppendLine("  * { box-sizing: border-box; margin: 0; padding: 0; }")
        sb.AppendLine($"  body {{ background: transparent; font-family: {fontFamily}, sans-serif; color: white; display: flex; flex-direction: column; align-items: center; padding: 8px; min-width: 340px; }}")
        sb.AppendLine("  .scoreboard { display: grid; grid-template-columns: 1fr auto 1fr; align-items: center; gap: 16px; border-radius: 10px; padding: 14px 20px; width: 100%; }")
        sb.AppendLine("  .side { display: flex; flex-direction: column; align-items: center; gap: 8px; }")
        sb.AppendLine($"  .team-name {{ font-size: {fontSize}px; font-weight: bold; text-align: center; -webkit-text-stroke: 1px rgba(255,255,255,0.55); }}")
        sb.AppendLine("  .side-a .team-name { color: #7af; }")
        sb.AppendLine("  .side-b .team-name { color: #f97; }")
        sb.AppendLine("  .counter-tile { background: rgba(20,20,40,0.75); border: 1.5px solid rgba(255,255,255,0.7); border-radius: 8px; padding: 10px 24px; opacity: 0.75; min-width: 80px; text-align: center; }")
        sb.AppendLine($"  .counter-val {{ font-size: {fontSize}px; font-weight: bold; line-height: 1; display: block; -webkit-text-stroke: 1px rgba(255,255,255,0.4); }}")
        sb.AppendLine("  .side-a .counter-val { color: #7af; }")
        sb.AppendLine("  .side-b .counter-val { color: #f97; }")
        sb.AppendLine("  .vs-center { display: flex; flex-direction: column; align-items: center; justify-content: center; gap: 6px; padding: 0 10px; }")
        sb.AppendLine($"  .vs-text {{ font-size: {vsFontSize}px; font-weight: bold; color: #ffe866; text-shadow: 0 0 5px #ffe866, 0 0 10px #ffe866, 0 0 20px #cc9900, 0 0 30px #cc9900; }}")
        sb.AppendLine($"  .bon-text {{ font-size: {bonFontSize}px; font-weight: bold; color: white; text-shadow: 0 0 4px rgba(255,255,255,0.6); }}")
        sb.AppendLine("  .state-label { font-size: 15px; font-weight: bold; color: #b06eef; text-shadow: 0 0 6px #b06eef, 0 0 12px #7c3aed; text-align: center; margin-top: 4px; }")
        sb.AppendLine("  .log-toggle { background: none; border: none; color: white; font-size: 14px; cursor: pointer; margin-top: 8px; padding: 2px 10px; text-shadow: 0 0 4px rgba(255,255,255,0.7), 0 0 8px rgba(255,255,255,0.4); }")
        sb.AppendLine("  .log { width: 100%; margin-top: 4px; background: transparent; overflow: hidden; }")
        sb.AppendLine("  .log-body { max-height: 160px; overflow-y: auto; }")
        sb.AppendLine("  .log-row { display: flex; gap: 4px; padding: 3px 10px; font-size: 0.8em; background: rgba(20,20,40,0.75); border-bottom: 1px solid rgba(255,255,255,0.05); }")
        sb.AppendLine("  .log-row:last-child { border-bottom: none; }")
        sb.AppendLine("  .log-map { flex: 1; opacity: 0.9; }")
        sb.AppendLine("  .log-val { min-width: 50px; text-align: right; opacity: 0.75; }")
        sb.AppendLine("  .log-win-a { color: #7af; min-width: 32px; text-align: center; font-weight: bold; }")
        sb.AppendLine("  .log-win-b { color: #f97; min-width: 32px; text-align: center; font-weight: bold; }")
        sb.AppendLine("  .log-draw { color: #aaa; min-width: 32px; text-align: center; }")
        sb.AppendLine("  .log-score { min-width: 48px; text-align: right; opacity: 0.6; font-size: 0.9em; }")
        sb.AppendLine("</style>")
        sb.AppendLine("<script>")
        ' Accepts window messages as either a JSON string or an object, acting only when the type
        ' field is versus_update.
        sb.AppendLine("window.addEventListener('message', function(e) {")
        sb.AppendLine("  try { var d = typeof e.data === 'string' ? JSON.parse(e.data) : e.data;")
        sb.AppendLine("    if (d && d.type === 'versus_update') applyUpdate(d); } catch(err){}")
        sb.AppendLine("});")
        ' Registered only inside an OBS browser source, detected by the obsstudio object; the
        ' event detail must be a JSON string containing SideAWins.
        sb.AppendLine("if (typeof obsstudio !== 'undefined' && obsstudio.pluginVersion) {")
        sb.AppendLine("  window.addEventListener('obsCustomEvent', function(e) {")
        sb.AppendLine("    try { var d = JSON.parse(e.detail);")
        sb.AppendLine("      if (d && d.SideAWins !== undefined) applyUpdate(d); } catch(err){}")
        sb.AppendLine("  });")
        sb.AppendLine("}")
        ' Only the two win counters change; names, BO label, state label and log stay as rendered
        ' until the next reload.
        sb.AppendLine("function applyUpdate(d) {")
        sb.AppendLine("  var ea = document.getElementById('wins-a'), eb = document.getElementById('wins-b');")
        sb.AppendLine("  if (ea && d.SideAWins !== undefined) ea.textContent = d.SideAWins;")
        sb.AppendLine("  if (eb && d.SideBWins !== undefined) eb.textContent = d.SideBWins;")
        sb.AppendLine("}")
        ' Every refresh rebuilds the log collapsed, so its open state is kept in localStorage
        ' under this key.
        sb.AppendLine("var LOG_KEY='wsp-log-open';")
        sb.AppendLine("function toggleLog(){var o=localStorage.getItem(LOG_KEY)==='1';o=!o;localStorage.setItem(LOG_KEY,o?'1':'0');var b=document.getElementById('log-body'),t=document.getElementById('log-toggle');if(b)b.style.display=o?'block':'none';if(t)t.textContent=o?'▲':'▼';}")
        ' On load, a stored '1' reopens the log that the markup renders hidden, so an open log
        ' stays open across refreshes.
        sb.AppendLine("window.addEventListener('load',function(){var o=localStorage.getItem(LOG_KEY)==='1';if(o){var b=document.getElementById('log-body'),t=document.getElementById('log-toggle');if(b)b.style.display='block';if(t)t.textContent='▲';}});")
        sb.AppendLine("</script>")
        sb.AppendLine("</head><body>")

        ' Shared scoreboard (updated live via messages)
        sb.AppendLine("<div class=""scoreboard"">")
        ' The wins-a and wins-b ids are the elements applyUpdate rewrites; the initial text is the
        ' count passed to Write.
        sb.AppendLine($"  <div class=""side side-a""><div class=""team-name"">{EscHtml(sideALabel)}</div><div class=""counter-tile""><span class=""counter-val"" id=""wins-a"">{sideAWins}</span></div></div>")
        sb.AppendLine($"  <div class=""vs-center""><div class=""vs-text"">VS</div><div class=""bon-text"">BO{bestOfN}</div></div>")
        sb.AppendLine($"  <div class=""side side-b""><div class=""team-name"">{EscHtml(sideBLabel)}</div><div class=""counter-tile""><span class=""counter-val"" id=""wins-b"">{sideBWins}</span></div></div>")
        sb.AppendLine("</div>")

        ' Optional state label
        If Not String.IsNullOrEmpty(stateLabel) Then
            sb.AppendLine($"<div class=""state-label"">{EscHtml(stateLabel)}</div>")
        End If

        ' Collapsible log toggle + rows
        If rounds IsNot Nothing AndAlso rounds.Count > 0 Then
            sb.AppendLine("<button class=""log-toggle"" id=""log-toggle"" onclick=""toggleLog()"">&#9660;</button>")
            sb.AppendLine("<div class=""log"">")

            sb.AppendLine("  <div class=""log-body"" id=""log-body"" style=""display:none"">")
            For Each r As VersusRoundResult In rounds
                Dim winLogClass As String
                Dim winLabel As String
                ' Any Winner other than SideA or SideB is shown as a grey '='.
                Select Case r.Winner
                    Case VersusSide.SideA
                        winLogClass = "log-win-a"
                        winLabel = "A"
                    Case VersusSide.SideB
                        winLogClass = "log-win-b"
                        winLabel = "B"
                    Case Else
                        winLogClass = "log-draw"
                        winLabel = "="
                End Select
                ' F0 shows scores as whole numbers, so 1234.6 appears as 1235; the last column is
                ' the win tally recorded on that round.
                sb.AppendLine($"    <div class=""log-row""><span class=""log-map"">{EscHtml(r.MapName)}</span><span class=""log-val"">{r.SideAScore:F0} / {r.SideBScore:F0}</span><span class=""{winLogClass}"">{winLabel}</span><span class=""log-score"">{r.SideAWins}:{r.SideBWins}</span></div>")
            Next
            sb.AppendLine("  </div>")
            sb.AppendLine("</div>")
        End If

        sb.AppendLine("</body></html>")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Ampersands are replaced first so the entities added by the later replacements are not
    ''' escaped a second time.
    ''' </summary>
    Private Shared Function EscHtml(s As String) As String
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function
End Class
End Namespace

' Renders a ladder of stairs and an optional battle log into a self-contained HTML page and writes
' it to disk. Write wraps BuildHtml, which emits inline CSS, a small script and the markup in one
' pass, calling EscapeHtml for free text. The page reloads itself every five seconds, so each call
' to Write replaces what a viewer sees on the next reload. The log's open or closed state survives
' those reloads through browser local storage.
Namespace Services

Friend NotInheritable Class LadderHtmlWriter

    ''' <summary>
    ''' The whole page is built before the disk is touched, so a failure while building leaves any
    ''' existing file at outputPath unchanged.
    ''' </summary>
    Public Shared Sub Write(stairs As IReadOnlyList(Of LadderStair),
                            currentStairNumber As Integer,
                            passedStairNumbers As IReadOnlyCollection(Of Integer),
                            battleLog As IReadOnlyList(Of LadderBattleLogEntry),
                            outputPath As String)
        ' Every exception is swallowed, so the caller gets no signal when building or writing
        ' fails. That includes a Nothing passedStairNumbers or stairs. A bare file name has no
        ' folder to create.
        Try
            Dim html As String = BuildHtml(stairs, currentStairNumber, passedStairNumbers, battleLog)
            Dim folder As String = IO.Path.GetDirectoryName(outputPath)
            ' CreateDirectory does nothing when the folder already exists, so repeated writes to
            ' the same path are fine.
            If Not String.IsNullOrEmpty(folder) Then IO.Directory.CreateDirectory(folder)
            ' The file is overwritten on each call, and UTF-8 here matches the charset the page
            ' declares in its meta tag.
            IO.File.WriteAllText(outputPath, html, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    Private Shared Function BuildHtml(stairs As IReadOnlyList(Of LadderStair),
                                      currentStairNumber As Integer,
                                      passedStairNumbers As IReadOnlyCollection(Of Integer),
                                      battleLog As IReadOnlyList(Of LadderBattleLogEntry)) As String
        ' Copying into a HashSet makes each per-stair lookup constant time and collapses duplicate
        ' numbers.
        Dim passed As New HashSet(Of Integer)(passedStairNumbers)
        ' A Nothing or empty log leaves out both the toggle button and the log block, which is why
        ' the script checks log-body and log-toggle before using them.
        Dim hasBattleLog = battleLog IsNot Nothing AndAlso battleLog.Count > 0
        Dim sb As New System.Text.StringBuilder()

        sb.AppendLine("<!DOCTYPE html>")
        sb.AppendLine("<html lang=""en""><head>")
        sb.AppendLine("<meta charset=""UTF-8"">")
        sb.AppendLine("<meta name=""viewport"" content=""width=device-width, initial-scale=1.0"">")
        sb.AppendLine("<title>Ladder</title>")
        sb.AppendLine("<style>")
        sb.AppendLine("  * { box-sizing: border-box; margin: 0; padding: 0; }")
        sb.AppendLine("  body { background: transparent; font-family: Inter var experimental, Inter var, Inter, -apple-system, BlinkMacSystemFont, 'Segoe UI', sans-serif; color: white; display: flex; flex-direction: column; align-items: center; padding: 8px; }")
        ' column-reverse stacks stairs bottom-up, so the first stair in the list is drawn at the
        ' bottom of the ladder.
        sb.AppendLine("  .ladder { display: flex; flex-direction: column-reverse; gap: 4px; width: fit-content; overflow: visible; }")
        sb.AppendLine("  .stair { background: rgba(60,60,60,0.85); border-radius: 6px; padding: 6px 10px; display: flex; align-items: center; gap: 8px; transition: all 0.3s; }")
        sb.AppendLine("  .stair.passed { background: rgba(30,90,30,0.85); }")
        ' A stair can carry both current and passed; this rule follows .stair.passed with equal
        ' specificity, so the current background wins.
        sb.AppendLine("  .stair.current { background: rgba(60,60,80,0.85); border: 1px solid rgba(255,255,255,0.6); padding: 9px 12px; font-size: 1.12em; width: 110%; margin-left: -5%; }")
        sb.AppendLine("  .stair-num { min-width: 22px; font-weight: bold; opacity: 0.7; font-size: 0.85em; }")
        sb.AppendLine("  .stair-goal { font-size: 0.92em; opacity: 0.85; }")
        sb.AppendLine("  .stair-prize { display: inline-block; font-weight: bold; }")
        sb.AppendLine("  .stair.current .stair-prize { text-shadow: 0 0 5px #aaf, 0 0 10px #88f, 0 0 18px #66f, 0 0 28px #44f; border: 1px solid rgba(180,180,255,0.7); border-radius: 4px; padding: 1px 6px; background: rgba(80,80,180,0.3); }")
        sb.AppendLine("  .check { color: #7f7; margin-left: 8px; font-size: 1.1em; }")
        sb.AppendLine("  .log-toggle { background: none; border: none; color: white; font-size: 14px; cursor: pointer; margin-top: 8px; padding: 2px 10px; text-shadow: 0 0 4px rgba(255,255,255,0.7), 0 0 8px rgba(255,255,255,0.4); }")
        sb.AppendLine("  .log { width: fit-content; min-width: 100%; margin-top: 4px; background: transparent; overflow: hidden; }")
        sb.AppendLine("  .log-body { max-height: 140px; overflow-y: auto; }")
        sb.AppendLine("  .log-row { display: flex; gap: 6px; padding: 3px 10px; font-size: 0.82em; background: rgba(20,20,40,0.75); border-bottom: 1px solid rgba(255,255,255,0.05); }")
        sb.AppendLine("  .log-row:last-child { border-bottom: none; }")
        sb.AppendLine("  .log-map { flex: 1; opacity: 0.9; }")
        sb.AppendLine("  .log-dmg { min-width: 38px; text-align: right; opacity: 0.75; }")
        sb.AppendLine("  .log-k   { min-width: 18px; text-align: right; opacity: 0.75; }")
        sb.AppendLine("  .log-up   { color: #7f7; min-width: 18px; text-align: center; }")
        sb.AppendLine("  .log-down { color: #f77; min-width: 18px; text-align: center; }")
        sb.AppendLine("  .log-stay { color: #aaa; min-width: 18px; text-align: center; }")
        sb.AppendLine("</style>")
        sb.AppendLine("<script>")
        ' The key holds '1' when the log is open; any other or missing value counts as closed.
        sb.AppendLine("var LOG_KEY='wsp-log-open';")
        ' Flips the stored flag first and then applies it to the body and arrow, so the state the
        ' user picks is the one the load handler restores.
        sb.AppendLine("function toggleLog(){var o=localStorage.getItem(LOG_KEY)==='1';o=!o;localStorage.setItem(LOG_KEY,o?'1':'0');var b=document.getElementById('log-body'),t=document.getElementById('log-toggle');if(b)b.style.display=o?'block':'none';if(t)t.textContent=o?'▲':'▼';}")
        ' The log body is written hidden, so this only has to open it when the stored flag is '1'.
        sb.AppendLine("window.addEventListener('load',function(){var o=localStorage.getItem(LOG_KEY)==='1';if(o){var b=document.getElementById('log-body'),t=document.getElementById('log-toggle');if(b)b.style.display='block';if(t)t.textContent='▲';}});")
        ' Reloading picks up the file that Write rewrites; the local storage flag is what keeps
        ' the log open across these reloads.
        sb.AppendLine("setTimeout(function(){location.reload()},5000);")
        sb.AppendLine("</script>")
        sb.AppendLine("</head><body>")
        sb.AppendLine("<div class=""ladder"">")

        For Each stair In stairs
            ' A stair equal to currentStairNumber that is also in the passed set gets both
            ' classes, giving "stair current passed".
            Dim isCurrent = stair.Number = currentStairNumber
            Dim isPassed = passed.Contains(stair.Number)
            Dim cssClass = "stair"
            If isCurrent Then cssClass &= " current"
            If isPassed Then cssClass &= " passed"

            Dim retryText As String
            ' A Retries of 999 shows one glyph on the current stair and the infinity glyph
            ' elsewhere. Any other value prints as a number, for example 3 gives "3", and no value
            ' prints infinity.
            If stair.Retries.HasValue AndAlso stair.Retries.Value = 999 Then
                retryText = If(isCurrent, "&#x1F512;", "&#x221E;")
            ElseIf stair.Retries.HasValue Then
                retryText = stair.Retries.Value.ToString()
            Else
                retryText = "&#x221E;"
            End If
            ' A missing kill goal shows an em dash instead of a number.
            Dim killsText = If(stair.FragsGoal.HasValue, stair.FragsGoal.Value.ToString(), "—")

            sb.Append($"  <div class=""{cssClass}"">")
            sb.Append($"<span class=""stair-num"">#{stair.Number}</span>")
            sb.Append($"<span class=""stair-body"">")
            sb.Append($"<span class=""stair-goal"">&#128293; {stair.DamageGoal} &nbsp; &#128481; {killsText}")
            ' The prize block is left out when the text is null, empty or only whitespace;
            ' otherwise the text is escaped.
            If Not String.IsNullOrWhiteSpace(stair.Prize) Then
                sb.Append($" &nbsp; <span class=""stair-prize"">&#127942; {EscapeHtml(stair.Prize)}</span>")
            End If
            sb.Append($" &nbsp; &#x21BA; {retryText}</span>")
            sb.Append("</span>")
            ' The check mark follows only passed stairs, including a passed stair that is also
            ' current.
            If isPassed Then sb.Append("<span class=""check"">&#10003;</span>")
            sb.AppendLine("</div>")
        Next

        sb.AppendLine("</div>")

        If hasBattleLog Then
            ' The button starts with the down arrow to match the hidden body; the load handler
            ' switches it when the stored state is open.
            sb.AppendLine("<button class=""log-toggle"" id=""log-toggle"" onclick=""toggleLog()"">&#9660;</button>")
            sb.AppendLine("<div class=""log"">")
            ' These ids must match the ones the script looks up with getElementById, or toggling
            ' and restoring stop working.
            sb.AppendLine("  <div class=""log-body"" id=""log-body"" style=""display:none"">")

            For Each entry In battleLog
                Dim tierCss As String
                Dim arrow As String
                ' Up and Down get coloured arrows; every other outcome falls through to the grey
                ' dash.
                Select Case entry.Outcome
                    Case BattleOutcome.Up
                        tierCss = "log-up" : arrow = "&#9650;"
                    Case BattleOutcome.Down
                        tierCss = "log-down" : arrow = "&#9660;"
                    Case Else
                        tierCss = "log-stay" : arrow = "&#8212;"
                End Select

                ' Only the map name is escaped; damage and kills are written in their default
                ' string form.
                sb.AppendLine($"    <div class=""log-row""><span class=""log-map"">{EscapeHtml(entry.MapName)}</span><span class=""log-dmg"">{entry.Damage}</span><span class=""log-k"">{entry.Kills}</span><span class=""{tierCss}"">{arrow}</span></div>")
            Next

            sb.AppendLine("  </div>")
            sb.AppendLine("</div>")
        End If

        sb.AppendLine("</body></html>")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' The ampersand is replaced first so the entities added by the later replacements are not
    ''' escaped again. For example, "&lt;" becomes "&amp;lt;" rather than "&amp;amp;lt;".
    ''' </summary>
    Private Shared Function EscapeHtml(s As String) As String
        Return s.Replace("&", "&amp;") _
                .Replace("<", "&lt;") _
                .Replace(">", "&gt;") _
                .Replace("""", "&quot;")
    End Function

End Class

End Namespace

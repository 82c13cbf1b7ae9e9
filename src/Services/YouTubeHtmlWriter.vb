' Renders like and viewer counts into a small two-row HTML page and writes it to outputPath,
' replacing any earlier content; a browser showing the file reloads it every five seconds, so each
' new call shows up on the next reload.
Imports System.IO
Imports System.Text

Namespace Services

''' <summary>
''' Writes an auto-refreshing HTML file
''' displaying YouTube like and viewer counts.
''' </summary>
Public Class YouTubeHtmlWriter

    ''' <summary>
    ''' The whole page is rebuilt on every call, and only the two formatted numbers are inserted
    ''' into it.
    ''' </summary>
    Public Shared Sub Write(likes As Long, viewers As Long, outputPath As String)
        Dim sb As New StringBuilder()
        sb.AppendLine("<!DOCTYPE html>")
        sb.AppendLine("<html><head>")
        sb.AppendLine("<meta charset=""utf-8"">")
        ' The refresh tag makes the viewing browser reload the file every 5 seconds.
        sb.AppendLine("<meta http-equiv=""refresh"" content=""5"">")
        sb.AppendLine("<style>")
        sb.AppendLine("* { margin:0; padding:0; box-sizing:border-box; }")
        sb.AppendLine("body { background:transparent; font-family:'Segoe UI',Arial,sans-serif; padding:8px 12px; }")
        sb.AppendLine(".row { display:flex; align-items:center; gap:10px; margin-bottom:6px; }")
        sb.AppendLine(".label { color:#f97; font-size:13px; text-transform:uppercase; letter-spacing:.05em; min-width:70px; }")
        sb.AppendLine(".value { color:#7f7; font-size:22px; font-weight:700;")
        sb.AppendLine("         text-shadow:0 0 5px #0f0,0 0 10px #0f0; }")
        sb.AppendLine("</style>")
        sb.AppendLine("</head><body>")
        sb.AppendLine("<div class=""row"">")
        sb.AppendLine("  <span class=""label"">Likes</span>")
        ' N0 adds group separators and drops decimals using the current culture, so 12345 shows as
        ' "12,345" under en-US.
        sb.AppendLine($"  <span class=""value"">{likes:N0}</span>")
        sb.AppendLine("</div>")
        sb.AppendLine("<div class=""row"">")
        sb.AppendLine("  <span class=""label"">Viewers</span>")
        sb.AppendLine($"  <span class=""value"">{viewers:N0}</span>")
        sb.AppendLine("</div>")
        sb.AppendLine("</body></html>")
        ' Overwrites the file in a single call, writing UTF-8 to match the charset meta tag.
        File.WriteAllText(outputPath, sb.ToString(), Encoding.UTF8)
    End Sub

End Class

End Namespace

' Watches the battle_stats folder under the configured install path for new JSON stats files,
' turns each Onslaught battle into a rating and history entry, and renders an HTML widget from a
' template. Start runs a Threading.Timer whose TimerCallback calls ProcessOnce. ProcessOnce takes
' a file from GetNewStatsFile, which returns a pending retry file first and otherwise the oldest
' untracked one. It reads the file with OnslaughtJsonReader, updates the shared TrackerState,
' writes the widget through HtmlFileOutput and raises BattleProcessed. TrackerState holds the
' history, tracked names, retry counters, last rating and boost baseline. The docs ask for
' PushInitialState to be called before Start, and Stop or Dispose ends polling.
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json.Linq

Namespace Services

Public Class OnslaughtTracker
    Implements IDisposable

    ' ── Events ────────────────────────────────────────────────────────────────

    Public Event LogMessage(ByVal message As String)
    Public Event StatusChanged(ByVal status As String)
    Public Event TrackerError(ByVal message As String)
    ''' <summary>
    ''' When ProcessOnce runs from the timer, this event and the others are raised on a thread-pool
    ''' thread, so handlers that touch UI must marshal to their own thread.
    ''' </summary>
    Public Event BattleProcessed( _
        ByVal rating As OnslaughtRating, _
        ByVal history As IReadOnlyList(Of OnslaughtHistoryItem), _
        ByVal boost As Integer, _
        ByVal qualActive As Boolean)

    ' ── Instance fields ────────────────────────────────────────────────────────

    Private ReadOnly _state As TrackerState
    ''' <summary>
    ''' Guards replacing and disposing _timer, so Start and Stop called from different threads do
    ''' not race on the field.
    ''' </summary>
    Private ReadOnly _timerLock As New Object()
    Private _timer As Threading.Timer = Nothing
    ''' <summary>
    ''' Holds 0 or 1 and is set through Interlocked.Exchange, so a tick that fires while ProcessOnce
    ''' is still running skips instead of touching the shared state at the same time.
    ''' </summary>
    Private _isProcessing As Integer = 0

    ' ── Constructor ────────────────────────────────────────────────────────────

    Public Sub New(cfg As TrackerConfig)
        If cfg Is Nothing Then Throw New ArgumentNullException(NameOf(cfg))
        _state = New TrackerState(cfg)

        ' Load COMP7 config so RankName/DivisionName/RankId/DivisionId are populated
        ' from the very first file.
        _state.Comp7Config = LoadComp7Config()

        ' Seed LastRating from the config so PushInitialState has a valid base.
        ' The first battle processed by ProcessOnce will overwrite LastRating with fresh data.
        If _state.Comp7Config IsNot Nothing AndAlso cfg.StartPoints > 0 Then
            ' Runs only when the rank config loaded and StartPoints is positive; otherwise
            ' LastRating keeps whatever TrackerState gave it.
            Dim seed As OnslaughtRating = _state.Comp7Config.GetCurrentRatingByPoints(cfg.StartPoints)
            If seed IsNot Nothing Then _state.LastRating = seed
        End If
    End Sub

    ''' <summary>
    ''' Loads the COMP7 rank config from the application's config directory.
    ''' Returns Nothing if the file is missing or cannot be parsed.
    ''' </summary>
    Private Shared Function LoadComp7Config() As Comp7Config
        ' Resolved against the application base directory, not the current working directory.
        Dim path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config", "comp7-ranks.json")
        If Not IO.File.Exists(path) Then Return Nothing
        Try
            ' A read failure or malformed JSON is caught and yields Nothing, and ProcessOnce then
            ' builds ratings from LastRating instead.
            Return New Comp7Config(JObject.Parse(IO.File.ReadAllText(path, Text.Encoding.UTF8)))
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Start the tracker — begins the polling timer.
    ''' The caller is responsible for pushing the initial widget state
    ''' via <see cref="PushInitialState"/> BEFORE calling Start().
    ''' </summary>
    Public Sub Start()
        RaiseStatus(My.Resources.Strings.TrackerStatus_Running)
        ' Converts PollInterval seconds to milliseconds, truncates, and keeps at least 1 ms: 2.5
        ' gives 2500, 0.0004 gives 0 and is raised to 1. A due time of 0 makes the first poll run
        ' at once.
        Dim interval As Integer = Math.Max(1, CInt(Math.Truncate(_state.Config.PollInterval * 1000.0)))
        SyncLock _timerLock
            ' Disposing any existing timer first means a second Start call replaces the polling
            ' loop rather than adding a parallel one.
            If _timer IsNot Nothing Then _timer.Dispose()
            _timer = New Threading.Timer(AddressOf TimerCallback, Nothing, 0, interval)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Write the widget HTML with the last known rating and fire
    ''' BattleProcessed so the UI is populated immediately, before the first poll completes.
    ''' Called after LastRating has been seeded from comp7-ranks.json.
    ''' </summary>
    Public Sub PushInitialState()
        Dim seed = _state.LastRating
        ' Returns without writing or raising anything when there is no seeded rating with a rank
        ' name, for example when the rank config is missing or StartPoints is 0.
        If seed Is Nothing OrElse String.IsNullOrEmpty(seed.RankName) Then Return
        Dim emptyHistory As IReadOnlyList(Of OnslaughtHistoryItem) = New List(Of OnslaughtHistoryItem)()
        Try
            ' Boost 0 and qualActive False take the normal branch of HtmlFileOutput, which gives
            ' the "boost" class, an empty session text and an empty history table.
            HtmlFileOutput(_state.Config.Template, seed, emptyHistory, 0, _state.Config.Output, False)
        Catch ex As Exception
            RaiseLog("Initial widget write failed: " & ex.Message)
        End Try
        ' Raised even when the write above failed, so the UI still shows the seed rating.
        RaiseEvent BattleProcessed(seed, emptyHistory, 0, False)
    End Sub

    Public Sub [Stop]()
        SyncLock _timerLock
            If _timer IsNot Nothing Then
                _timer.Dispose()
                _timer = Nothing
            End If
        End SyncLock
        ' The status is raised outside the lock, so event handlers never run while _timerLock is
        ' held.
        RaiseStatus(My.Resources.Strings.Onslaught_StatusIdle)
    End Sub

    Private Sub TimerCallback(ByVal state As Object)
        ' Exchange returns the previous value, so a result of 1 means another tick owns processing
        ' and this one returns at once.
        If Threading.Interlocked.Exchange(_isProcessing, 1) = 1 Then Return
        Try
            ProcessOnce()
        Catch ex As Exception
            RaiseError(ex.Message)
        Finally
            ' Cleared in Finally, so an exception from ProcessOnce cannot leave processing blocked
            ' for every later tick.
            _isProcessing = 0
        End Try
    End Sub

    Public Function GetLastRating() As OnslaughtRating
        Return _state.LastRating
    End Function

    ' ── Core processing ────────────────────────────────────────────────────────

    Public Sub ProcessOnce()
        Dim newStatsFile As String = GetNewStatsFile()

        ' No new file leaves all state unchanged. At most one stats file is handled per call.
        If String.IsNullOrEmpty(newStatsFile) Then
            RaiseStatus(My.Resources.Strings.TrackerStatus_Waiting)
            Return
        End If

        Dim filepath As String = IO.Path.Combine(
            IO.Path.Combine(_state.Config.WotInstallPath, "logs", "battle_stats"),
            newStatsFile)

        Try
            Dim reader As New OnslaughtJsonReader(filepath)
            AddHandler reader.LogMessage, AddressOf RaiseLog

            ' Non-Onslaught files are tracked at once, so later scans never open them again.
            If Not reader.IsOnslaughtBattle() Then
                RaiseLog("Skipping non-Onslaught battle")
                _state.TrackedFiles.Add(newStatsFile)
                Return
            End If

            ' An incomplete file is not tracked, so GetNewStatsFile returns it again as the retry
            ' file. The log line appears only on the first failure, when CountFailedRead returns
            ' True.
            If Not reader.IsStatsValid() Then
                If CountFailedRead(newStatsFile) Then RaiseLog("Stats " & newStatsFile & " missing data, will retry")
                Return
            End If

            ' A successful read of the pending retry file clears the retry state, so a later
            ' failure of another file starts its own count.
            If _state.RetryFile IsNot Nothing AndAlso _
               String.Equals(_state.RetryFile, newStatsFile, StringComparison.OrdinalIgnoreCase) Then
                _state.RetryFile = Nothing
                _state.RetriesMade = 0
            End If

            Dim battleStats As OnslaughtHistoryItem = reader.ExtractBattleStats()
            _state.History.Add(battleStats)
            _state.TrackedFiles.Add(newStatsFile)
            RaiseLog(String.Format( _
                System.Globalization.CultureInfo.InvariantCulture, _
                "New battle: {0} on {1} ({2}{3})", _
                battleStats.Tank, battleStats.Map, _
                If(battleStats.Delta >= 0, "+", String.Empty), _
                battleStats.Delta))

            Dim comp7Rating As OnslaughtRating = Nothing
            If _state.Comp7Config IsNot Nothing Then
                ' The rank config maps the battle to a named rank and division when it is loaded.
                comp7Rating = _state.Comp7Config.GetCurrentRating(battleStats)
            End If

            If comp7Rating Is Nothing Then
                ' Without a config result, the names and division ID are carried over from
                ' LastRating, while RankId and Points come from the new battle.
                comp7Rating = New OnslaughtRating With { _
                    .RankName = _state.LastRating.RankName, _
                    .RankId = battleStats.RankId, _
                    .Points = battleStats.Points, _
                    .DivisionName = _state.LastRating.DivisionName, _
                    .DivisionId = _state.LastRating.DivisionId}
            End If
            _state.LastRating = comp7Rating

            If _state.PredefinedPoints = 0 Then
                ' The baseline is the point total before the first processed battle. For example,
                ' Points 1250 and Delta +30 give a baseline of 1220 and a boost of 30. A later
                ' battle with Points 1190 gives a boost of -30.
                _state.PredefinedPoints = battleStats.Points - battleStats.Delta
            End If
            Dim currentBoost As Integer = battleStats.Points - _state.PredefinedPoints

            ' Keeps the newest HistorySize entries. With 12 entries and HistorySize 10, the first
            ' 2 are skipped, and Math.Max keeps every entry when there are fewer than HistorySize.
            Dim recentHistory As IReadOnlyList(Of OnslaughtHistoryItem) = _
                _state.History.Skip(Math.Max(0, _state.History.Count - _state.Config.HistorySize)).ToList()

            HtmlFileOutput(_state.Config.Template, comp7Rating, recentHistory, currentBoost, _
                           _state.Config.Output, battleStats.QualActive)

            RaiseEvent BattleProcessed(comp7Rating, recentHistory, currentBoost, battleStats.QualActive)
            RaiseStatus(My.Resources.Strings.Tracker_UpdatedAt & " " & Date.Now.ToShortTimeString())

        Catch ex As Exception
            ' The error is reported here and not rethrown, so TimerCallback's catch only sees
            ' failures from GetNewStatsFile.
            RaiseError(String.Format( _
                System.Globalization.CultureInfo.InvariantCulture, _
                "Failed to process stats {0}: {1}", newStatsFile, ex.Message))
            ' A file that throws before it is tracked, such as a pending retry file that was
            ' removed, counts as a failed read: it is retried, then skipped.
            If Not _state.TrackedFiles.Contains(newStatsFile) Then CountFailedRead(newStatsFile)
        End Try
    End Sub

    ''' <summary>
    ''' Counts a failed read of the file. The first failure only records it and returns True;
    ''' with MaxRetries 3 the file is read four times in all before being marked tracked and
    ''' dropped.
    ''' </summary>
    Private Function CountFailedRead(newStatsFile As String) As Boolean
        ' A repeat failure of the pending file only increments the count and returns False. A
        ' different file takes over the single retry slot with a count of 0 and returns True.
        If String.Equals(_state.RetryFile, newStatsFile, StringComparison.OrdinalIgnoreCase) Then
            _state.RetriesMade += 1
            If _state.RetriesMade >= _state.Config.MaxRetries Then
                RaiseLog("Exceeded retries for " & newStatsFile & "; skipping")
                _state.RetryFile = Nothing
                _state.RetriesMade = 0
                _state.TrackedFiles.Add(newStatsFile)
            End If
            Return False
        End If
        _state.RetryFile = newStatsFile
        _state.RetriesMade = 0
        Return True
    End Function

    Private Function GetNewStatsFile() As String
        ' A pending retry file is returned before any scan, so it is re-read on every poll until
        ' it succeeds or is skipped.
        If _state.RetryFile IsNot Nothing Then Return _state.RetryFile

        Dim statsDir As String = IO.Path.Combine(_state.Config.WotInstallPath, "logs", "battle_stats")

        If Not Directory.Exists(statsDir) Then
            RaiseLog("Battle stats directory does not exist: " & statsDir)
            Return Nothing
        End If

        Dim newStatsFile As String = Nothing
        ' Starting at Date.MaxValue lets the first qualifying file win. After that the earliest
        ' timestamp is kept, and equal timestamps fall back to the ordinal smaller name.
        Dim newStatsDateTime As Date = Date.MaxValue

        For Each fileName As String In Directory.EnumerateFiles(statsDir, "*.json")
            Dim name As String = IO.Path.GetFileName(fileName)

            ' TrackedFiles holds bare file names, matching what ProcessOnce adds.
            If _state.TrackedFiles.Contains(name) Then Continue For
            Try
                Dim currentFileDateTime As Date = ParseStatsFileDatetime(name)

                ' Skip files from before this script session — they arrived before our first poll.
                If currentFileDateTime <= _state.ScriptStartTime Then Continue For

                If currentFileDateTime < newStatsDateTime OrElse
                    (currentFileDateTime = newStatsDateTime AndAlso _
                     String.CompareOrdinal(name, newStatsFile) < 0) Then
                    newStatsDateTime = currentFileDateTime
                    newStatsFile = name
                End If
            Catch
            End Try
        Next

        Return newStatsFile
    End Function

    Private Shared Function ParseStatsFileDatetime(ByVal filename As String) As Date
        ' Only the first two underscore parts are used, so a name such as yyyyMMdd_HHmmss_suffix
        ' still parses. A name without an underscore throws.
        Dim parts() As String = IO.Path.GetFileNameWithoutExtension(filename).Split({"_"c})
        If parts.Length < 2 Then
            Throw New FormatException("Filename does not contain enough parts.")
        End If
        ' Only the first two underscore parts of the name without its extension form the
        ' timestamp. A 15-character result (8 + 1 + 6) is parsed with seconds; any other length is
        ' tried as HHmm and throws FormatException if it does not fit.
        Dim dateString As String = String.Format( _
            System.Globalization.CultureInfo.InvariantCulture, _
            "{0}_{1}", parts(0), parts(1))
        ' Battle filenames may include seconds (_150511.json) or just HH+MM (_1637.json);
        ' each format is parsed explicitly with the invariant culture.
        If dateString.Length = 15 Then
            Return Date.ParseExact(dateString, "yyyyMMdd_HHmmss", System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return Date.ParseExact(dateString, "yyyyMMdd_HHmm", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub HtmlFileOutput(ByVal templateFile As String, _
                                ByVal rating As OnslaughtRating, _
                                ByVal history As IEnumerable(Of OnslaughtHistoryItem), _
                                ByVal boost As Integer, _
                                ByVal output As String, _
                                Optional ByVal qualActive As Boolean = False)
        Dim appDir As String = AppContext.BaseDirectory
        ' Relative template and output paths are both resolved against AppContext.BaseDirectory.
        Dim templatePath As String = If(IO.Path.IsPathRooted(templateFile), templateFile,
                                         IO.Path.Combine(appDir, templateFile))
        If Not IO.File.Exists(templatePath) Then
            Throw New IO.FileNotFoundException("Template file not found.", templatePath)
        End If

        Dim raw As String = IO.File.ReadAllText(templatePath, Text.Encoding.UTF8)

        If qualActive Then
            ' Qualification battle — show placeholder in the widget.
            raw = raw.Replace(":rank:", "qualification")
            raw = raw.Replace(":points:", String.Empty)
            ' "-:division:" is replaced before ":division:" so the hyphen in front of the division
            ' goes with it.
            raw = raw.Replace("-:division:", String.Empty)
            raw = raw.Replace(":division:", String.Empty)
            raw = raw.Replace(":boost:", String.Empty)
            raw = raw.Replace(":session:", String.Empty)
            raw = raw.Replace(":OnslaughtHistory:", String.Empty)
        Else
            raw = raw.Replace(":points:", rating.Points.ToString(System.Globalization.CultureInfo.InvariantCulture))
            ' Only Iron, Bronze, Silver and Gold ranks, matched case-insensitively, show a
            ' division. Other ranks drop the hyphenated division token.
            If (New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"Iron", "Bronze", "Silver", "Gold"}).Contains(rating.RankName) Then
                raw = raw.Replace(":division:", rating.DivisionName.ToLower())
            Else
                raw = raw.Replace("-:division:", String.Empty)
            End If
            raw = raw.Replace(":rank:", rating.RankName.ToLowerInvariant())

            Dim boostClass As String
            ' The class depends on the boost sign and on points above 9999. Boost -20 at 10500
            ' points gives "strive-legend", and boost 0 at 800 points gives "boost".
            If boost < 0 Then
                boostClass = If(rating.Points > 9999, "strive-legend", "strive")
            Else
                boostClass = If(rating.Points > 9999, "boost-legend", "boost")
            End If
            raw = raw.Replace(":boost:", boostClass)

            ' Boost 0 gives an empty string, 15 gives "+15" and -15 gives "-15", because the minus
            ' sign comes from the number itself.
            Dim sessionDelta As String = If(boost = 0, String.Empty,
                                            String.Format(System.Globalization.CultureInfo.InvariantCulture,
                                                          "{0}{1}", If(boost < 0, String.Empty, "+"), boost))
            raw = raw.Replace(":session:", sessionDelta)

            Dim sb As New StringBuilder()
            For Each record As OnslaughtHistoryItem In history
                ' A delta of 0 counts as positive and is shown as "+0".
                Dim cssClass As String = If(record.Delta >= 0, "positive", "negative")
                Dim sign As String = If(record.Delta >= 0, "+", String.Empty)
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, _
                                "<tr><td class=""map"">{0}</td><td class=""{1}"">{2}{3}</td></tr>", _
                                record.Map, cssClass, sign, record.Delta)
            Next
            raw = raw.Replace(":OnslaughtHistory:", sb.ToString())
        End If

        Dim outPath As String = If(IO.Path.IsPathRooted(output), output,
                                    IO.Path.Combine(appDir, output))
        Dim outDir As String = IO.Path.GetDirectoryName(outPath)
        ' Creates missing output folders. A bare file name has an empty directory part and skips
        ' this step.
        If Not String.IsNullOrEmpty(outDir) AndAlso Not IO.Directory.Exists(outDir) Then
            IO.Directory.CreateDirectory(outDir)
        End If
        ' Overwrites the whole widget file on each call.
        IO.File.WriteAllText(outPath, raw, Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Resets the widget HTML to the "waiting for qualification" initial state.
    ''' Static utility — callable before or without a constructed tracker instance.
    ''' </summary>
    ''' <param name="templateFile">Absolute path to the widget template HTML file.</param>
    ''' <param name="outputPath">Absolute path to the widget output HTML file.</param>
    Public Shared Sub WriteInitialWidget(ByVal templateFile As String,
                                          ByVal outputPath As String)
        Try
            ' A missing template leaves any existing output untouched. Every exception in this
            ' method is swallowed.
            If Not IO.File.Exists(templateFile) Then Return
            Dim raw As String = IO.File.ReadAllText(templateFile, System.Text.Encoding.UTF8)
            raw = raw.Replace(":rank:", "qualification")
            raw = raw.Replace(":points:", String.Empty)
            raw = raw.Replace("-:division:", String.Empty)
            raw = raw.Replace(":division:", String.Empty)
            raw = raw.Replace(":boost:", String.Empty)
            raw = raw.Replace(":session:", String.Empty)
            raw = raw.Replace(":OnslaughtHistory:", String.Empty)
            Dim dir As String = IO.Path.GetDirectoryName(outputPath)
            ' CreateDirectory does nothing when the folder already exists, so no existence check
            ' is needed here.
            If Not String.IsNullOrEmpty(dir) Then IO.Directory.CreateDirectory(dir)
            IO.File.WriteAllText(outputPath, raw, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Public because ProcessOnce attaches it as the handler for OnslaughtJsonReader.LogMessage,
    ''' which forwards reader messages through this tracker's event.
    ''' </summary>
    Public Sub RaiseLog(ByVal message As String)
        RaiseEvent LogMessage(message)
    End Sub

    Private Sub RaiseStatus(ByVal status As String)
        RaiseEvent StatusChanged(status)
    End Sub

    Private Sub RaiseError(ByVal message As String)
        RaiseEvent TrackerError(message)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose only stops the timer and raises the idle status. The tracker holds no other
        ' disposable resources.
        [Stop]()
    End Sub
End Class

End Namespace

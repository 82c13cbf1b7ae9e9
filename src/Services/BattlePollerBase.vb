' Polls the game's logs/battle_stats folder on a timer, picks the oldest unprocessed JSON stats
' file, reads it and hands the extracted battle to the subclass hook, then announces the completed
' battle app-wide. Each file is processed at most once: it joins the tracked set when it is
' processed, or when it has failed too many times. At most one failing file is held for retry, and
' discovery returns that file before any other. Start and Resume move the start time forward, so
' only battles named after that moment are picked up. Stop, Pause and Dispose remove the timer
' under the same lock that Start and Resume use to create it.
Imports System.Globalization
Imports System.Threading

Namespace Services
    ''' <summary>
    ''' Abstract base class for battle stats pollers.
    ''' Centralises start, stop, pause/resume, file discovery, and battle dispatch so that   
    ''' concrete implementations contain ONLY the delta-accumulation logic (OnBattleProcessed).  
    ''' </summary>
    Public MustInherit Class BattlePollerBase
        Implements IDisposable

        ' ── Configuration & state ──────────────────────────────────────────────
        Protected ReadOnly _config As BattleStatsConfig
        ''' <summary>
        ''' Guards only the creation and disposal of _timer, so overlapping lifecycle calls neither
        ''' leave two timers running nor dispose one twice.
        ''' </summary>
        Protected ReadOnly _timerLock As New Object()
        Protected _timer As System.Threading.Timer
        ''' <summary>
        ''' Set to 1 while a timer callback is inside ProcessOnce, so that overlapping ticks are
        ''' skipped rather than run at the same time.
        ''' </summary>
        Protected _isProcessing As Integer = 0
        ''' <summary>
        ''' Discovery ignores any file whose name-derived time is at or before this moment.
        ''' </summary>
        Protected _startTime As DateTime
        ''' <summary>
        ''' Holds bare file names rather than full paths, compared case-insensitively. It covers
        ''' processed files and files abandoned after retries.
        ''' </summary>
        Protected ReadOnly _trackedFiles As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        ' Retry bookkeeping (shared by all pollers via base file-discovery logic)
        Protected _retryFile As String = Nothing
        ''' <summary>
        ''' Counts failures after the first one for _retryFile. It resets when the file reads
        ''' successfully or is abandoned.
        ''' </summary>
        Protected _retriesMade As Integer = 0

        ' ── Events ─────────────────────────────────────────────────────────────
        Public Event LogMessage(message As String)
        Public Event StatusChanged(status As String)
        Public Event TrackerError(message As String)

        ' ── Abstract hook ──────────────────────────────────────────────────────
        Protected MustOverride Sub OnBattleProcessed(battle As BattleData)

        Protected Sub New(cfg As BattleStatsConfig)
            If cfg Is Nothing Then Throw New ArgumentNullException(NameOf(cfg))
            _config = cfg
        End Sub

        ' ── Lifecycle ──────────────────────────────────────────────────────────

        Public Overridable Sub Start()
            ' The tracked set is emptied here, but the new start time still keeps files dated
            ' before this call out of discovery.
            _startTime = DateTime.Now
            _trackedFiles.Clear()
            _retryFile = Nothing
            _retriesMade = 0

            RaiseStatus(My.Resources.Strings.TrackerStatus_Running)

            ' A PollInterval of 15.0 gives 15000 ms, and 0.0004 truncates to 0 and is raised to 1.
            ' A due time of 0 runs the first poll at once, and any earlier timer is disposed
            ' first.
            Dim intervalMs = Math.Max(1, CInt(Math.Truncate(_config.PollInterval * 1000)))
            SyncLock _timerLock
                _timer?.Dispose()
                _timer = New System.Threading.Timer(AddressOf TimerCallback, Nothing, 0, intervalMs)
            End SyncLock
        End Sub

        Public Overridable Sub [Stop]()
            SyncLock _timerLock
                _timer?.Dispose()
                _timer = Nothing
            End SyncLock
            RaiseStatus(My.Resources.Strings.Onslaught_StatusIdle)
        End Sub

        ''' <summary>
        ''' Unlike Stop, Pause raises no status and keeps the tracked set and the retry state.
        ''' </summary>
        Public Sub Pause()
            SyncLock _timerLock
                _timer?.Dispose()
                _timer = Nothing
            End SyncLock
        End Sub

        Public Sub [Resume]()
            ' Moving the start time forward means battles that finished while paused are never
            ' picked up.
            _startTime = DateTime.Now

            Dim intervalMs = Math.Max(1, CInt(Math.Truncate(_config.PollInterval * 1000)))
            SyncLock _timerLock
                _timer?.Dispose()
                _timer = New System.Threading.Timer(AddressOf TimerCallback, Nothing, 0, intervalMs)
            End SyncLock
            RaiseStatus(My.Resources.Strings.TrackerStatus_Running)
        End Sub

        ' ── Polling ────────────────────────────────────────────────────────────

        Private Sub TimerCallback(state As Object)
            ' Exchange returns the previous value. If it is 1, another tick is still working, so
            ' this one leaves without touching the flag.
            If Interlocked.Exchange(_isProcessing, 1) = 1 Then Return
            Try
                ProcessOnce()
            Catch ex As Exception
                RaiseError(ex.Message)
            Finally
                ' A plain write is enough here, because only the callback that set the flag to 1
                ' reaches this line.
                _isProcessing = 0
            End Try
        End Sub

        Public Sub ProcessOnce()
            ' This is either the pending retry file or the earliest new file after the start time.
            Dim newFile = GetNewStatsFile()
            If String.IsNullOrEmpty(newFile) Then
                RaiseStatus(My.Resources.Strings.TrackerStatus_Waiting)
                Return
            End If

            Dim battleStatsDir = System.IO.Path.Combine(_config.WotInstallPath, "logs", "battle_stats")
            Dim battleStatsPath = System.IO.Path.Combine(battleStatsDir, newFile)

            Try
                Dim reader = New BattleStatsJsonReader(battleStatsPath)
                ' Reader messages are forwarded through this poller's own LogMessage event.
                AddHandler reader.LogMessage, AddressOf RaiseLog

                Dim battleStats As BattleData

                ' Only the first failure is logged, and later failures are counted silently.
                ' Returning keeps the file as _retryFile, so the next tick reads it again.
                If Not reader.IsStatsValid(_config.SquadMode) Then
                    If CountFailedRead(newFile) Then RaiseLog($"Battle stats {newFile} missing data, scheduling retry")
                    Return
                End If

                ' A valid read of the pending retry file clears the retry state, so the next
                ' discovery scans the folder again.
                If _retryFile IsNot Nothing AndAlso
                   String.Equals(_retryFile, newFile, StringComparison.OrdinalIgnoreCase) Then
                    _retryFile = Nothing
                    _retriesMade = 0
                End If

                If _config.SquadMode Then
                    battleStats = reader.ExtractSquadStats(_config.SquadMembers)
                Else
                    battleStats = reader.ExtractBattleStats()
                End If

                ' Stamp the time taken from the file name so each running total is dated to
                ' the moment the battle finished, not the wall-clock time of processing.
                Try
                    battleStats.RecordedAt = ParseStatsFileDatetime(newFile)
                Catch
                    battleStats.RecordedAt = DateTime.Now
                End Try

                ' The file is marked tracked before the hook runs. If the hook then throws, the
                ' catch sees it as tracked and does not count a failed read, so it is not
                ' processed twice.
                _trackedFiles.Add(newFile)

                RaiseLog($"New battle: Map={battleStats.Map}, Damage={battleStats.DamageDealt}, Kills={battleStats.Kills}, Win={battleStats.Win}")

                OnBattleProcessed(battleStats)

                ' Listeners receive the bare file name as the battle id.
                AppEventBus.RaiseBattleCompleted(newFile)

            Catch ex As Exception
                RaiseError($"Failed to process battle stats {newFile}: {ex.Message}")
                ' A file that throws before it is marked as tracked, for example a pending retry
                ' file that was removed, counts as a failed read: it is retried, then skipped.
                If Not _trackedFiles.Contains(newFile) Then CountFailedRead(newFile)
            End Try
        End Sub

        ''' <summary>
        ''' Counts a failed read of the file. Returns True on its first failure; after MaxRetries
        ''' more, the file is marked as tracked and so skipped.
        ''' </summary>
        Private Function CountFailedRead(newFile As String) As Boolean
            ' With MaxRetries 16, the first failure stores the file and returns True. Each later
            ' failure adds one, and the 16th later failure reaches 16 and abandons the file, so 17
            ' failed reads in all. A MaxRetries of 0 or less abandons the file on its second
            ' failure.
            If String.Equals(_retryFile, newFile, StringComparison.OrdinalIgnoreCase) Then
                _retriesMade += 1
                If _retriesMade >= _config.MaxRetries Then
                    RaiseLog($"Exceeded retries for {newFile}; skipping")
                    _retryFile = Nothing
                    _retriesMade = 0
                    _trackedFiles.Add(newFile)
                End If
                Return False
            End If
            _retryFile = newFile
            _retriesMade = 0
            Return True
        End Function

        ' ── File discovery ─────────────────────────────────────────────────────

        Protected Function GetNewStatsFile() As String
            ' The pending retry file is returned without checking that it still exists. If it is
            ' missing, it fails in ProcessOnce and is counted as a failed read.
            If _retryFile IsNot Nothing Then Return _retryFile

            Dim battleStatsDir = System.IO.Path.Combine(_config.WotInstallPath, "logs", "battle_stats")
            If Not System.IO.Directory.Exists(battleStatsDir) Then
                RaiseLog("Battle stats directory does not exist: " & battleStatsDir)
                Return Nothing
            End If

            Dim earliestFile As String = Nothing
            Dim earliestTime As DateTime = DateTime.MaxValue

            For Each fullPath In System.IO.Directory.EnumerateFiles(battleStatsDir, "*.json")
                Dim name = System.IO.Path.GetFileName(fullPath)
                If _trackedFiles.Contains(name) Then Continue For

                ' TrackOnly works as a case-insensitive substring filter on the file name, and an
                ' empty value turns it off.
                If Not String.IsNullOrEmpty(_config.TrackOnly) AndAlso
                   name.IndexOf(_config.TrackOnly, StringComparison.OrdinalIgnoreCase) < 0 Then
                    Continue For
                End If

                Dim fileTime As DateTime
                Try
                    fileTime = ParseStatsFileDatetime(name)
                Catch
                    Continue For
                End Try

                If fileTime <= _startTime Then Continue For
                ' Ties on the timestamp go to the name that comes first in ordinal order, which
                ' keeps the choice independent of enumeration order.
                If fileTime < earliestTime OrElse
                   (fileTime = earliestTime AndAlso
                    String.CompareOrdinal(name, earliestFile) < 0) Then
                    earliestTime = fileTime
                    earliestFile = name
                End If
            Next

            ' Returns Nothing when no file qualifies, which ProcessOnce reports as the waiting
            ' status.
            Return earliestFile
        End Function

        ''' <summary>
        ''' The first two underscore-separated parts of the name without its extension must be
        ''' yyyyMMdd and HHmmss (15 characters when joined) or HHmm. The result has Unspecified kind
        ''' and is compared with local time.
        ''' </summary>
        Protected Shared Function ParseStatsFileDatetime(filename As String) As DateTime
            ' First parts of 8 and 6 digits join to 15 characters and are read with seconds. Parts
            ' of 8 and 4 digits join to 13 characters and are read with seconds set to zero. Any
            ' other shape makes ParseExact throw FormatException, which callers treat as an
            ' unusable name.
            Dim parts = System.IO.Path.GetFileNameWithoutExtension(filename).Split("_"c)
            If parts.Length < 2 Then Throw New FormatException("Filename does not contain enough parts.")
            Dim datePart = $"{parts(0)}_{parts(1)}"
            If datePart.Length = 15 Then
                Return DateTime.ParseExact(datePart, "yyyyMMdd_HHmmss", CultureInfo.InvariantCulture)
            Else
                Return DateTime.ParseExact(datePart, "yyyyMMdd_HHmm", CultureInfo.InvariantCulture)
            End If
        End Function

        ' ── Raise helpers ──────────────────────────────────────────────────────

        Public Sub RaiseLog(message As String)
            RaiseEvent LogMessage(message)
        End Sub

        Protected Sub RaiseStatus(status As String)
            RaiseEvent StatusChanged(status)
        End Sub

        Protected Sub RaiseError(message As String)
            RaiseEvent TrackerError(message)
        End Sub

        ' ── Dispose ────────────────────────────────────────────────────────────

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing stops the timer and raises the idle status, but a callback that is already
            ' running may still finish.
            [Stop]()
        End Sub

    End Class
End Namespace

' Client for the OBS WebSocket v5 protocol that connects to OBS, authenticates, creates the
' overlay sources it needs and then keeps them updated with text values and browser events.
' Configure stores the endpoint, and ConnectAsync opens the socket and runs the handshake by
' reading frames directly; only after the handshake does it start a background receive loop. From
' then on, every call goes through SendRequestAsync: it registers a TaskCompletionSource in
' _pending under a fresh request id and sends under the send lock, and the receive loop completes
' that waiter when the matching response arrives. The Ensure methods read the current scene and
' input list, create any missing sources and set per-widget flags. The Push methods depend on
' those flags: text pushes run the ensure step on demand, while event pushes do nothing until
' their source has been ensured. DisconnectInternal clears every flag and the cached text kind,
' and cancels all waiting requests, so each new connection checks OBS again.
Imports System.Collections.Concurrent
Imports System.Net.WebSockets
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Services
    Public Class ObsService

        ' Tcp connection
        Private _host As String = "localhost"
        ''' <summary>
        ''' Fallback port that Configure uses when it is given zero or a negative number.
        ''' </summary>
        Private _port As Integer = 4455
        ''' <summary>
        ''' Used only when the Hello frame carries an authentication block. Configure turns a
        ''' Nothing password into an empty string.
        ''' </summary>
        Private _password As String = ""
        ''' <summary>
        ''' A new socket is created on each ConnectAsync, and DisconnectInternal sets this back to
        ''' Nothing. ReadNextMessageAsync and SendRawAsync use it directly, so they need a connect
        ''' to have run first.
        ''' </summary>
        Private _ws As ClientWebSocket
        ''' <summary>
        ''' Its token is passed to every receive and send. DisconnectInternal cancels it before
        ''' disposing the socket, so operations still in progress stop.
        ''' </summary>
        Private _cts As Threading.CancellationTokenSource
        ' A websocket takes one send at a time, and the pushes send several requests together.
        Private ReadOnly _sendLock As New Threading.SemaphoreSlim(1, 1)

        ' In-flight requests: requestId -> TaskCompletionSource<JObject>
        Private ReadOnly _pending As New ConcurrentDictionary(Of String, TaskCompletionSource(Of JObject))

        ' Connection status tracking
        Private _connected As Boolean = False
        ''' <summary>
        ''' Set once the stats text sources are known to exist. PushStatsAsync reads it to decide
        ''' whether to run EnsureStatsSourcesAsync first. Like the flags below it, it is cleared on
        ''' every disconnect.
        ''' </summary>
        Private _sourcesEnsured As Boolean = False
        ''' <summary>
        ''' Read by PushSquadStatsAsync, which runs the squad ensure step while this flag is false.
        ''' </summary>
        Private _squadSourcesEnsured As Boolean = False
        ''' <summary>
        ''' While false, PushOnslaughtAsync returns without emitting anything.
        ''' </summary>
        Private _onslaughtSourceEnsured As Boolean = False
        Private _ladderSourceEnsured As Boolean = False
        ''' <summary>
        ''' While false, PushVersusAsync returns without emitting anything.
        ''' </summary>
        Private _versusSourceEnsured As Boolean = False
        Private _youTubeSourceEnsured As Boolean = False

        ' Cached text input kind — resolved from OBS on first connect
        Private _resolvedTextKind As String = Nothing

        ' Priority-ordered list of text input kinds to try, highest preference first.
        ' text_gdiplus_v2  = GDI+ plugin ≥ OBS 28  (v2 = newer API with per-glyph styling)
        ' text_gdiplus     = GDI+ plugin < OBS 28  (legacy renderer, widely available)
        ' text_ft2_source_v2 = FreeType source (cross-platform, v2 variant)
        ' If none of these exist in OBS we surface a clear error rather than
        ' silently creating a broken source.
        Private Shared ReadOnly TextKindCandidates As String() = {
            "text_gdiplus_v2",
            "text_gdiplus",
            "text_ft2_source_v2",
            "text_ft2_source",
            "text_pango_source"
        }

        ''' <summary>
        ''' When false, DbgLog returns immediately, so no [DBG] lines reach StatusChanged.
        ''' </summary>
        Private _DebugMode As Boolean = False
        Public Property DebugMode As Boolean
            Get
                Return _DebugMode
            End Get
            Set(value As Boolean)
                _DebugMode = value
            End Set
        End Property


        ''' <summary>
        ''' True only from a completed handshake until a disconnect or a failure of the receive
        ''' loop.
        ''' </summary>
        Public ReadOnly Property IsConnected As Boolean
            Get
                Return _connected
            End Get
        End Property

        ' Events for status reporting
        Public Event StatusChanged(ByVal message As String)

        ' Debug logging lines
        Private Sub DbgLog(msg As String)
            If Not _DebugMode Then Return
            ' Debug lines go through the same event as normal status messages, and only the [DBG]
            ' prefix tells them apart.
            RaiseEvent StatusChanged($"[DBG] {msg}")
        End Sub

        ''' <summary>
        ''' Only stores the values; they take effect at the next ConnectAsync. Example:
        ''' Configure(Nothing, 0, Nothing) results in localhost, port 4455 and a password that is an
        ''' empty string.
        ''' </summary>
        Public Sub Configure(ByVal host As String, ByVal port As Integer, ByVal password As String)
            _host = If(String.IsNullOrEmpty(host), "localhost", host)
            _port = If(port > 0, port, 4455)
            _password = If(password, "")
        End Sub

        ''' <summary>
        ''' Public teardown that also reports "Disconnected". DisconnectInternal itself raises no
        ''' event, so ConnectAsync can call it quietly before reconnecting.
        ''' </summary>
        Public Sub Disconnect()
            DisconnectInternal()
            RaiseEvent StatusChanged("Disconnected")
        End Sub

        ''' <summary>
        ''' Clears all per-connection state: connection and ensure flags, the resolved text kind,
        ''' the socket and the pending requests. The next connection therefore queries OBS from
        ''' scratch.
        ''' </summary>
        Private Sub DisconnectInternal()
            _connected = False
            _sourcesEnsured = False
            _squadSourcesEnsured = False
            _onslaughtSourceEnsured = False
            _ladderSourceEnsured = False
            _versusSourceEnsured = False
            _youTubeSourceEnsured = False
            _resolvedTextKind = Nothing
            ' Cancels first, then disposes. Any error from either step is swallowed so that the
            ' rest of the cleanup still runs.
            Try
                _cts?.Cancel()
                _ws?.Dispose()
            Catch
            End Try
            _ws = Nothing
            ' Fail all in-flight requests
            For Each tcs In _pending.Values
                ' Cancelling each waiter makes its awaiting SendRequestAsync throw an
                ' OperationCanceledException. The public Ensure and Push methods catch that
                ' silently.
                tcs.TrySetCanceled()
            Next
            _pending.Clear()
        End Sub

        '-------------------------------------------------------------------------------------------
        ' Confirms whether a requestStatus block in an OBS response indicates success.
        ' OBS responses look like:
        '   "requestStatus": { "result": true, "code": 100 }
        '   "requestStatus": { "result": false, "code": 604, "comment": "..." }
        Private Function CheckRequestSuccess(ByVal response As JObject, ByVal requestType As String) As Boolean
            ' A response with no requestStatus object counts as success. A status with no "result"
            ' also counts as success, because result is a nullable Boolean that defaults to True.
            ' Example: {"result": false, "code": 604} returns False, while {"code": 100} returns
            ' True.
            Dim status = TryCast(response("requestStatus"), JObject)
            If status Is Nothing Then
                DbgLog($"{requestType}: no requestStatus in response – assuming success")
                Return True
            End If
            Dim result = status("result")?.ToObject(Of Boolean)()
            Dim code = status("code")?.ToString()
            Dim comment = status("comment")?.ToString()
            DbgLog($"{requestType} status: result={result} code={code} comment={If(comment, "(none)")}")
            Return result.GetValueOrDefault(True)
        End Function

        '-------------------------------------------------------------------------------------------
        ' Builds the OBS WebSocket v5 authentication string.
        ' Formula: base64(sha256(base64(sha256(password + salt)) + challenge))
        ' Reference: https://github.com/obsproject/obs-websocket/blob/master/docs/generated/protocol.md
        Private Shared Function ComputeAuth(ByVal password As String, ByVal salt As String, ByVal challenge As String) As String
            Using sha As SHA256 = SHA256.Create()
                ' The intermediate secret is the Base64 text, not the raw hash bytes. The
                ' challenge is appended to that text and hashed again with the same SHA256
                ' instance.
                Dim secret As String = Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(password & salt)))
                Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(secret & challenge)))
            End Using
        End Function

        '-------------------------------------------------------------------------------------------
        ' Opcodes we care about
        Private Enum ObsOp
            ''' <summary>
            ''' These values are the op numbers written into outgoing frames and compared against
            ''' incoming ones. Only these five are used.
            ''' </summary>
            Hello = 0
            Identify = 1
            Identified = 2
            Request = 6
            RequestResponse = 7
        End Enum

        '-------------------------------------------------------------------------------------------
        ' Connect to OBS Websocket v5
        Public Async Function ConnectAsync() As Task
            Try
                DbgLog($"ConnectAsync → ws://{_host}:{_port}")
                ' Tearing down first means a reconnect drops the old socket and cancels requests
                ' still waiting on the old connection. A fresh CancellationTokenSource follows,
                ' because the old one has been cancelled.
                DisconnectInternal()
                _ws = New ClientWebSocket()
                _cts = New Threading.CancellationTokenSource()
                Await _ws.ConnectAsync(New Uri($"ws://{_host}:{_port}"), _cts.Token)
                DbgLog("TCP connected, starting handshake")
                ' The handshake reads frames directly, so it has to finish before the receive loop
                ' starts; otherwise both would compete for the same incoming frames.
                Await HandshakeAsync()
                ' Set only after the handshake succeeds, so Ensure and Push calls made before this
                ' point return early.
                _connected = True
                _sourcesEnsured = False
                ' Started without awaiting. Failures in the loop are reported by its own catch
                ' block, not by this method.
                Task.Run(Function() ReceiveLoopAsync())
                RaiseEvent StatusChanged("Connected")
            Catch ex As Exception
                ' Closes a socket left open by a failed handshake.
                DisconnectInternal()
                ' Nothing is rethrown. Callers learn of a failure only from the "Error: ..."
                ' status and from IsConnected staying false.
                RaiseEvent StatusChanged($"Error: {ex.Message}")
                DbgLog($"ConnectAsync exception: {ex}")
            End Try
        End Function

        '-------------------------------------------------------------------------------------------
        ' Performs the OBS WebSocket v5 handshake:
        '  1 Read Hello  (op 0), extract optional auth challenge
        '  2 Send Identify (op 1)
        '  3 Read Identified (op 2)
        Private Async Function HandshakeAsync() As Task
            ' 1. Wait for Hello
            DbgLog("Waiting for Hello frame…")
            Dim helloMsg As JObject = Await ReadNextMessageAsync()
            DbgLog($"← Hello: {helloMsg.ToString(Formatting.None)}")
            ' The first frame must be Hello. Anything else throws here, and ConnectAsync's catch
            ' tears the connection down.
            If CInt(helloMsg("op")) <> ObsOp.Hello Then
                Throw New InvalidOperationException($"Expected Hello (op=0) but got op={helloMsg("op")}")
            End If
            ' The Hello payload carries the server's rpcVersion and, when a password is set in
            ' OBS, an authentication object with salt and challenge.
            Dim helloData = CType(helloMsg("d"), JObject)
            Dim obsRpcVersion = helloData("rpcVersion")?.ToString()
            DbgLog($"OBS rpcVersion={obsRpcVersion}")

            ' 2. Send Identify
            Dim authString As String = ""
            Dim authInfo = helloData("authentication")
            ' Without an authentication block, the Identify frame is sent with authentication set
            ' to an empty string.
            If authInfo IsNot Nothing Then
                DbgLog("Authentication required, computing response")
                authString = ComputeAuth(_password, authInfo("salt").ToString(), authInfo("challenge").ToString())
            Else
                DbgLog("No authentication required")
            End If

            ' Requests rpcVersion 1 with an eventSubscriptions mask of 0. After Identified, the
            ' loop forwards only RequestResponse frames; other ops are logged and dropped.
            Dim identify = New JObject(
                New JProperty("op", CInt(ObsOp.Identify)),
                New JProperty("d", New JObject(
                    New JProperty("rpcVersion", 1),
                    New JProperty("authentication", authString),
                    New JProperty("eventSubscriptions", 0)
                ))
            ).ToString(Formatting.None)

            DbgLog($"→ Identify: {identify}")
            ' Goes through SendRawAsync, so even the handshake frame is sent under the send lock.
            Await SendRawAsync(identify)

            ' 3. Wait for Identified
            DbgLog("Waiting for Identified frame…")
            Dim identMsg As JObject = Await ReadNextMessageAsync()
            DbgLog($"← Identified: {identMsg.ToString(Formatting.None)}")
            ' Any reply other than Identified, such as after a wrong password, fails the connect,
            ' and the whole frame is included in the exception text.
            If CInt(identMsg("op")) <> ObsOp.Identified Then
                Throw New InvalidOperationException(
                    $"OBS WebSocket auth failed. Got op={identMsg("op")}, body={identMsg.ToString(Formatting.None)}")
            End If
            DbgLog("Handshake complete")
        End Function

        '-------------------------------------------------------------------------------------------
        ' Receive-loop: runs for the lifetime of the connection, dispatching RequestResponses
        ' to the waiting TaskCompletionSources.
        Private Async Function ReceiveLoopAsync() As Task
            Try
                ' The condition is checked again after each message. DisconnectInternal setting
                ' _ws to Nothing, or the socket leaving the Open state, ends the loop.
                While _ws IsNot Nothing AndAlso _ws.State = WebSocketState.Open
                    Dim msg = Await ReadNextMessageAsync()
                    Dim op = CInt(msg("op"))
                    If op = ObsOp.RequestResponse Then
                        Dim d = CType(msg("d"), JObject)
                        Dim reqId = d("requestId")?.ToString()
                        DbgLog($"← RequestResponse id={reqId} status={d("requestStatus")?.ToString(Formatting.None)}")
                        Dim tcs As TaskCompletionSource(Of JObject) = Nothing
                        ' TryRemove hands each waiter out exactly once and removes it from
                        ' _pending. A response whose id is unknown, for example one arriving after
                        ' a disconnect cleared the map, is only logged.
                        If reqId IsNot Nothing AndAlso _pending.TryRemove(reqId, tcs) Then
                            ' The waiter receives the "d" object. That is why callers find
                            ' requestStatus and responseData at the top level of the response.
                            tcs.TrySetResult(d)
                        Else
                            DbgLog($"  (no pending waiter for id={reqId})")
                        End If
                    Else
                        DbgLog($"← op={op} (ignored): {msg.ToString(Formatting.None)}")
                    End If
                End While
            Catch ex As OperationCanceledException
                ' expected on disconnect
            Catch ex As Exception
                DbgLog($"ReceiveLoop exception: {ex.Message}")
                ' Only the connected flag is reset here. The socket, the ensure flags and the
                ' cached text kind are cleared by the next DisconnectInternal, which ConnectAsync
                ' runs first.
                _connected = False
                ' No response can come any more, so the waiting requests are failed.
                For Each tcs In _pending.Values
                    tcs.TrySetCanceled()
                Next
                _pending.Clear()
                ' Waiters are cancelled before this event is raised, so any Push awaiting a
                ' response ends quietly rather than hanging.
                RaiseEvent StatusChanged("Disconnected")
            End Try
        End Function

        '-------------------------------------------------------------------------------------------
        ' Make sure the OBS text sources used for overlay output exist on the current scene.
        Public Async Function EnsureStatsSourcesAsync() As Task
            ' Creates any missing stats text sources on the current program scene, using the text
            ' input kind resolved for this OBS.
            If Not _connected Then
                DbgLog("EnsureStatsSourcesAsync skipped – not connected")
                Return
            End If
            Try
                DbgLog("EnsureStatsSourcesAsync: getting current scene…")
                ' Scene, text kind and input list are fetched in that order. A failure in any of
                ' them throws into the catch below, leaving _sourcesEnsured false so the next push
                ' tries again.
                Dim sceneName = Await GetCurrentSceneAsync()
                DbgLog($"Current scene = '{sceneName}'")

                DbgLog("EnsureStatsSourcesAsync: resolving text input kind…")
                Dim inputKind = Await ResolveTextInputKindAsync()

                DbgLog("EnsureStatsSourcesAsync: getting input list…")
                Dim existing = Await GetInputNamesAsync()
                DbgLog($"Existing inputs ({existing.Count}): {String.Join(", ", existing)}")

                ' Existence is checked case-insensitively across all inputs in OBS, not only the
                ' current scene. A source with the same name on another scene counts as existing
                ' and is not added here.
                For Each sourceName In ObsStatsDto.SourceNames.Values
                    If existing.Contains(sourceName) Then
                        DbgLog($"Source '{sourceName}' already exists, skipping")
                        Continue For
                    End If
                    DbgLog($"Source '{sourceName}' not found → creating on scene '{sceneName}' with kind '{inputKind}'")
                    ' New sources start with the text "0". CreateTextSourceAsync reports a
                    ' rejected create through StatusChanged but does not throw, so the loop
                    ' continues and the flag below is still set.
                    Await CreateTextSourceAsync(sceneName, sourceName, "0", inputKind)
                Next

                _sourcesEnsured = True
                DbgLog("EnsureStatsSourcesAsync complete")
            Catch ce As OperationCanceledException
                ' cancelled by caller – OK.
            Catch ex As Exception
                RaiseEvent StatusChanged($"Source setup error: {ex.Message}")
                DbgLog($"EnsureStatsSourcesAsync exception: {ex}")
            End Try
        End Function

        '-------------------------------------------------------------------------------------------
        ' Compute a dictionary of sourceName to value
        Public Async Function PushStatsAsync(ByVal dto As ObsStatsDto) As Task
            ' Sends each stats value to its text source, creating the sources first if this
            ' connection has not done so yet.
            If Not _connected Then
                DbgLog("PushStatsAsync skipped – not connected")
                Return
            End If
            Try
                If Not _sourcesEnsured Then
                    DbgLog("PushStatsAsync: sources not yet ensured, calling EnsureStatsSourcesAsync")
                    ' EnsureStatsSourcesAsync catches its own errors, so the push continues even
                    ' if setup failed. Values sent to missing sources are then only reported in
                    ' debug output.
                    Await EnsureStatsSourcesAsync()
                End If
                DbgLog("PushStatsAsync: pushing values…")
                ' Materialised once so the same pairs are used for the debug listing and for the
                ' requests.
                Dim sourceValues = dto.ToSourceValues().ToList()
                For Each kvp In sourceValues
                    DbgLog($"  SetSourceText '{kvp.Key}' = '{kvp.Value}'")
                Next
                ' All SetInputSettings requests are issued at once. Each has its own request id,
                ' and the send lock keeps the frames from interleaving. WhenAll completes when
                ' every response has arrived, in whatever order OBS answers.
                Await Task.WhenAll(sourceValues.Select(Function(kvp) SetSourceTextAsync(kvp.Key, kvp.Value)).ToList())
                DbgLog("PushStatsAsync complete")
            Catch ce As OperationCanceledException
                ' Cancelled by connection change.
            Catch ex As Exception
                RaiseEvent StatusChanged($"Push error: {ex.Message}")
                DbgLog($"PushStatsAsync exception: {ex}")
            End Try
        End Function

        '-------------------------------------------------------------------------
        ' Squad (3-player) source management
        '-------------------------------------------------------------------------
        Public Async Function EnsureSquadStatsSourcesAsync() As Task
            ' Same steps as the stats ensure, for the squad source names, but without debug
            ' tracing.
            If Not _connected Then Return
            Try
                Dim sceneName = Await GetCurrentSceneAsync()
                Dim inputKind = Await ResolveTextInputKindAsync()
                Dim existing = Await GetInputNamesAsync()
                For Each sourceName In ObsStatsDto.SquadSourceNames.Values
                    If existing.Contains(sourceName) Then Continue For
                    Await CreateTextSourceAsync(sceneName, sourceName, "0", inputKind)
                Next
                _squadSourcesEnsured = True
            Catch ce As OperationCanceledException
            Catch ex As Exception
                RaiseEvent StatusChanged($"Squad source setup error: {ex.Message}")
            End Try
        End Function

        Public Async Function PushSquadStatsAsync(ByVal dto As ObsStatsDto) As Task
            If Not _connected Then Return
            Try
                If Not _squadSourcesEnsured Then Await EnsureSquadStatsSourcesAsync()
                ' Runs the squad value updates concurrently, like PushStatsAsync, and matches
                ' their responses by request id.
                Await Task.WhenAll(dto.ToSquadSourceValues().Select(Function(kvp) SetSourceTextAsync(kvp.Key, kvp.Value)).ToList())
            Catch ce As OperationCanceledException
            Catch ex As Exception
                RaiseEvent StatusChanged($"Squad push error: {ex.Message}")
            End Try
        End Function

        '-------------------------------------------------------------------------------------------
        ' Onslaught widget
        Public Async Function EnsureOnslaughtSourceAsync(ByVal widgetUrl As String) As Task
            ' Creates the onslaught browser source at 420×320 with the given page URL if no input
            ' with its name exists.
            If Not _connected Then
                DbgLog("EnsureOnslaughtSourceAsync skipped – not connected")
                Return
            End If
            Try
                Dim sceneName = Await GetCurrentSceneAsync()
                Dim existing = Await GetInputNamesAsync()
                If Not existing.Contains(ObsOnslaughtDto.SourceName) Then
                    DbgLog($"Source '{ObsOnslaughtDto.SourceName}' not found → creating on scene '{sceneName}'")
                    Await CreateBrowserSourceAsync(sceneName, ObsOnslaughtDto.SourceName, widgetUrl, 420, 320)
                Else
                    DbgLog($"Source '{ObsOnslaughtDto.SourceName}' already exists, skipping")
                End If
                ' Set even when the source already existed, which is what allows
                ' PushOnslaughtAsync to start emitting.
                _onslaughtSourceEnsured = True
            Catch ce As OperationCanceledException
                'cancelled
            Catch ex As Exception
                RaiseEvent StatusChanged($"Onslaught source setup error: {ex.Message}")
                DbgLog($"EnsureOnslaughtSourceAsync exception: {ex}")
            End Try
        End Function

        Public Async Function EnsureLadderSourceAsync(ByVal widgetUrl As String) As Task
            If Not _connected Then
                DbgLog("EnsureLadderSourceAsync skipped – not connected")
                Return
            End If
            Try
                Dim sceneName = Await GetCurrentSceneAsync()
                Dim existing = Await GetInputNamesAsync()
                ' This source name is written inline here rather than taken from a DTO constant.
                If Not existing.Contains("WotStream_Ladder") Then
                    DbgLog($"Source 'WotStream_Ladder' not found → creating on scene '{sceneName}'")
                    Await CreateBrowserSourceAsync(sceneName, "WotStream_Ladder", widgetUrl, 360, 480)
                Else
                    DbgLog($"Source 'WotStream_Ladder' already exists, skipping")
                End If
                _ladderSourceEnsured = True
            Catch ce As OperationCanceledException
                ' cancelled
            Catch ex As Exception
                RaiseEvent StatusChanged($"Ladder source setup error: {ex.Message}")
                DbgLog($"EnsureLadderSourceAsync exception: {ex}")
            End Try
        End Function

        '-------------------------------------------------------------------------------------------
        ' Versus widget
        Public Async Function EnsureVersusSourceAsync(ByVal widgetUrl As String) As Task
            If Not _connected Then
                DbgLog("EnsureVersusSourceAsync skipped – not connected")
                Return
            End If
            Try
                Dim sceneName = Await GetCurrentSceneAsync()
                Dim existing = Await GetInputNamesAsync()
                If Not existing.Contains(VersusObsDto.SourceName) Then
                    DbgLog($"Source '{VersusObsDto.SourceName}' not found → creating on scene '{sceneName}'")
                    Await CreateBrowserSourceAsync(sceneName, VersusObsDto.SourceName, widgetUrl, 420, 280)
                Else
                    DbgLog($"Source '{VersusObsDto.SourceName}' already exists, skipping")
                End If
                _versusSourceEnsured = True
            Catch ce As OperationCanceledException
                ' cancelled
            Catch ex As Exception
                RaiseEvent StatusChanged($"Versus source setup error: {ex.Message}")
                DbgLog($"EnsureVersusSourceAsync exception: {ex}")
            End Try
        End Function

        '-------------------------------------------------------------------------------------------
        ' Push Versus Race data — emitted as an obsCustomEvent through the obs-browser
        ' vendor request for the browser source to listen to.
        Public Async Function PushVersusAsync(ByVal dto As VersusObsDto) As Task
            ' Sends the versus data as a browser event instead of writing it into a source's
            ' settings.
            If Not _connected Then
                DbgLog("PushVersusAsync skipped – not connected")
                Return
            End If
            Try
                ' Unlike the text pushes, this does not run its ensure step on demand. Creating
                ' the browser source needs a widget URL that this method does not have.
                If Not _versusSourceEnsured Then
                    DbgLog("PushVersusAsync: source not yet ensured, skipping emit")
                    Return
                End If
                ' Wrapped in a CallVendorRequest to the obs-browser vendor's emit_event. The DTO
                ' is serialized by Json.NET with default settings and delivered to browser pages
                ' under the event name obsCustomEvent.
                Dim req = New JObject(
                    New JProperty("vendorName", "obs-browser"),
                    New JProperty("requestType", "emit_event"),
                    New JProperty("requestData", New JObject(
                        New JProperty("event_name", "obsCustomEvent"),
                        New JProperty("event_data", JObject.FromObject(dto))
                    ))
                )
                ' The response is logged but its status is not checked.
                Dim resp = Await SendRequestAsync("CallVendorRequest", req)
                DbgLog($"PushVersusAsync emit_event: {resp.ToString(Formatting.None)}")
            Catch ce As OperationCanceledException
                'cancelled
            Catch ex As Exception
                RaiseEvent StatusChanged($"Versus push error: {ex.Message}")
                DbgLog($"PushVersusAsync exception: {ex}")
            End Try
        End Function

        '-------------------------------------------------------------------------------------------
        ' Play a sound file — sets the WotStream_Sounds media source URL then triggers playback
        Public Async Function PlaySoundAsync(ByVal filePath As String) As Task(Of Boolean)
            ' Returns False when not connected, when the source is missing, on cancellation or on
            ' error. True means both requests were answered, not that OBS accepted them.
            If Not _connected Then Return False
            Try
                Dim existing = Await GetInputNamesAsync()
                ' This method never creates the WotStream_Sounds source; it must already exist in
                ' OBS.
                If Not existing.Contains("WotStream_Sounds") Then
                    DbgLog($"PlaySoundAsync: 'WotStream_Sounds' source not found in OBS")
                    Return False
                End If
                ' Set file — overlay:true preserves existing settings
                Dim setReq = New JObject(
                    New JProperty("inputName", "WotStream_Sounds"),
                    New JProperty("inputSettings", New JObject(
                        New JProperty("local_file", filePath)
                    )),
                    New JProperty("overlay", True)
                )
                ' The file is set before playback is restarted, so the restart plays the new file.
                ' Neither response's status is checked.
                Await SendRequestAsync("SetInputSettings", setReq)
                ' Restart media
                Dim restartReq = New JObject(
                    New JProperty("inputName", "WotStream_Sounds"),
                    New JProperty("mediaAction", "OBS_WEBSOCKET_MEDIA_INPUT_ACTION_RESTART")
                )
                Await SendRequestAsync("TriggerMediaInputAction", restartReq)
                DbgLog($"PlaySoundAsync: playing '{filePath}'")
                Return True
            Catch ce As OperationCanceledException
                Return False
            Catch ex As Exception
                RaiseEvent StatusChanged($"Sound play error: {ex.Message}")
                DbgLog($"PlaySoundAsync exception: {ex}")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Creates the WotStream_YouTube browser source at 360×120 if no input with that name
        ''' exists.
        ''' </summary>
        Public Async Function EnsureYouTubeSourceAsync(ByVal widgetUrl As String) As Task
            If Not _connected Then
                DbgLog("EnsureYouTubeSourceAsync skipped – not connected")
                Return
            End If
            Try
                Dim sceneName = Await GetCurrentSceneAsync()
                Dim existing = Await GetInputNamesAsync()
                If Not existing.Contains("WotStream_YouTube") Then
                    DbgLog($"Source 'WotStream_YouTube' not found → creating on scene '{sceneName}'")
                    Await CreateBrowserSourceAsync(sceneName, "WotStream_YouTube", widgetUrl, 360, 120)
                Else
                    DbgLog($"Source 'WotStream_YouTube' already exists, skipping")
                End If
                _youTubeSourceEnsured = True
            Catch ce As OperationCanceledException
                ' cancelled
            Catch ex As Exception
                RaiseEvent StatusChanged($"YouTube source setup error: {ex.Message}")
                DbgLog($"EnsureYouTubeSourceAsync exception: {ex}")
            End Try
        End Function

        '-------------------------------------------------------------------------------------------
        ' Push onslaught
        Public Async Function PushOnslaughtAsync(ByVal dto As ObsOnslaughtDto) As Task
            If Not _connected Then
                DbgLog("PushOnslaughtAsync skipped – not connected")
                Return
            End If
            Try
                If Not _onslaughtSourceEnsured Then
                    DbgLog("PushOnslaughtAsync: source not yet ensured, skipping emit")
                    Return
                End If
                ' The same vendor-event path as PushVersusAsync, but under the event name
                ' onslaught_update, so each browser page can listen for its own event.
                Dim req = New JObject(
                    New JProperty("vendorName", "obs-browser"),
                    New JProperty("requestType", "emit_event"),
                    New JProperty("requestData", New JObject(
                        New JProperty("event_name", "onslaught_update"),
                        New JProperty("event_data", JObject.FromObject(dto))
                    ))
                )
                Dim resp = Await SendRequestAsync("CallVendorRequest", req)
                DbgLog($"PushOnslaughtAsync emit_event: {resp.ToString(Formatting.None)}")
            Catch ce As OperationCanceledException
                'cancelled
            Catch ex As Exception
                RaiseEvent StatusChanged($"Onslaught push error: {ex.Message}")
                DbgLog($"PushOnslaughtAsync exception: {ex}")
            End Try
        End Function

        '-----------------------------------------------------------------------------------
        ' Fetches the current program scene name.
        ' Expected response from OBS:
        '   { "requestStatus": { "result": true, "code": 100 },
        '     "responseData":  { "sceneName": "My Scene" } }
        Private Async Function GetCurrentSceneAsync() As Task(Of String)
            ' Any failure status or missing field throws. Callers rely on this to abort their
            ' ensure step before creating anything.
            Dim resp = Await SendRequestAsync("GetCurrentProgramScene")
            DbgLog($"GetCurrentProgramScene raw response: {resp.ToString(Formatting.None)}")
            If Not CheckRequestSuccess(resp, "GetCurrentProgramScene") Then
                Dim statusStr = resp("requestStatus")?.ToString(Formatting.None)
                Throw New InvalidOperationException($"GetCurrentProgramScene failed: {statusStr}")
            End If
            Dim data = TryCast(resp("responseData"), JObject)
            If data Is Nothing Then
                Throw New InvalidOperationException($"GetCurrentProgramScene: responseData is null. Full response: {resp.ToString(Formatting.None)}")
            End If
            Dim nameToken = data("sceneName")
            ' OBS WebSocket v5 uses "sceneName" in responseData, but some versions use "currentProgramSceneName"
            If nameToken Is Nothing Then
                ' Falls back to the other field name when sceneName is absent.
                nameToken = data("currentProgramSceneName")
            End If
            If nameToken Is Nothing Then
                Throw New InvalidOperationException($"GetCurrentProgramScene: neither 'sceneName' nor 'currentProgramSceneName' found in responseData: {data.ToString(Formatting.None)}")
            End If
            Return nameToken.ToString()
        End Function

        '------------------------------------------------------------------------------------
        ' Ask OBS for its available input kinds and return the first one from our
        ' priority list. This avoids hardcoding kinds that may not be installed or that
        ' have changed between OBS versions (e.g. text_gdiplus_v2 vs text_gdiplus).
        Private Async Function ResolveTextInputKindAsync() As Task(Of String)
            ' The result is cached for the rest of the connection, so GetInputKindList is sent at
            ' most once per connection after a success.
            If _resolvedTextKind IsNot Nothing Then Return _resolvedTextKind
            Dim resp = Await SendRequestAsync("GetInputKindList")
            DbgLog($"GetInputKindList raw response: {resp.ToString(Formatting.None)}")
            ' Case-insensitive, so a kind reported with different capitalisation still matches a
            ' candidate.
            Dim kinds As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' If the request fails or the list is missing, the set stays empty and the method
            ' falls through to the throw below.
            If CheckRequestSuccess(resp, "GetInputKindList") Then
                Dim data = TryCast(resp("responseData"), JObject)
                Dim kindArray = TryCast(data?("inputKinds"), JArray)
                If kindArray IsNot Nothing Then
                    For Each k In kindArray
                        kinds.Add(k.ToString())
                    Next
                End If
            End If
            DbgLog($"OBS available input kinds: {String.Join(", ", kinds.OrderBy(Function(s) s))}")
            ' Candidates are tried in array order. Example: if OBS reports text_ft2_source_v2 and
            ' text_gdiplus, text_gdiplus wins because it comes earlier in the list.
            For Each pref In TextKindCandidates
                If kinds.Contains(pref) Then
                    DbgLog($"Resolved text input kind → '{pref}'")
                    _resolvedTextKind = pref
                    Return _resolvedTextKind
                End If
            Next
            ' Nothing is cached on failure, so the next ensure call queries OBS again.
            Throw New InvalidOperationException(
                $"No supported text input kind found. OBS has: {String.Join(", ", kinds)}. " &
                $"Expected one of: {String.Join(", ", TextKindCandidates)}")
        End Function

        '-------------------------------------------------------------------------------------------
        ' Creates a new text source of the given input kind with the given display name.
        ' Expected success response:
        '   { "requestStatus": { "result": true, "code": 100 },
        '     "responseData":  { "sceneItemId": N } }
        Private Async Function CreateTextSourceAsync(ByVal sceneName As String, ByVal sourceName As String, ByVal initialText As String, ByVal inputKind As String) As Task
            ' The new input is added to the given scene and made visible, with the initial text as
            ' its only setting.
            Dim payload = New JObject(
                New JProperty("sceneName", sceneName),
                New JProperty("inputName", sourceName),
                New JProperty("inputKind", inputKind),
                New JProperty("inputSettings", New JObject(New JProperty("text", initialText))),
                New JProperty("sceneItemEnabled", True)
            )
            DbgLog($"CreateInput payload: {payload.ToString(Formatting.None)}")
            Dim resp = Await SendRequestAsync("CreateInput", payload)
            DbgLog($"CreateInput response for '{sourceName}': {resp.ToString(Formatting.None)}")
            ' A rejected create is reported through StatusChanged but not thrown, so callers go on
            ' to the next source.
            If Not CheckRequestSuccess(resp, "CreateInput") Then
                Dim status = resp("requestStatus")
                Dim code = status?("code")?.ToString()
                Dim comment = status?("comment")?.ToString()
                RaiseEvent StatusChanged($"CreateInput '{sourceName}' failed – code={code} comment={comment}")
            Else
                DbgLog($"CreateInput '{sourceName}' succeeded")
            End If
        End Function

        '-----------------------------------------------------------------------------------
        ' Creates a new Browser source with the given display name and url
        ' Expected success response:
        '   { "requestStatus": { "result": true, "code": 100 },
        '     "responseData":  { "sceneItemId": N } }
        Private Async Function CreateBrowserSourceAsync(ByVal sceneName As String, ByVal sourceName As String, ByVal url As String, ByVal width As Integer, ByVal height As Integer) As Task
            ' Every widget gets the same fixed settings of 30 fps with reroute_audio off; only the
            ' URL, width and height vary between callers.
            Dim payload = New JObject(
                New JProperty("sceneName", sceneName),
                New JProperty("inputName", sourceName),
                New JProperty("inputKind", "browser_source"),
                New JProperty("inputSettings", New JObject(
                    New JProperty("url", url),
                    New JProperty("width", width),
                    New JProperty("height", height),
                    New JProperty("fps", 30),
                    New JProperty("reroute_audio", False)
                )),
                New JProperty("sceneItemEnabled", True)
            )
            DbgLog($"CreateBrowserSource payload: {payload.ToString(Formatting.None)}")
            Dim resp = Await SendRequestAsync("CreateInput", payload)
            DbgLog($"CreateBrowserSource response for '{sourceName}': {resp.ToString(Formatting.None)}")
            ' As with text sources, a failure here is reported but does not stop the caller from
            ' setting its ensured flag.
            If Not CheckRequestSuccess(resp, "CreateInput") Then
                Dim status = resp("requestStatus")
                Dim code = status?("code")?.ToString()
                Dim comment = status?("comment")?.ToString()
                RaiseEvent StatusChanged($"CreateInput '{sourceName}' failed – code={code} comment={comment}")
            Else
                DbgLog($"CreateBrowserSource '{sourceName}' succeeded")
            End If
        End Function

        '------------------------------------------------------------------------------------
        ' Sets the text of an existing text source.
        Private Async Function SetSourceTextAsync(ByVal sourceName As String, ByVal text As String) As Task
            ' overlay True merges the new text into the existing settings, so other settings on
            ' the source are kept.
            Dim payload = New JObject(
                New JProperty("inputName", sourceName),
                New JProperty("inputSettings", New JObject(New JProperty("text", text))),
                New JProperty("overlay", True)
            )
            Dim resp = Await SendRequestAsync("SetInputSettings", payload)
            ' Failures are only written to debug output, so one bad source does not stop the other
            ' concurrent updates.
            If Not CheckRequestSuccess(resp, "SetInputSettings") Then
                Dim status = resp("requestStatus")
                Dim code = status?("code")?.ToString()
                Dim comment = status?("comment")?.ToString()
                DbgLog($"SetInputSettings '{sourceName}' failed – code={code} comment={comment}")
            End If
        End Function

        '---------------------------------------------------------------------------------------------
        ' Sends an OBS WebSocket op:6 Request and returns all the JSON data from the response.
        Private Async Function SendRequestAsync(ByVal requestType As String, Optional ByVal requestData As JObject = Nothing) As Task(Of JObject)
            ' A GUID without hyphens gives each request a unique id for the receive loop to match
            ' its response against.
            Dim reqId As String = Guid.NewGuid().ToString("N") ' 32-character hex (no hyphens)
            Dim tcs As New TaskCompletionSource(Of JObject)()
            ' Registered before the frame is sent, so even a very quick response finds its waiter.
            _pending(reqId) = tcs

            Dim msgStr = New JObject(
                New JProperty("op", CInt(ObsOp.Request)),
                New JProperty("d", New JObject(
                    New JProperty("requestType", requestType),
                    New JProperty("requestId", reqId),
                    New JProperty("requestData", If(requestData, New JObject()))
                ))
            ).ToString(Formatting.None)
            DbgLog($"→ Request [{requestType}] id={reqId}: {msgStr}")
            Await SendRawAsync(msgStr)
            ' Completes only when the receive loop delivers the matching response, or when a
            ' disconnect or loop failure cancels the waiter.
            Return Await tcs.Task
        End Function

        '----------------------------------------------------------------------------------
        ' Fetches all existing input names from OBS.
        ' Expected response:
        '   { "responseData": { "inputs": [ { "inputName": "..." }, ... ] } }
        Private Async Function GetInputNamesAsync() As Task(Of HashSet(Of String))
            ' Returns a case-insensitive set, so name checks ignore capitalisation.
            Dim resp = Await SendRequestAsync("GetInputList")
            DbgLog($"GetInputList raw response: {resp.ToString(Formatting.None)}")
            If Not CheckRequestSuccess(resp, "GetInputList") Then
                Dim statusStr = resp("requestStatus")?.ToString(Formatting.None)
                Throw New InvalidOperationException($"GetInputList failed: {statusStr}")
            End If
            Dim data = TryCast(resp("responseData"), JObject)
            If data Is Nothing Then
                Throw New InvalidOperationException($"GetInputList: responseData is null. Full response: {resp.ToString(Formatting.None)}")
            End If
            Dim inputs = TryCast(data("inputs"), JArray)
            ' A missing inputs array is treated as an empty list, so every needed source would be
            ' created.
            If inputs Is Nothing Then
                DbgLog("GetInputList: 'inputs' array missing or null, treating as empty list")
                Return New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            End If
            Dim result As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each input As JToken In inputs
                ' Entries without an inputName are skipped.
                Dim n = input("inputName")?.ToString()
                If n IsNot Nothing Then result.Add(n)
            Next
            Return result
        End Function

        '-------------------------------------------------------------------------------------------
        ' Reads one complete message from the websocket and parses it as JSON.
        Private Async Function ReadNextMessageAsync() As Task(Of JObject)
            ' Collects frame chunks until EndOfMessage and then parses them. Example: a
            ' 10,000-byte message could arrive as chunks of 4096, 4096 and 1808 bytes, all
            ' appended before parsing.
            Dim collector As New List(Of Byte)()
            Dim buf(4095) As Byte
            Dim result As WebSocketReceiveResult
            Do
                result = Await _ws.ReceiveAsync(New ArraySegment(Of Byte)(buf), _cts.Token)
                ' The buffer is reused for every chunk, so only the first result.Count bytes of
                ' each read are copied.
                For i = 0 To result.Count - 1
                    collector.Add(buf(i))
                Next
            Loop While Not result.EndOfMessage
            ' Decoding the whole message at once keeps multi-byte UTF-8 characters that were split
            ' across chunks intact. A close frame carries no bytes, so parsing fails and the
            ' exception reaches the caller's catch.
            Return JObject.Parse(Encoding.UTF8.GetString(collector.ToArray()))
        End Function

        '---------------------------------------------------------------------------------------------
        ' Sends a raw JSON string to the websocket
        Private Async Function SendRawAsync(ByVal json As String) As Task
            ' Encoding happens before the lock is taken, so the lock is held only for the send
            ' itself.
            Dim bytes = Encoding.UTF8.GetBytes(json)
            Await _sendLock.WaitAsync()
            Try
                ' endOfMessage True sends each JSON string as one complete text message.
                Await _ws.SendAsync(New ArraySegment(Of Byte)(bytes), WebSocketMessageType.Text, True, _cts.Token)
            Finally
                ' Released in Finally so that a failed send does not block all later sends.
                _sendLock.Release()
            End Try
        End Function

    End Class

End Namespace

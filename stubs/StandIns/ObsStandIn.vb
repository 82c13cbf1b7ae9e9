' Stands in for OBS Studio and its obs-websocket v5 server, which cannot run here: a websocket on
' 127.0.0.1 that says Hello (with a salt and a challenge when a password is set), checks the
' authentication string of Identify, answers Identified, then answers Requests (op 6) with
' RequestResponses (op 7). It keeps one program scene, the inputs created in it with their
' settings, the last obs-browser event data per event name and the media actions per input, and
' prints each request with its effect.

''' <summary>An OBS with one scene, answering the requests the program sends over obs-websocket v5.</summary>
Public Class ObsStandIn

    Private Const SceneName As String = "Scene"
    Private Const MediaKind As String = "ffmpeg_source"
    Private Shared ReadOnly InputKinds As String() = {"text_gdiplus_v2", "browser_source", MediaKind}
    Private Shared ReadOnly MediaActions As String() = {"NONE", "PLAY", "PAUSE", "STOP", "RESTART", "NEXT", "PREVIOUS"}

    ''' <summary>One input of the scene.</summary>
    Private Class Input
        Public Kind As String
        Public Uuid As String = Guid.NewGuid().ToString()
        Public SceneItemId As Integer
        Public Settings As JsonObject
        Public MediaActions As Integer
    End Class

    ''' <summary>A request's answer: its status, its data and what it did, for the printout.</summary>
    Private Class Reply
        Public Code As Integer = 100
        Public Comment As String
        Public Data As JsonObject
        Public Effect As String

        Public Shared Function Ok(effect As String, Optional data As JsonObject = Nothing) As Reply
            Return New Reply With {.Effect = effect, .Data = data}
        End Function

        Public Shared Function Fail(code As Integer, comment As String) As Reply
            Return New Reply With {.Code = code, .Comment = comment, .Effect = $"failed {code}: {comment}"}
        End Function
    End Class

    ''' <summary>The printout shows JSON as written, without escaping for HTML.</summary>
    Private Shared ReadOnly Readable As New System.Text.Json.JsonSerializerOptions With {
        .Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping}

    Private ReadOnly _password As String
    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _lock As New Object()
    Private ReadOnly _inputs As New Dictionary(Of String, Input)(StringComparer.Ordinal)
    Private ReadOnly _events As New Dictionary(Of String, JsonNode)(StringComparer.Ordinal)
    Private _lastSceneItemId As Integer

    ''' <summary>Listens on 127.0.0.1:port; with withMedia, the scene starts with the media input WotStream_Sounds.</summary>
    Public Shared Function Start(port As Integer, password As String, withMedia As Boolean) As ObsStandIn
        Dim obs As New ObsStandIn(password)
        If withMedia Then
            obs.AddInput("WotStream_Sounds", MediaKind, New JsonObject From {{"is_local_file", True}, {"local_file", ""}})
            Log("media input WotStream_Sounds (" & MediaKind & ") made at start")
        End If
        obs._listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        obs._listener.Start()
        Log($"listening on ws://127.0.0.1:{port}, " & If(obs._password = "", "no password", "password required"))
        Dim unused = obs.AcceptLoopAsync()
        Return obs
    End Function

    Private Sub New(password As String)
        _password = If(password, "")
    End Sub

    Private Shared Sub Log(line As String)
        Console.WriteLine("obs: " & line)
    End Sub

    Private Async Function AcceptLoopAsync() As Task
        While True
            Dim ctx = Await _listener.GetContextAsync()
            If ctx.Request.IsWebSocketRequest Then
                Dim unused = ServeAsync(ctx)
            Else
                ctx.Response.StatusCode = 426
                ctx.Response.Close()
            End If
        End While
    End Function

    ''' <summary>One client: Hello, Identify checked, Identified, then its requests one by one.</summary>
    Private Async Function ServeAsync(ctx As HttpListenerContext) As Task
        Dim salt = NewToken()
        Dim challenge = NewToken()
        Dim ws As WebSocket = Nothing
        Try
            ws = (Await ctx.AcceptWebSocketAsync(Nothing)).WebSocket
            ' The version is fixed at 5.5.0, where obs-websocket reports the one installed.
            Dim hello As New JsonObject From {{"obsWebSocketVersion", "5.5.0"}, {"rpcVersion", 1}}
            If _password <> "" Then hello("authentication") = New JsonObject From {{"challenge", challenge}, {"salt", salt}}
            Await SendAsync(ws, 0, hello)
            Log("client connected, Hello sent" & If(_password = "", "", " with an authentication challenge"))
            Dim identified = False
            While ws.State = WebSocketState.Open
                Dim msg = Await ReceiveAsync(ws)
                If msg Is Nothing Then Exit While
                Dim op = msg("op")?.GetValue(Of Integer)()
                Dim d = TryCast(msg("d"), JsonObject)
                If Not identified Then
                    If op.GetValueOrDefault(-1) <> 1 OrElse d Is Nothing Then
                        Log($"op {op} before Identify: closing (4007 NotIdentified)")
                        Await ws.CloseAsync(CType(4007, WebSocketCloseStatus), "Not identified.", CancellationToken.None)
                        Exit While
                    End If
                    If _password <> "" AndAlso d("authentication")?.ToString() <> ExpectedAuthentication(salt, challenge) Then
                        Log("Identify: authentication failed, closing (4009 AuthenticationFailed)")
                        Await ws.CloseAsync(CType(4009, WebSocketCloseStatus), "Authentication failed.", CancellationToken.None)
                        Exit While
                    End If
                    identified = True
                    Await SendAsync(ws, 2, New JsonObject From {{"negotiatedRpcVersion", 1}})
                    Log("Identify: " & If(_password = "", "accepted", "authentication correct") & ", Identified sent")
                ElseIf op = 6 AndAlso d IsNot Nothing Then
                    Await SendAsync(ws, 7, Answer(d))
                Else
                    ' Reidentify (op 3) and RequestBatch (op 8) end up here too; obs-websocket
                    ' answers them, and it closes with 4006 UnknownOpCode on an op it does not
                    ' know instead of ignoring it.
                    Log($"op {op} ignored")
                End If
            End While
        Catch ex As System.Text.Json.JsonException
            Log("a message that is not JSON: closing (4002 MessageDecodeError)")
            ws.CloseAsync(CType(4002, WebSocketCloseStatus), "Message decode error.", CancellationToken.None).Wait(1000)
        Catch ex As Exception When TypeOf ex Is WebSocketException OrElse TypeOf ex Is HttpListenerException
            ' The client went away without a close.
        End Try
        Log("client disconnected")
    End Function

    ''' <summary>obs-websocket v5: base64(sha256(base64(sha256(password + salt)) + challenge)).</summary>
    Private Function ExpectedAuthentication(salt As String, challenge As String) As String
        Dim secret = Convert.ToBase64String(SHA256.HashData(Encoding.UTF8.GetBytes(_password & salt)))
        Return Convert.ToBase64String(SHA256.HashData(Encoding.UTF8.GetBytes(secret & challenge)))
    End Function

    Private Shared Function NewToken() As String
        Return Convert.ToBase64String(RandomNumberGenerator.GetBytes(32))
    End Function

    Private Shared Async Function SendAsync(ws As WebSocket, op As Integer, d As JsonObject) As Task
        Dim bytes = Encoding.UTF8.GetBytes(New JsonObject From {{"op", op}, {"d", d}}.ToJsonString())
        Await ws.SendAsync(New ArraySegment(Of Byte)(bytes), WebSocketMessageType.Text, True, CancellationToken.None)
    End Function

    ''' <summary>The next text message as JSON, or Nothing once the client closes.</summary>
    Private Shared Async Function ReceiveAsync(ws As WebSocket) As Task(Of JsonObject)
        Dim buffer(8191) As Byte
        Using collected As New IO.MemoryStream()
            Dim result As WebSocketReceiveResult
            Do
                result = Await ws.ReceiveAsync(New ArraySegment(Of Byte)(buffer), CancellationToken.None)
                If result.MessageType = WebSocketMessageType.Close Then
                    Await ws.CloseOutputAsync(WebSocketCloseStatus.NormalClosure, "", CancellationToken.None)
                    Return Nothing
                End If
                collected.Write(buffer, 0, result.Count)
            Loop Until result.EndOfMessage
            Return TryCast(JsonNode.Parse(collected.ToArray()), JsonObject)
        End Using
    End Function

    ''' <summary>The RequestResponse's d for one Request's d, with the request and its effect printed.</summary>
    Private Function Answer(d As JsonObject) As JsonObject
        Dim type = d("requestType")?.ToString()
        Dim data = If(TryCast(d("requestData"), JsonObject), New JsonObject())
        Dim reply As Reply
        SyncLock _lock
            reply = Handle(type, data)
        End SyncLock
        Log($"{type}: {reply.Effect}")
        Dim status As New JsonObject From {{"result", reply.Code = 100}, {"code", reply.Code}}
        If reply.Comment IsNot Nothing Then status("comment") = reply.Comment
        Dim response As New JsonObject From {{"requestType", type}, {"requestId", d("requestId")?.ToString()}, {"requestStatus", status}}
        If reply.Data IsNot Nothing Then response("responseData") = reply.Data
        Return response
    End Function

    Private Function Handle(type As String, data As JsonObject) As Reply
        Select Case type
            Case Nothing, ""
                Return Reply.Fail(203, "Your request is missing a requestType.")
            Case "GetCurrentProgramScene"
                ' Only the names are given; obs-websocket 5 also returns sceneUuid and
                ' currentProgramSceneUuid.
                Return Reply.Ok(SceneName, New JsonObject From {
                    {"sceneName", SceneName}, {"currentProgramSceneName", SceneName}})
            Case "GetInputKindList"
                ' A fixed list of three kinds, where OBS lists every kind its plugins provide; the
                ' request's unversioned flag is not read.
                Return Reply.Ok(String.Join(", ", InputKinds), New JsonObject From {
                    {"inputKinds", New JsonArray(InputKinds.Select(Function(k) CType(JsonValue.Create(k), JsonNode)).ToArray())}})
            Case "GetInputList"
                Return ListInputs(data("inputKind")?.ToString())
            Case "CreateInput"
                Return CreateInput(data)
            Case "SetInputSettings"
                Return SetInputSettings(data)
            Case "CallVendorRequest"
                Return CallVendorRequest(data)
            Case "TriggerMediaInputAction"
                Return TriggerMediaInputAction(data)
            Case Else
                Return Reply.Fail(204, "Your request type is not valid.")
        End Select
    End Function

    Private Function ListInputs(kind As String) As Reply
        Dim list As New JsonArray()
        For Each kvp In _inputs.Where(Function(i) kind Is Nothing OrElse i.Value.Kind = kind)
            ' unversionedInputKind repeats inputKind, where obs-websocket strips the version
            ' suffix, giving text_gdiplus for text_gdiplus_v2.
            list.Add(New JsonObject From {{"inputName", kvp.Key}, {"inputUuid", kvp.Value.Uuid},
                                          {"inputKind", kvp.Value.Kind}, {"unversionedInputKind", kvp.Value.Kind}})
        Next
        Return Reply.Ok($"{list.Count} input(s)", New JsonObject From {{"inputs", list}})
    End Function

    Private Function CreateInput(data As JsonObject) As Reply
        ' Only sceneName is read; obs-websocket also accepts sceneUuid, and inputUuid wherever an
        ' input is named.
        Dim scene = data("sceneName")?.ToString()
        Dim name = data("inputName")?.ToString()
        Dim kind = data("inputKind")?.ToString()
        If scene Is Nothing OrElse name Is Nothing OrElse kind Is Nothing Then
            Return Reply.Fail(300, "Your request is missing sceneName, inputName or inputKind.")
        End If
        If scene <> SceneName Then Return Reply.Fail(600, $"No scene was found by the name of `{scene}`.")
        If _inputs.ContainsKey(name) Then Return Reply.Fail(601, "A source already exists by that input name.")
        If Not InputKinds.Contains(kind) Then Return Reply.Fail(605, "Your specified input kind is not supported by OBS.")
        Dim settings = If(TryCast(data("inputSettings")?.DeepClone(), JsonObject), New JsonObject())
        Dim input = AddInput(name, kind, settings)
        Return Reply.Ok($"created {name} ({kind}) in {scene}, settings {settings.ToJsonString(Readable)}",
                        New JsonObject From {{"inputUuid", input.Uuid}, {"sceneItemId", input.SceneItemId}})
    End Function

    Private Function AddInput(name As String, kind As String, settings As JsonObject) As Input
        _lastSceneItemId += 1
        Dim input As New Input With {.Kind = kind, .Settings = settings, .SceneItemId = _lastSceneItemId}
        _inputs(name) = input
        Return input
    End Function

    Private Function SetInputSettings(data As JsonObject) As Reply
        Dim name = data("inputName")?.ToString()
        Dim settings = TryCast(data("inputSettings"), JsonObject)
        If name Is Nothing OrElse settings Is Nothing Then Return Reply.Fail(300, "Your request is missing inputName or inputSettings.")
        Dim input As Input = Nothing
        If Not _inputs.TryGetValue(name, input) Then Return Reply.Fail(600, $"No source was found by the name of `{name}`.")
        ' overlay (true when absent) merges the given keys into the settings; false replaces them.
        If data("overlay")?.GetValue(Of Boolean)() = False Then input.Settings = New JsonObject()
        For Each kvp In settings
            input.Settings(kvp.Key) = kvp.Value?.DeepClone()
        Next
        Return Reply.Ok($"{name} settings now {input.Settings.ToJsonString(Readable)}")
    End Function

    Private Function CallVendorRequest(data As JsonObject) As Reply
        Dim vendor = data("vendorName")?.ToString()
        Dim request = data("requestType")?.ToString()
        If vendor Is Nothing OrElse request Is Nothing Then Return Reply.Fail(300, "Your request is missing vendorName or requestType.")
        If vendor <> "obs-browser" Then Return Reply.Fail(600, "No vendor was found by that name.")
        If request <> "emit_event" Then Return Reply.Fail(702, $"obs-browser has no request {request}.")
        Dim vendorData = If(TryCast(data("requestData"), JsonObject), New JsonObject())
        Dim eventName = vendorData("event_name")?.ToString()
        If String.IsNullOrEmpty(eventName) Then Return Reply.Fail(702, "obs-browser emit_event needs an event_name.")
        Dim eventData = If(vendorData("event_data")?.DeepClone(), New JsonObject())
        ' obs-browser passes the event to the pages of its browser sources; here it is only kept,
        ' the last data for a name replacing the earlier data.
        _events(eventName) = eventData
        Return Reply.Ok($"obs-browser emit_event {eventName}: {eventData.ToJsonString(Readable)}", New JsonObject From {
            {"vendorName", vendor}, {"requestType", request}, {"responseData", New JsonObject()}})
    End Function

    Private Function TriggerMediaInputAction(data As JsonObject) As Reply
        Dim name = data("inputName")?.ToString()
        Dim action = data("mediaAction")?.ToString()
        If name Is Nothing OrElse action Is Nothing Then Return Reply.Fail(300, "Your request is missing inputName or mediaAction.")
        Dim input As Input = Nothing
        If Not _inputs.TryGetValue(name, input) Then Return Reply.Fail(600, $"No source was found by the name of `{name}`.")
        If input.Kind <> MediaKind Then Return Reply.Fail(605, $"The input `{name}` is not a media input.")
        Dim shortAction = action.Replace("OBS_WEBSOCKET_MEDIA_INPUT_ACTION_", "")
        If Not action.StartsWith("OBS_WEBSOCKET_MEDIA_INPUT_ACTION_") OrElse Not MediaActions.Contains(shortAction) Then
            Return Reply.Fail(400, $"{action} is not a media action.")
        End If
        ' Nothing plays: the action is only counted, where OBS would act on the media source.
        input.MediaActions += 1
        Return Reply.Ok($"{name} {shortAction} (media action {input.MediaActions} on it), local_file {input.Settings("local_file")?.ToString()}")
    End Function
End Class

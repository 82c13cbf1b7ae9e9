' Stands in for the YouTube Data API v3 (www.googleapis.com/youtube/v3), which cannot be reached
' here, for the requests the program's YouTube services send: search.list (forMine, eventType,
' type), videos.list (statistics, liveStreamingDetails), liveChatMessages.list (behind page
' tokens, with pollingIntervalMillis) and liveChatMessages.insert. It serves under
' http://127.0.0.1:PORT/youtube/v3/ (YOUTUBE_API_URL) and keeps one live broadcast of the signed-in
' channel with its live chat. Every API request needs a Bearer token; scopes are not checked.
' Plain HTTP control routes on the same port play the viewers and YouTube's side:
'   POST /control/chat {"channelId", "displayName", "text"}  a viewer's message
'   GET  /control/chat                                        the whole chat, in order
'   POST /control/counts {"likes", "viewers"}                 new counts (either may be left out)
'   POST /control/end                                         the broadcast ends
'   POST /control/quota {"exceeded": true|false}              API requests answer 403 quotaExceeded
' Once the broadcast has ended, search finds no live video and videos.list returns no item; its
' chat still answers (empty pages), so that only the program's own stop ends its chat polling.
Imports System.Net
Imports System.Text
Imports System.Text.Json.Nodes

''' <summary>The YouTube Data API stand-in; started by "--youtube-port N".</summary>
Public Class YouTubeStandIn

    ''' <summary>
    ''' Start builds one instance from the options and gives its listener to HttpStandIn.Serve,
    ''' which runs Handle for each request. Handle reads the body, ungzipping it when marked, and
    ''' calls Route under _lock, so the chat, the counts and the live and quota flags change one
    ''' request at a time. Route answers the control routes before any token, quota or part check,
    ''' so they still work while quota is refused.
    ''' </summary>
    Public Const ChannelId As String = "UCstandInChannel0000001"
    Public Const ChannelTitle As String = "StandIn Streamer"

    ''' <summary>One chat message, as kept in order.</summary>
    Private Class Message
        Public Id As String
        Public ChannelId As String
        Public DisplayName As String
        Public Text As String
        Public PublishedAt As String
    End Class

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _lock As New Object()
    Private ReadOnly _videoId As String
    Private ReadOnly _chatId As String
    Private ReadOnly _pollMs As Integer
    Private ReadOnly _startedAt As String = Date.UtcNow.ToString("o")
    Private ReadOnly _chat As New List(Of Message)
    Private _likes As Long
    Private _viewers As Long
    Private _live As Boolean = True
    Private _quota As Boolean

    ''' <summary>Starts listening when "--youtube-port" is given; the broadcast comes from "--youtube-video",
    ''' "--youtube-chat", "--youtube-likes", "--youtube-viewers", and "--youtube-poll-ms" is the chat's
    ''' pollingIntervalMillis.</summary>
    Public Shared Sub Start(opts As Options)
        Dim port = opts.GetPort("youtube-port")
        If port = 0 Then Return
        Dim standIn As New YouTubeStandIn(opts.GetValue("youtube-video", "wsLiveVideo1"), opts.GetValue("youtube-chat", "wsLiveChat1"),
                                          Long.Parse(opts.GetValue("youtube-likes", "0")), Long.Parse(opts.GetValue("youtube-viewers", "0")),
                                          Integer.Parse(opts.GetValue("youtube-poll-ms", "2000")))
        standIn._listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        standIn._listener.Start()
        Console.WriteLine($"youtube: listening on http://127.0.0.1:{port}/youtube/v3/ (control routes under /control/); " &
                          $"{ChannelTitle} ({ChannelId}) live in video {standIn._videoId}, chat {standIn._chatId}, " &
                          $"{standIn._likes} likes, {standIn._viewers} viewers, chat polling every {standIn._pollMs} ms")
        Task.Run(Function() HttpStandIn.Serve(standIn._listener, AddressOf standIn.Handle))
    End Sub

    Private Sub New(videoId As String, chatId As String, likes As Long, viewers As Long, pollMs As Integer)
        _videoId = videoId : _chatId = chatId : _likes = likes : _viewers = viewers : _pollMs = pollMs
    End Sub

    Private Sub Handle(ctx As HttpListenerContext)
        Dim req = ctx.Request
        Dim status As Integer
        Dim body As JsonNode
        Dim effect As String
        Try
            Dim text As String
            ' The client library sends its request bodies gzipped, as Google's servers accept them.
            Dim input = If(req.Headers("Content-Encoding") = "gzip", New IO.Compression.GZipStream(req.InputStream, IO.Compression.CompressionMode.Decompress), req.InputStream)
            Using reader As New IO.StreamReader(input, Encoding.UTF8)
                text = reader.ReadToEnd()
            End Using
            SyncLock _lock
                Dim result = Route(req, req.Url.AbsolutePath.TrimEnd("/"c), text)
                status = result.Status : body = result.Body : effect = result.Effect
            End SyncLock
        Catch ex As Exception
            status = 400 : body = ApiError(400, "badRequest", ex.Message) : effect = "bad request: " & ex.Message
        End Try
        Console.WriteLine($"youtube: {req.HttpMethod} {req.Url.PathAndQuery} -> {status} {effect}")
        HttpStandIn.Respond(ctx, status, body.ToJsonString(), "application/json; charset=UTF-8")
    End Sub

    Private Function Route(req As HttpListenerRequest, path As String, text As String) As (Status As Integer, Body As JsonNode, Effect As String)
        Dim q = req.QueryString
        Select Case req.HttpMethod & " " & path
            Case "POST /control/chat"
                Dim o = JsonNode.Parse(text)
                Dim m = AddMessage(CStr(o("channelId")), CStr(o("displayName")), CStr(o("text")))
                Return (200, New JsonObject From {{"id", m.Id}}, $"{m.DisplayName} ({m.ChannelId}) wrote in the chat: {m.Text}")
            Case "GET /control/chat"
                Dim list As New JsonArray()
                For Each m In _chat
                    list.Add(New JsonObject From {{"id", m.Id}, {"channelId", m.ChannelId}, {"displayName", m.DisplayName}, {"text", m.Text}, {"publishedAt", m.PublishedAt}})
                Next
                Return (200, list, $"{_chat.Count} chat message(s)")
            Case "POST /control/counts"
                Dim o = If(JsonNode.Parse(If(text = "", "{}", text)), New JsonObject())
                If o("likes") IsNot Nothing Then _likes = CLng(o("likes"))
                If o("viewers") IsNot Nothing Then _viewers = CLng(o("viewers"))
                Return (200, New JsonObject From {{"likes", _likes}, {"viewers", _viewers}}, $"counts now {_likes} likes, {_viewers} viewers")
            Case "POST /control/end"
                _live = False
                Return (200, New JsonObject From {{"live", False}}, $"broadcast {_videoId} ended: no live video from now on")
            Case "POST /control/quota"
                Dim o = JsonNode.Parse(If(text = "", "{}", text))
                _quota = If(o("exceeded") Is Nothing, True, CBool(o("exceeded")))
                Return (200, New JsonObject From {{"exceeded", _quota}}, If(_quota, "API requests answer 403 quotaExceeded from now on", "quota available again"))
        End Select

        If Not path.StartsWith("/youtube/v3/") Then Return (404, ApiError(404, "notFound", "Not Found"), "no such route")
        Dim auth = If(req.Headers("Authorization"), "")
        ' Any non-empty Bearer value is accepted in this stub, unlike YouTube, which answers 401
        ' to a token it did not issue or that has expired.
        If Not auth.StartsWith("Bearer ") OrElse auth.Length = 7 Then
            Return (401, ApiError(401, "required", "Request is missing required authentication credential."), "refused: no Bearer token")
        End If
        If _quota Then
            Return (403, ApiError(403, "quotaExceeded", "The request cannot be completed because you have exceeded your quota.", "youtube.quota"), "refused: quota exceeded")
        End If
        If String.IsNullOrEmpty(q("part")) Then Return (400, ApiError(400, "required", "Required parameter: part"), "refused: no part")
        Dim parts = q("part").Split(","c).Select(Function(p) p.Trim()).ToList()

        Select Case req.HttpMethod & " " & path.Substring("/youtube/v3".Length)
            Case "GET /search" : Return Search(q, parts)
            Case "GET /videos" : Return Videos(q, parts)
            Case "GET /liveChat/messages" : Return ListChat(q, parts)
            Case "POST /liveChat/messages" : Return InsertChat(text)
        End Select
        Return (404, ApiError(404, "notFound", "Not Found"), "no such API route")
    End Function

    ' ── search.list and videos.list ─────────────────────────────────────────────

    Private Function Search(q As Specialized.NameValueCollection, parts As List(Of String)) As (Integer, JsonNode, String)
        Dim eventType = q("eventType")
        If (eventType IsNot Nothing OrElse q("forMine") IsNot Nothing) AndAlso q("type") <> "video" Then
            Return (400, ApiError(400, "invalidSearchFilter", "The request contains an invalid combination of search filters and/or restrictions. Note that you must set the type parameter to video if you set a value for the eventType, forMine or other video-only parameters."), "refused: type must be video")
        End If
        Dim items As New JsonArray()
        ' Only the signed-in channel's own videos are known here, so only forMine finds anything.
        Dim found = String.Equals(q("forMine"), "true", StringComparison.OrdinalIgnoreCase) AndAlso
                    (eventType Is Nothing OrElse eventType = If(_live, "live", "completed"))
        If found Then
            Dim item As New JsonObject From {{"kind", "youtube#searchResult"}, {"etag", Etag()}, {"id", New JsonObject From {{"kind", "youtube#video"}, {"videoId", _videoId}}}}
            If parts.Contains("snippet") Then item("snippet") = New JsonObject From {
                {"publishedAt", _startedAt}, {"channelId", ChannelId}, {"title", "Live with " & ChannelTitle},
                {"channelTitle", ChannelTitle}, {"liveBroadcastContent", If(_live, "live", "none")}}
            items.Add(item)
        End If
        Return (200, ListResponse("youtube#searchListResponse", items),
                If(found, $"found video {_videoId}", $"no video (forMine={q("forMine")}, eventType={eventType}, live={_live})"))
    End Function

    Private Function Videos(q As Specialized.NameValueCollection, parts As List(Of String)) As (Integer, JsonNode, String)
        Dim ids = If(q("id"), "").Split(","c)
        Dim items As New JsonArray()
        If _live AndAlso ids.Contains(_videoId) Then
            Dim v As New JsonObject From {{"kind", "youtube#video"}, {"etag", Etag()}, {"id", _videoId}}
            ' In this stub viewCount is always three times the concurrent viewers, and
            ' favoriteCount and commentCount are always 0, unlike YouTube, which reports the
            ' video's own counts.
            If parts.Contains("statistics") Then v("statistics") = New JsonObject From {
                {"viewCount", (_viewers * 3).ToString()}, {"likeCount", _likes.ToString()}, {"favoriteCount", "0"}, {"commentCount", "0"}}
            If parts.Contains("liveStreamingDetails") Then v("liveStreamingDetails") = New JsonObject From {
                {"actualStartTime", _startedAt}, {"concurrentViewers", _viewers.ToString()}, {"activeLiveChatId", _chatId}}
            items.Add(v)
        End If
        Return (200, ListResponse("youtube#videoListResponse", items),
                If(items.Count = 0, $"no item for id {q("id")}" & If(_live, "", " (the broadcast has ended)"),
                   $"video {_videoId} ({String.Join(",", parts)}): {_likes} likes, {_viewers} viewers, chat {_chatId}"))
    End Function

    ' ── liveChatMessages.list and insert ────────────────────────────────────────

    Private Function ListChat(q As Specialized.NameValueCollection, parts As List(Of String)) As (Integer, JsonNode, String)
        If q("liveChatId") <> _chatId Then Return (404, ApiError(404, "liveChatNotFound", "The live chat that you are trying to retrieve cannot be found."), $"refused: no chat {q("liveChatId")}")
        ' A page token is the position in the chat after the page before it.
        Dim from = 0
        Dim token = q("pageToken")
        If token IsNot Nothing AndAlso (Not token.StartsWith("pos") OrElse Not Integer.TryParse(token.Substring(3), from) OrElse from < 0 OrElse from > _chat.Count) Then
            Return (400, ApiError(400, "pageTokenInvalid", "The request specifies an invalid page token."), $"refused: page token {token}")
        End If
        Dim items As New JsonArray()
        ' maxResults is ignored in this stub: one page holds every message after the token's
        ' position, unlike YouTube, which caps a page at maxResults.
        For Each m In _chat.Skip(from)
            Dim item As New JsonObject From {{"kind", "youtube#liveChatMessage"}, {"etag", Etag()}, {"id", m.Id}}
            If parts.Contains("snippet") Then item("snippet") = New JsonObject From {
                {"type", "textMessageEvent"}, {"liveChatId", _chatId}, {"authorChannelId", m.ChannelId}, {"publishedAt", m.PublishedAt},
                {"hasDisplayContent", True}, {"displayMessage", m.Text}, {"textMessageDetails", New JsonObject From {{"messageText", m.Text}}}}
            If parts.Contains("authorDetails") Then item("authorDetails") = New JsonObject From {
                {"channelId", m.ChannelId}, {"channelUrl", "http://www.youtube.com/channel/" & m.ChannelId}, {"displayName", m.DisplayName},
                {"isVerified", False}, {"isChatOwner", m.ChannelId = ChannelId}, {"isChatSponsor", False}, {"isChatModerator", False}}
            items.Add(item)
        Next
        Dim response = ListResponse("youtube#liveChatMessageListResponse", items)
        response("nextPageToken") = "pos" & _chat.Count
        ' The same fixed pollingIntervalMillis comes with every page here, unlike YouTube, where
        ' the server chooses the value for each response.
        response("pollingIntervalMillis") = _pollMs
        Return (200, response, $"{items.Count} message(s) from position {from}, next page pos{_chat.Count}, poll again in {_pollMs} ms" &
                               String.Concat(_chat.Skip(from).Select(Function(m) $"; {m.DisplayName}: {m.Text}")))
    End Function

    ''' <summary>A message of the signed-in channel: {"snippet": {"liveChatId", "type": "textMessageEvent", "textMessageDetails": {"messageText"}}}.</summary>
    Private Function InsertChat(text As String) As (Integer, JsonNode, String)
        Dim snippet = JsonNode.Parse(text)?("snippet")
        Dim messageText = CStr(snippet?("textMessageDetails")?("messageText"))
        If CStr(snippet?("liveChatId")) <> _chatId Then Return (404, ApiError(404, "liveChatNotFound", "The live chat that you are trying to insert into cannot be found."), $"refused: no chat {snippet?("liveChatId")}")
        If CStr(snippet("type")) <> "textMessageEvent" OrElse String.IsNullOrEmpty(messageText) Then
            Return (400, ApiError(400, "invalidValue", "The message must be a textMessageEvent with a messageText."), "refused: not a text message")
        End If
        Dim m = AddMessage(ChannelId, ChannelTitle, messageText)
        Return (200, New JsonObject From {{"kind", "youtube#liveChatMessage"}, {"etag", Etag()}, {"id", m.Id}, {"snippet", New JsonObject From {
                {"type", "textMessageEvent"}, {"liveChatId", _chatId}, {"authorChannelId", ChannelId}, {"publishedAt", m.PublishedAt},
                {"hasDisplayContent", True}, {"displayMessage", messageText}, {"textMessageDetails", New JsonObject From {{"messageText", messageText}}}}}},
                $"{ChannelTitle} replied in the chat: {messageText}")
    End Function

    Private Function AddMessage(channel As String, name As String, text As String) As Message
        If String.IsNullOrEmpty(channel) OrElse String.IsNullOrEmpty(text) Then Throw New ArgumentException("a message needs channelId and text")
        Dim m As New Message With {.Id = "msg" & (_chat.Count + 1), .ChannelId = channel, .DisplayName = If(name, channel), .Text = text, .PublishedAt = Date.UtcNow.ToString("o")}
        _chat.Add(m)
        Return m
    End Function

    ' ── Response shapes ─────────────────────────────────────────────────────────

    Private Shared Function ListResponse(kind As String, items As JsonArray) As JsonObject
        Return New JsonObject From {{"kind", kind}, {"etag", Etag()},
            {"pageInfo", New JsonObject From {{"totalResults", items.Count}, {"resultsPerPage", items.Count}}}, {"items", items}}
    End Function

    ''' <summary>The error body of Google's APIs, which the client library reads into GoogleApiException.</summary>
    Private Shared Function ApiError(code As Integer, reason As String, message As String, Optional domain As String = "youtube.api") As JsonNode
        Return New JsonObject From {{"error", New JsonObject From {{"code", code}, {"message", message},
            {"errors", New JsonArray(New JsonObject From {{"message", message}, {"domain", domain}, {"reason", reason}})}}}}
    End Function

    Private Shared Function Etag() As String
        ' Every response gets a new random etag here, unlike YouTube, where an etag changes only
        ' when the resource does; because If-None-Match is never read, no request ever gets a 304
        ' from this stub.
        Return Guid.NewGuid().ToString("N")
    End Function

End Class

' Finds the authenticated channel's current live broadcast and then polls that video's like and
' viewer counts on a timer, reporting everything through events instead of return values.
' FindLiveVideoAsync returns the video id and chat id, which the caller passes to StartPolling
' together with the credential. Each tick builds its own API client and reads statistics and live
' details. Timer callbacks run on thread-pool threads, so handlers are not raised on the UI
' thread. A 403 response raises QuotaExceeded, and a video that is no longer returned raises
' StreamEnded; both stop polling, while other errors only raise ErrorOccurred.
Imports System.Net
Imports Google
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Services
Imports Google.Apis.YouTube.v3

Namespace Services

Public Class YouTubeLiveService

    ' --- Eventi pubblici ---
    Public Event LikesUpdated(count As Long)
    Public Event ViewersUpdated(count As Long)
    Public Event StreamTitleFound(title As String)
    Public Event StreamEnded()
    Public Event QuotaExceeded()
    Public Event ErrorOccurred(message As String)

    ' --- Stato interno del polling ---
    Private _timer As System.Threading.Timer
    Private _videoId As String = Nothing
    Private _credential As UserCredential
    Private _pollIntervalMs As Integer
    Private _isPolling As Boolean = False

    ' ============================================================
    ' AVVIO / STOP POLLING
    ' ============================================================

    Public Sub StartPolling(videoId As String, credential As UserCredential, intervalSeconds As Integer)
        ' Stopping first disposes any earlier timer so ticks for a previous video stop before the
        ' new state is set.
        StopPolling()
        _videoId = videoId
        _credential = credential
        ' The interval is floored at 10 seconds before converting to milliseconds: 3 gives 10000,
        ' and 30 gives 30000.
        _pollIntervalMs = Math.Max(10, intervalSeconds) * 1000
        _isPolling = True
        ' A due time of 0 fires the first tick at once, then repeats every interval; a slow
        ' request does not delay the next tick.
        _timer = New System.Threading.Timer(AddressOf OnTimerTick, Nothing, 0, _pollIntervalMs)
    End Sub

    Public Sub StopPolling()
        ' Clearing the flag and the video id makes a tick already queued exit at its guard.
        _isPolling = False
        _timer?.Dispose()
        _timer = Nothing
        _videoId = Nothing
    End Sub

    ' ============================================================
    ' CLIENT YOUTUBE
    ' ============================================================

    Private Shared Function BuildService(credential As UserCredential) As YouTubeService
        ' A new client is built for each call and disposed by the caller's Using block.
        Return New YouTubeService(New BaseClientService.Initializer() With {
            .ApplicationName = "WotStreamPlus",
            .HttpClientInitializer = credential
        })
    End Function

    ' ============================================================
    ' RICERCA STREAM LIVE
    ' ============================================================

    Public Async Function FindLiveVideoAsync(credential As UserCredential) As Task(Of LiveStreamInfo)
        Try
            Using svc = BuildService(credential)

                Dim searchReq = svc.Search.List("snippet")
                ' ForMine with the Live event type limits results to this channel's broadcasts
                ' that are live now; only the first of up to five is used.
                searchReq.ForMine = True
                searchReq.EventType = SearchResource.ListRequest.EventTypeEnum.Live
                searchReq.Type = "video"
                searchReq.MaxResults = 5

                Dim searchResult = Await searchReq.ExecuteAsync()

                ' Returning Nothing here means no live stream, the same value the error paths
                ' return.
                If searchResult.Items Is Nothing OrElse searchResult.Items.Count = 0 Then Return Nothing

                Dim videoId = searchResult.Items(0).Id.VideoId

                Dim videoReq = svc.Videos.List("liveStreamingDetails")
                videoReq.Id = videoId
                Dim videoResult = Await videoReq.ExecuteAsync()

                ' -- activeLiveChatId --
                Dim chatId As String = videoResult.Items?.FirstOrDefault()?.LiveStreamingDetails?.ActiveLiveChatId

                ' LiveChatId stays Nothing when the details request returns no item or no active
                ' chat.
                Return New LiveStreamInfo With {
                    .VideoId = videoId,
                    .LiveChatId = chatId
                }
            End Using

        Catch ex As GoogleApiException When ex.HttpStatusCode = HttpStatusCode.Forbidden
            RaiseEvent QuotaExceeded()
            Return Nothing
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex.Message)
            Return Nothing
        End Try

    End Function

    ' ============================================================
    ' TICK DEL TIMER
    ' ============================================================

    Private Async Sub OnTimerTick(state As Object)
        ' Ticks that arrive after StopPolling, or before a video id is set, do nothing.
        If Not _isPolling OrElse _videoId Is Nothing Then Exit Sub
        Try
            Using svc = BuildService(_credential)

                Dim req = svc.Videos.List("statistics,liveStreamingDetails")
                req.Id = _videoId

                Dim result = Await req.ExecuteAsync()

                ' An empty result for a known id is treated as the broadcast having ended.
                If result.Items Is Nothing OrElse result.Items.Count = 0 Then
                    RaiseEvent StreamEnded()
                    StopPolling()
                    Exit Sub
                End If

                Dim video = result.Items(0)

                ' Like
                If video.Statistics?.LikeCount IsNot Nothing Then
                    ' Each count is raised only when the API returns it, so subscribers keep their
                    ' last value otherwise.
                    RaiseEvent LikesUpdated(CLng(video.Statistics.LikeCount))
                End If

                ' Viewer attuali
                If video.LiveStreamingDetails?.ConcurrentViewers IsNot Nothing Then
                    RaiseEvent ViewersUpdated(CLng(video.LiveStreamingDetails.ConcurrentViewers))
                End If

            End Using
        Catch ex As GoogleApiException When ex.HttpStatusCode = HttpStatusCode.Forbidden
            RaiseEvent QuotaExceeded()
            StopPolling()
        Catch ex As Exception
            ' Other errors leave the timer running, so the next tick retries.
            RaiseEvent ErrorOccurred(ex.Message)
        End Try
    End Sub

End Class

End Namespace

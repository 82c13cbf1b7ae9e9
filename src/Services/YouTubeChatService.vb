Imports System.Net
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Services
Imports Google.Apis.YouTube.v3
Imports Google.Apis.YouTube.v3.Data

Namespace Services

''' <summary>
''' Polls the YouTube Live Chat API and raises events for new messages.
''' Replies are handled separately via PostReplyAsync using the stored credential.
''' </summary>
Public Class YouTubeChatService

    ' Credential stored at StartPolling time so PostReplyAsync can reuse it
    Private _credential As UserCredential

    Private _liveChatId As String
    Private _nextPageToken As String
    Private _pollingTask As Task
    Private _cts As Threading.CancellationTokenSource

    Public Event MessageReceived(channelId As String, displayName As String, text As String)
    Public Event QuotaExceeded()
    Public Event ErrorOccurred(message As String)

    ''' <summary>Start polling for a live chat. Cancels any existing poll first.</summary>
    Public Sub StartPolling(liveChatId As String, credential As UserCredential)
        ' Cancels any running loop before the fields it reads are replaced.
        StopPolling()
        _liveChatId = liveChatId
        _credential = credential
        ' A page token belongs to one chat, so the first request of a new chat is sent without
        ' one.
        _nextPageToken = Nothing
        _cts = New Threading.CancellationTokenSource()
        ' The token is taken now: the loop must not read a field a later call replaces.
        Dim ct = _cts.Token
        _pollingTask = Task.Run(Function() PollLoopAsync(ct))
    End Sub

    ''' <summary>Stop the polling loop.</summary>
    Public Sub StopPolling()
        _cts?.Cancel()
        _cts = Nothing
        _liveChatId = Nothing
        _nextPageToken = Nothing
    End Sub

    Private Async Function PollLoopAsync(ct As Threading.CancellationToken) As Task
        While Not ct.IsCancellationRequested
            ' The 5 second default applies when the response gives no interval or the request
            ' failed, so errors are retried at this pace.
            Dim intervalMs As Integer = 5000

            Try
                Using svc = New YouTubeService(New BaseClientService.Initializer() With {
                    .ApplicationName = "WotStreamPlus",
                    .HttpClientInitializer = _credential
                })
                    Dim req = svc.LiveChatMessages.List(_liveChatId, "snippet,authorDetails")
                    ' The token marks the read position, so each request returns only messages
                    ' newer than the last page.
                    If _nextPageToken IsNot Nothing Then req.PageToken = _nextPageToken

                    Dim resp = Await req.ExecuteAsync(ct)
                    _nextPageToken = resp.NextPageToken
                    If resp.PollingIntervalMillis.HasValue Then
                        ' The server's suggested interval replaces the default for the wait after
                        ' this request only.
                        intervalMs = CInt(resp.PollingIntervalMillis.Value)
                    End If

                    If resp.Items IsNot Nothing Then
                        For Each msg In resp.Items
                            Dim channelId = msg.AuthorDetails?.ChannelId
                            Dim displayName = msg.AuthorDetails?.DisplayName
                            Dim text = msg.Snippet?.DisplayMessage
                            ' Messages with no author channel or no display text are skipped. A
                            ' missing display name falls back to the channel id.
                            If channelId IsNot Nothing AndAlso text IsNot Nothing Then
                                ' Raised on a thread-pool thread, so Windows Forms handlers must
                                ' marshal to the UI thread.
                                RaiseEvent MessageReceived(channelId, If(displayName, channelId), text)
                            End If
                        Next
                    End If
                End Using
            Catch ex As Google.GoogleApiException When ex.HttpStatusCode = HttpStatusCode.Forbidden
                ' Any 403 ends the loop for good. Polling resumes only after StartPolling is
                ' called again.
                RaiseEvent QuotaExceeded()
                Exit While
            Catch ex As OperationCanceledException
                ' Cancellation ends the loop without raising ErrorOccurred.
                Exit While
            Catch ex As Exception
                RaiseEvent ErrorOccurred(ex.Message)
            End Try

            Try
                Await Task.Delay(intervalMs, ct)
            Catch ex As OperationCanceledException
                Exit While
            End Try
        End While
    End Function

    ''' <summary>Posts a reply as the authenticated user using the stored credential.</summary>
    Public Async Function PostReplyAsync(text As String) As Task
        ' Does nothing before StartPolling or after StopPolling, because StopPolling clears the
        ' chat id.
        If _credential Is Nothing OrElse _liveChatId Is Nothing Then Return
        Try
            Using svc = New YouTubeService(New BaseClientService.Initializer() With {
                .ApplicationName = "WotStreamPlus",
                .HttpClientInitializer = _credential
            })
                Dim reply As New LiveChatMessage()
                reply.Snippet = New LiveChatMessageSnippet()
                reply.Snippet.LiveChatId = _liveChatId
                reply.Snippet.Type = "textMessageEvent"
                reply.Snippet.TextMessageDetails = New LiveChatTextMessageDetails()
                reply.Snippet.TextMessageDetails.MessageText = text
                Await svc.LiveChatMessages.Insert(reply, "snippet").ExecuteAsync()
            End Using
        Catch
            ' Reply failures are silent - do not disrupt the poll loop
        End Try
    End Function

End Class

End Namespace

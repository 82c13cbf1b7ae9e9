' -----------------------------------------------------------------------------
' WotAuthService
' Orchestrates the full loginUrl -> user -> callback -> poll -> token flow.
'
' Flow:
'   1. Call GET /auth/wot/login?realm=us -> receive { loginUrl, state }
'   2. Open loginUrl in the user's default browser
'   3. Poll GET /auth/wot/result?state={state} every 2 s until ready/failed/expired
'   4. Return WotLoginResult on success, Nothing on failure/timeout/cancellation
' -----------------------------------------------------------------------------

Imports System.Net.Http
Imports System.Threading
Imports System.Diagnostics
Imports Newtonsoft.Json
Imports System.Collections.Generic

Namespace Services

''' <summary>
''' Filled only from a "ready" poll response.
''' </summary>
Public Class WotLoginResult
    Public Property Token As String
    Public Property AccountId As Long
    Public Property Nickname As String
    Public Property Realm As String
End Class

Public Class WotAuthService

    Private ReadOnly BaseUrl As String = WotService.ResolveBaseUrl("https://api.streamauth.example")
    ''' <summary>
    ''' One client is reused for the login request and every poll.
    ''' </summary>
    Private ReadOnly _http As HttpClient

    Public Sub New()
        _http = New HttpClient()
        _http.DefaultRequestHeaders.Add("Accept", "application/json")
    End Sub

    ''' <summary>
    ''' Starts the full login flow: calls /auth/wot/login, opens the browser,
    ''' polls /auth/wot/result until ready (or fails/expires), then returns the token.
    ''' </summary>
    Public Async Function StartLoginAsync(
        realm As String,
        Optional ct As CancellationToken = Nothing,
        Optional timeoutSeconds As Integer = 120
    ) As Task(Of WotLoginResult)

        ' Step 1 - get login URL
        Dim loginResp = Await _http.GetAsync(
            $"{BaseUrl}/auth/wot/login?realm={Uri.EscapeDataString(realm.ToLowerInvariant())}", ct)
        ' Failures before the browser opens throw rather than return Nothing.
        loginResp.EnsureSuccessStatusCode()
        Dim loginJson = Await loginResp.Content.ReadAsStringAsync()
        Dim loginData = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(loginJson)
        ' A response missing loginUrl or state throws here.
        Dim loginUrl = loginData("loginUrl")
        Dim state = loginData("state")

        ' Step 2 - open browser for user
        Try
            Process.Start(New ProcessStartInfo(loginUrl) With {.UseShellExecute = True})
        Catch ex As ComponentModel.Win32Exception
            ' Mono cannot shell-open a URL; there xdg-open hands it to the user's browser.
            Process.Start("xdg-open", """" & loginUrl & """")
        End Try

        ' Step 3 - poll
        Return Await PollForResultAsync(state, ct, timeoutSeconds)
    End Function

    Private Async Function PollForResultAsync(
        state As String,
        ct As CancellationToken,
        timeoutSeconds As Integer
    ) As Task(Of WotLoginResult)

        ' With the 120 s default and a 2 s wait, there are at most about 60 polls.
        Dim deadline = DateTime.UtcNow.AddSeconds(timeoutSeconds)

        While DateTime.UtcNow < deadline
            Try
                ' Delay between polls
                Await Task.Delay(2000, ct)
            Catch ex As OperationCanceledException
                ' Cancellation during the wait ends the flow with Nothing instead of throwing.
                Return Nothing
            End Try

            Try
                Dim resp = Await _http.GetAsync(
                    $"{BaseUrl}/auth/wot/result?state={Uri.EscapeDataString(state)}", ct)
                ' A non-success status counts as still pending and is retried until the deadline.
                If Not resp.IsSuccessStatusCode Then
                    Continue While
                End If
                Dim json = Await resp.Content.ReadAsStringAsync()
                Dim result = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(json)
                ' A missing status counts as pending.
                Dim status = CStr(If(result.ContainsKey("status"), result("status"), "pending"))

                If status = "ready" Then
                    ' A missing field throws, and the general catch below turns that into another
                    ' poll.
                    Return New WotLoginResult() With {
                        .Token = CStr(result("token")),
                        .AccountId = CLng(result("account_id")),
                        .Nickname = CStr(result("nickname")),
                        .Realm = CStr(result("realm"))
                    }
                ElseIf status = "failed" OrElse status = "expired" Then
                    Return Nothing
                End If
                ' "pending" - keep polling
            Catch ex As OperationCanceledException
                ' This must come before the general catch, or cancellation would be retried as a
                ' network error.
                Return Nothing
            Catch
                ' Transient network error - retry
            End Try
        End While

        ' The deadline passed without a ready, failed or expired status.
        Return Nothing
    End Function

End Class

End Namespace

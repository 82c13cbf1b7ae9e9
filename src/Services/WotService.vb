Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports Newtonsoft.Json
Imports WotStreamPlus.Models

Namespace Services
    Public Class WotService
        ''' <summary>The central backend, used unless My.Settings.ServerBaseUrl names another.</summary>
        Friend Const ApiBaseUrl As String = "https://api.streamservice.example"

        Private Shared _baseUrl As String = ApiBaseUrl
        Private Shared _authToken As String = String.Empty

        ' Shared HttpClient — one instance per process to avoid socket exhaustion
        Private Shared ReadOnly _http As New HttpClient()

        ' Cached subscription plan (refreshed at most once per calendar day)
        Private Shared _cachedPlan As SubscriptionPlan = Nothing
        Private Shared _planFetchedOn As Date = Date.MinValue

        ' ── Events ───────────────────────────────────────────────────────────────

        Public Shared Event SubscriptionRefreshed(plan As SubscriptionPlan)

        Public Shared Event TokenExpired()

        ' ── Configuration ─────────────────────────────────────────────────────────

        ''' <summary>
        ''' Called by the setup logic to inject credentials.
        ''' When authToken is null/empty, the service stays unconfigured until the user logs in.
        ''' </summary>
        Public Shared Sub Configure(Optional authToken As String = Nothing)
            _baseUrl = ResolveBaseUrl(ApiBaseUrl)
            _authToken = If(authToken, String.Empty)
        End Sub

        ''' <summary>My.Settings.ServerBaseUrl when it is set, else the given default host.</summary>
        Friend Shared Function ResolveBaseUrl(defaultUrl As String) As String
            Return If(String.IsNullOrWhiteSpace(My.Settings.ServerBaseUrl), defaultUrl, My.Settings.ServerBaseUrl.TrimEnd("/"c))
        End Function

        Public Shared ReadOnly Property IsConfigured As Boolean
            Get
                Return Not String.IsNullOrEmpty(_baseUrl) AndAlso Not String.IsNullOrEmpty(_authToken)
            End Get
        End Property

        Public Shared ReadOnly Property CachedPlan As SubscriptionPlan
            Get
                Return _cachedPlan
            End Get
        End Property

        ' ── Public API ────────────────────────────────────────────────────────────

        ''' <summary>
        ''' Returns the current subscription plan.
        ''' On the first call of the day, fetches fresh from the backend.
        ''' On subsequent calls, returns the cached result immediately.
        ''' </summary>
        Public Shared Async Function GetSubscriptionAsync() As Task(Of SubscriptionPlan)
            If _cachedPlan IsNot Nothing AndAlso _planFetchedOn = Date.Today Then
                Return _cachedPlan
            End If
            Return Await RefreshSubscriptionAsync()
        End Function

        ''' <summary>
        ''' Forces an immediate fetch of the subscription plan from the backend.
        ''' Raises SubscriptionRefreshed on success; raises TokenExpired on 401.
        ''' Returns Nothing when not configured or on 401, and the cached plan on any other failure.
        ''' </summary>
        Public Shared Async Function RefreshSubscriptionAsync() As Task(Of SubscriptionPlan)
            If Not IsConfigured Then Return Nothing
            Try
                Using req As New HttpRequestMessage(HttpMethod.Get, $"{_baseUrl}/subscription")
                    req.Headers.Authorization = New AuthenticationHeaderValue("Bearer", _authToken)
                    Dim resp = Await _http.SendAsync(req)

                    If resp.StatusCode = System.Net.HttpStatusCode.Unauthorized Then
                        _authToken = String.Empty
                        _cachedPlan = Nothing
                        RaiseEvent TokenExpired()
                        Return Nothing
                    End If

                    resp.EnsureSuccessStatusCode()
                    Dim json = Await resp.Content.ReadAsStringAsync()
                    Dim plan = JsonConvert.DeserializeObject(Of SubscriptionPlan)(json)
                    _cachedPlan = plan
                    _planFetchedOn = Date.Today
                    RaiseEvent SubscriptionRefreshed(plan)
                    Return plan
                End Using
            Catch ex As Exception
                Return _cachedPlan
            End Try
        End Function

        ''' <summary>
        ''' Returns the subscription plan's component entry for the given product name.
        ''' Returns a default-enabled ComponentPlan when no subscription data is available.
        ''' </summary>
        Public Shared Async Function GetComponentPlanAsync(componentName As String) As Task(Of ComponentPlan)
            Dim sub_ = Await GetSubscriptionAsync()
            If sub_ Is Nothing Then Return New ComponentPlan With {.Enabled = True}
            Return sub_.GetComponent(componentName)
        End Function

        ''' <summary>
        ''' Returns hours until subscription expires, or Nothing if unlimited or not configured.
        ''' </summary>
        Public Shared Async Function CheckExpiryAsync() As Task(Of Double?)
            Dim sub_ = Await RefreshSubscriptionAsync()
            If sub_ Is Nothing OrElse Not sub_.ExpiresAt.HasValue Then Return Nothing
            Return (sub_.ExpiresAt.Value - DateTimeOffset.UtcNow).TotalHours
        End Function

        ''' <summary>
        ''' Gets a chat user's total accumulated XP.
        ''' Returns 0 on any failure or if the user is not found.
        ''' </summary>
        Public Shared Async Function GetChatUserXpAsync(channelId As String) As Task(Of Integer)
            Try
                Using req As New HttpRequestMessage(HttpMethod.Get,
                    $"{_baseUrl}/chat-users/{Uri.EscapeDataString(channelId)}/xp")
                    req.Headers.Authorization = New AuthenticationHeaderValue("Bearer", _authToken)
                    Dim resp = Await _http.SendAsync(req)
                    If Not resp.IsSuccessStatusCode Then Return 0
                    Dim json = Await resp.Content.ReadAsStringAsync()
                    Dim result = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(json)
                    Return If(result?.ContainsKey("xp"), CInt(result("xp")), 0)
                End Using
            Catch
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Awards XP to multiple chat users in a single server call.
        ''' All users involved in a battle share the same amount and battle record.
        ''' Returns True on success, False on any error.
        ''' </summary>
        Public Shared Async Function AwardChatXpAsync(channelIds As IEnumerable(Of String),
                                                      amount As Integer,
                                                      battleId As String) As Task(Of Boolean)
            Try
                Dim body = JsonConvert.SerializeObject(New With {
                    .channelIds = channelIds.ToArray(),
                    .amount = amount,
                    .battleId = battleId
                })
                Using req As New HttpRequestMessage(HttpMethod.Post, $"{_baseUrl}/chat-users/award-xp")
                    req.Headers.Authorization = New AuthenticationHeaderValue("Bearer", _authToken)
                    req.Content = New StringContent(body, Encoding.UTF8, "application/json")
                    Dim resp = Await _http.SendAsync(req)
                    Return resp.IsSuccessStatusCode
                End Using
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deducts XP from a chat user's balance. Returns the new XP balance.
        ''' (Success, NewBalance) — Success is False on failure.
        ''' </summary>
        Public Shared Async Function SpendChatXpAsync(
            channelId As String, amount As Integer) As Task(Of (Success As Boolean, NewBalance As Integer))
            Try
                Dim body = JsonConvert.SerializeObject(New With {
                    .amount = amount
                })
                Using req As New HttpRequestMessage(HttpMethod.Post,
                    $"{_baseUrl}/chat-users/{Uri.EscapeDataString(channelId)}/spend-xp")
                    req.Headers.Authorization = New AuthenticationHeaderValue("Bearer", _authToken)
                    req.Content = New StringContent(body, Encoding.UTF8, "application/json")
                    Dim resp = Await _http.SendAsync(req)
                    Dim json = Await resp.Content.ReadAsStringAsync()
                    Dim result = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(json)
                    Dim newBalance = If(result?.ContainsKey("xp"), CInt(result("xp")), 0)
                    Return (resp.IsSuccessStatusCode, newBalance)
                End Using
            Catch
                Return (False, 0)
            End Try
        End Function

    End Class

End Namespace

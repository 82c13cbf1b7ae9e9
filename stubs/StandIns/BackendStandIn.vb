' Stands in for the three servers the program reaches through My.Settings.ServerBaseUrl, all on
' one port of 127.0.0.1:
' - its backend (Services/WotService.vb): GET /subscription, GET /chat-users/{id}/xp,
'   POST /chat-users/award-xp and POST /chat-users/{id}/spend-xp, each with a Bearer token;
' - its sign-in server (Services/WotAuthService.vb): GET /auth/wot/login?realm=..,
'   GET /auth/wot/result?state=.., and the login page the browser is sent to (/auth/wot/authorize);
' - its stats server (Services/BattlestatsUploader.vb): POST /api/battle-data, with a Bearer token.
' Being a billing service, it answers every account unpaid (plan "free", no expiry, the program's
' components disabled); only a test's own PUT /subscription sets another plan or an expiry.
' With "--backend-state FILE" its accounts, tokens, XP and battle data outlive a restart.
Imports System.Net
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes

''' <summary>The backend, sign-in and stats stand-in; started by "--backend-port N".</summary>
Public Class BackendStandIn

    ''' <summary>The program's components that a plan switches on or off.</summary>
    Private Shared ReadOnly Components As String() = {"statistics", "onslaught", "ladder", "versus", "youtube"}

    ''' <summary>A game account: one per realm, with its plan and its chat viewers' XP.</summary>
    Public Class Account
        Public Property Id As Long
        Public Property Nickname As String
        Public Property Realm As String
        Public Property Plan As String = "free"
        Public Property ExpiresAt As JsonNode
        Public Property ComponentsJson As JsonObject
        Public Property Xp As New Dictionary(Of String, Integer)
        Public Property AwardedBattles As New HashSet(Of String)
    End Class

    ''' <summary>What the server keeps: accounts by realm, issued tokens (to the realm), battle data.</summary>
    Public Class State
        Public Property Accounts As New Dictionary(Of String, Account)
        Public Property Tokens As New Dictionary(Of String, String)
        Public Property BattleData As New JsonArray()
    End Class

    ''' <summary>A sign-in under way; Account is set once the browser has come back.</summary>
    Private Class Login
        Public Realm As String
        Public Started As Date
        Public Account As Account
        Public Token As String
    End Class

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _base As String
    Private ReadOnly _loginTtl As TimeSpan
    Private ReadOnly _lock As New Object()
    Private ReadOnly _logins As New Dictionary(Of String, Login)
    Private ReadOnly _statePath As String
    Private _state As New State()

    ''' <summary>Starts listening when "--backend-port" is given; "--login-ttl" is how many seconds
    ''' a sign-in waits for the browser before its state expires (600 unless given).</summary>
    Public Shared Sub Start(opts As Options)
        Dim port = opts.GetPort("backend-port")
        If port = 0 Then Return
        Dim standIn As New BackendStandIn(port, Integer.Parse(opts.GetValue("login-ttl", "600")), opts.GetValue("backend-state"))
        standIn._listener.Start()
        Console.WriteLine($"backend: listening on {standIn._base} (backend, sign-in and stats routes)")
        Task.Run(Function() HttpStandIn.Serve(standIn._listener, AddressOf standIn.Handle))
    End Sub

    Private Sub New(port As Integer, loginTtlSeconds As Integer, statePath As String)
        _base = $"http://127.0.0.1:{port}"
        _loginTtl = TimeSpan.FromSeconds(loginTtlSeconds)
        _listener.Prefixes.Add(_base & "/")
        _statePath = statePath
        If _statePath IsNot Nothing AndAlso IO.File.Exists(_statePath) Then
            _state = JsonSerializer.Deserialize(Of State)(IO.File.ReadAllText(_statePath))
            Console.WriteLine($"backend: {_state.Tokens.Count} token(s) and {_state.Accounts.Count} account(s) read from {_statePath}")
        End If
    End Sub

    Private Sub Handle(ctx As HttpListenerContext)
        Dim req = ctx.Request
        Dim path = req.Url.AbsolutePath.TrimEnd("/"c)
        Dim status As Integer
        Dim body As String
        Dim effect As String
        Try
            Dim text As String
            Using reader As New IO.StreamReader(req.InputStream, Encoding.UTF8)
                text = reader.ReadToEnd()
            End Using
            SyncLock _lock
                Dim result = Route(req.HttpMethod, path, req, text)
                status = result.Status : body = result.Body : effect = result.Effect
                If _statePath IsNot Nothing Then IO.File.WriteAllText(_statePath, JsonSerializer.Serialize(_state))
            End SyncLock
        Catch ex As Exception
            status = 400 : body = Json(New JsonObject From {{"error", ex.Message}}) : effect = "bad request: " & ex.Message
        End Try
        Console.WriteLine($"backend: {req.HttpMethod} {req.Url.PathAndQuery} -> {status} {effect}")
        HttpStandIn.Respond(ctx, status, body, If(body.StartsWith("<"), "text/html; charset=utf-8", "application/json"))
    End Sub

    Private Function Route(method As String, path As String, req As HttpListenerRequest, text As String) As (Status As Integer, Body As String, Effect As String)
        Dim parts = path.Split("/"c, StringSplitOptions.RemoveEmptyEntries)
        ' The sign-in server takes no token, nor does the stats server's list of what it kept.
        Select Case method & " " & path
            Case "GET /auth/wot/login" : Return StartLogin(req.QueryString("realm"))
            Case "GET /auth/wot/authorize" : Return CompleteLogin(req.QueryString("state"))
            Case "GET /auth/wot/result" : Return LoginResult(req.QueryString("state"))
            Case "GET /api/battle-data" : Return (200, Json(_state.BattleData), $"{_state.BattleData.Count} battle(s) kept")
        End Select

        Dim header = If(req.Headers("Authorization"), "")
        Dim realm As String = Nothing
        If Not header.StartsWith("Bearer ") OrElse Not _state.Tokens.TryGetValue(header.Substring(7), realm) Then
            Return (401, Json(New JsonObject From {{"error", "unknown token"}}), "refused: a token this server did not issue")
        End If
        Dim account = _state.Accounts(realm)

        If path = "/subscription" AndAlso method = "GET" Then Return (200, PlanJson(account), $"plan {account.Plan} for account {account.Id}")
        If path = "/subscription" AndAlso method = "PUT" Then Return SetPlan(account, text)
        If path = "/chat-users/award-xp" AndAlso method = "POST" Then Return Award(account, text)
        If path = "/api/battle-data" AndAlso method = "POST" Then Return KeepBattleData(text)
        If parts.Length = 3 AndAlso parts(0) = "chat-users" Then
            Dim channel = Uri.UnescapeDataString(parts(1))
            If parts(2) = "xp" AndAlso method = "GET" Then
                Return (200, Json(New JsonObject From {{"channelId", channel}, {"xp", Balance(account, channel)}}), $"{channel} has {Balance(account, channel)} XP")
            End If
            If parts(2) = "spend-xp" AndAlso method = "POST" Then Return Spend(account, channel, text)
        End If
        Return (404, Json(New JsonObject From {{"error", "no such route"}}), "no such route")
    End Function

    ' ── Sign-in ────────────────────────────────────────────────────────────────

    Private Function StartLogin(realm As String) As (Integer, String, String)
        If String.IsNullOrEmpty(realm) Then Return (400, Json(New JsonObject From {{"error", "realm missing"}}), "refused: no realm")
        Dim state = Guid.NewGuid().ToString("N")
        _logins(state) = New Login With {.Realm = realm.ToLowerInvariant(), .Started = Date.UtcNow}
        Dim loginUrl = $"{_base}/auth/wot/authorize?state={state}"
        Return (200, Json(New JsonObject From {{"loginUrl", loginUrl}, {"state", state}}), $"sign-in {state} started for realm {realm}; the browser is to open {loginUrl}")
    End Function

    ''' <summary>What the browser reaches after the game's login page: the account of the realm signs in.</summary>
    Private Function CompleteLogin(state As String) As (Integer, String, String)
        Dim login = PendingLogin(state)
        If login Is Nothing OrElse login.Account IsNot Nothing Then
            Return (404, "<html><body>This sign-in has expired. Start it again from the program.</body></html>", $"sign-in {state} unknown or expired")
        End If
        Dim account As Account = Nothing
        If Not _state.Accounts.TryGetValue(login.Realm, account) Then
            account = New Account With {.Id = 500000001 + _state.Accounts.Count, .Realm = login.Realm, .Nickname = "StandIn_" & login.Realm.ToUpperInvariant()}
            _state.Accounts(login.Realm) = account
        End If
        login.Account = account
        login.Token = Guid.NewGuid().ToString("N")
        _state.Tokens(login.Token) = login.Realm
        Return (200, $"<html><body>Signed in as {account.Nickname}. You can close this window and return to the program.</body></html>",
                $"sign-in {state} completed: {account.Nickname} ({account.Id}), token {login.Token}")
    End Function

    Private Function LoginResult(state As String) As (Integer, String, String)
        Dim login = PendingLogin(state)
        If login Is Nothing Then Return (200, Json(New JsonObject From {{"status", "expired"}}), $"sign-in {state} expired")
        If login.Account Is Nothing Then Return (200, Json(New JsonObject From {{"status", "pending"}}), $"sign-in {state} pending")
        ' The result is handed out once.
        _logins.Remove(state)
        Dim a = login.Account
        Return (200, Json(New JsonObject From {{"status", "ready"}, {"token", login.Token}, {"account_id", a.Id}, {"nickname", a.Nickname}, {"realm", a.Realm}}),
                $"sign-in {state} ready for {a.Nickname}")
    End Function

    ''' <summary>The sign-in of that state, or Nothing when unknown or left waiting past the time allowed.</summary>
    Private Function PendingLogin(state As String) As Login
        Dim login As Login = Nothing
        If state Is Nothing OrElse Not _logins.TryGetValue(state, login) Then Return Nothing
        If login.Account Is Nothing AndAlso Date.UtcNow - login.Started >= _loginTtl Then
            _logins.Remove(state)
            Return Nothing
        End If
        Return login
    End Function

    ' ── Subscription ───────────────────────────────────────────────────────────

    Private Shared Function PlanJson(a As Account) As String
        Dim comps = a.ComponentsJson
        If comps Is Nothing Then
            ' The free plan has none of the program's components; any other plan has them all.
            comps = New JsonObject()
            For Each c In Components
                comps(c) = New JsonObject From {{"enabled", a.Plan <> "free"}, {"features", New JsonArray()}}
            Next
        End If
        Return Json(New JsonObject From {{"account_id", a.Id}, {"plan", a.Plan}, {"expires_at", a.ExpiresAt?.DeepClone()}, {"components", comps.DeepClone()}})
    End Function

    ''' <summary>A test's own call: {"plan": .., "expires_at": .., "components": {..}}, each part optional.</summary>
    Private Shared Function SetPlan(a As Account, text As String) As (Integer, String, String)
        Dim o = JsonNode.Parse(text).AsObject()
        If o.ContainsKey("plan") Then a.Plan = o("plan").GetValue(Of String)() : a.ComponentsJson = Nothing
        If o.ContainsKey("expires_at") Then a.ExpiresAt = o("expires_at")?.DeepClone()
        If o.ContainsKey("components") Then a.ComponentsJson = o("components").DeepClone().AsObject()
        Return (200, PlanJson(a), $"plan of account {a.Id} set to {a.Plan}, expires {If(a.ExpiresAt?.ToJsonString(), "never")}")
    End Function

    ' ── Chat XP ledger ─────────────────────────────────────────────────────────

    Private Shared Function Balance(a As Account, channel As String) As Integer
        Dim xp As Integer
        Return If(a.Xp.TryGetValue(channel, xp), xp, 0)
    End Function

    ''' <summary>{"channelIds": [..], "amount": n, "battleId": ".."}: each battle is paid once.</summary>
    Private Shared Function Award(a As Account, text As String) As (Integer, String, String)
        Dim o = JsonNode.Parse(text).AsObject()
        Dim battleId = o("battleId").GetValue(Of String)()
        Dim amount = o("amount").GetValue(Of Integer)()
        Dim channels = o("channelIds").AsArray().Select(Function(c) c.GetValue(Of String)()).ToList()
        If Not a.AwardedBattles.Add(battleId) Then
            Return (200, Json(New JsonObject From {{"awarded", False}}), $"battle {battleId} already paid; nothing added")
        End If
        For Each c In channels
            a.Xp(c) = Balance(a, c) + amount
        Next
        Return (200, Json(New JsonObject From {{"awarded", True}}), $"{amount} XP to {String.Join(", ", channels)} for battle {battleId}")
    End Function

    ''' <summary>{"amount": n}: refused with 409 and the balance when the balance is short.</summary>
    Private Shared Function Spend(a As Account, channel As String, text As String) As (Integer, String, String)
        Dim amount = JsonNode.Parse(text)("amount").GetValue(Of Integer)()
        Dim have = Balance(a, channel)
        If amount <= 0 OrElse have < amount Then
            Return (409, Json(New JsonObject From {{"error", "not enough XP"}, {"xp", have}}), $"{channel} cannot spend {amount} XP (has {have})")
        End If
        a.Xp(channel) = have - amount
        Return (200, Json(New JsonObject From {{"xp", have - amount}}), $"{channel} spent {amount} XP, {have - amount} left")
    End Function

    ' ── Stats server ───────────────────────────────────────────────────────────

    ''' <summary>{"battleData": {..}}: kept in arrival order and acknowledged with its number.</summary>
    Private Function KeepBattleData(text As String) As (Integer, String, String)
        Dim data = JsonNode.Parse(text)?("battleData")
        If data Is Nothing Then Return (400, Json(New JsonObject From {{"error", "battleData missing"}}), "refused: no battleData")
        _state.BattleData.Add(data.DeepClone())
        Return (200, Json(New JsonObject From {{"status", "ok"}, {"id", _state.BattleData.Count}}), $"battle data #{_state.BattleData.Count} kept: {data.ToJsonString()}")
    End Function

    Private Shared Function Json(node As JsonNode) As String
        Return node.ToJsonString()
    End Function

End Class

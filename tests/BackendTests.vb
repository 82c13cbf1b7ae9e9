Imports System.Net.Http
Imports System.Reflection
Imports Newtonsoft.Json.Linq
Imports WotStreamPlus.Services

''' <summary>The backend, sign-in and stats stand-in for a test class, with stubs/browser behind
''' xdg-open, and the calls a test makes to it in place of the browser or the billing side.</summary>
Public NotInheritable Class BackendFixture
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly _standIn As StandInProcess
    ''' <summary>
    ''' Shared by every fixture and call; the requests set their own headers, so nothing is stored
    ''' on the client itself.
    ''' </summary>
    Private Shared ReadOnly Http As New HttpClient()

    Public Sub New()
        Dim port = StandInProcess.FreePort()
        Url = "http://127.0.0.1:" & port
        _standIn = New StandInProcess("--backend-port", port.ToString())
        ' The stubs folder is found four directories above the test build output. The variable is
        ' set for the whole test process, so every later sign-in in any test opens this browser
        ' stub.
        Environment.SetEnvironmentVariable("BROWSER", Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "stubs", "browser")))
    End Sub

    ''' <summary>Signs the EU account in as the program and the browser do; returns the fresh token.</summary>
    Public Function SignIn() As String
        ' The order matters: login returns loginUrl and state, visiting loginUrl plays the
        ' browser's part, and only after that is the result for the same state fetched, giving the
        ' token.
        Dim login = JObject.Parse(GetString($"{Url}/auth/wot/login?realm=eu"))
        GetString(CStr(login("loginUrl")))
        Return CStr(JObject.Parse(GetString($"{Url}/auth/wot/result?state={login("state")}"))("token"))
    End Function

    ''' <summary>The billing side's own call, setting the plan or the expiry of the token's account.</summary>
    Public Sub SetPlan(token As String, plan As JObject)
        Dim req As New HttpRequestMessage(HttpMethod.Put, Url & "/subscription") With {.Content = New StringContent(plan.ToString())}
        req.Headers.Authorization = New Headers.AuthenticationHeaderValue("Bearer", token)
        ' Task.Run starts the request on the thread pool, so blocking on Result does not depend on
        ' the calling thread's synchronization context; EnsureSuccessStatusCode turns any refused
        ' plan change into an exception in the test.
        Task.Run(Function() Http.SendAsync(req)).Result.EnsureSuccessStatusCode()
    End Sub

    Public Function GetString(address As String) As String
        Return Task.Run(Function() Http.GetStringAsync(address)).Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _standIn.Dispose()
    End Sub
End Class

''' <summary>Sign-in, subscription, chat XP and battle upload through the program's own classes,
''' against the stand-in.</summary>
<Collection("UI")>
Public Class BackendTests
    Implements IClassFixture(Of BackendFixture)

    Private ReadOnly _backend As BackendFixture

    Public Sub New(backend As BackendFixture)
        _backend = backend
    End Sub

    ''' <summary>Settings from defaults, pointed at the stand-in, whose account is back on the unpaid
    ''' plan; signed in with a fresh token when asked.</summary>
    Private Function Reset(Optional signedIn As Boolean = False) As String
        ' Settings go back to their defaults before ServerBaseUrl is set, so the fixture's URL is
        ' the only value left over.
        ResetSettings()
        My.Settings.ServerBaseUrl = _backend.Url
        Dim token = _backend.SignIn()
        ' The account goes back to "free" with no expiry; a plan set by an earlier test, such as
        ' "pro" or a close expiry, would otherwise carry over.
        _backend.SetPlan(token, New JObject From {{"plan", "free"}, {"expires_at", Nothing}})
        If Not signedIn Then Return Nothing
        ' 500000001 is the account id that UnknownTokenClearsTheSessionAndAsksForSignIn later
        ' expects to be kept.
        My.Settings.WotAccountId = 500000001
        My.Settings.ServerAuthToken = token
        WotService.Configure(token)
        Return token
    End Function

    Private Shared Function TabTexts(main As Form) As String()
        ' Returns the captions of tabMain's pages in order, so a test can compare the whole list
        ' of tabs at once.
        Return Find(Of TabControl)(main, "tabMain").TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray()
    End Function

    ''' <summary>Clicks Login and waits until the sign-in form has closed or enabled Login again.</summary>
    Private Shared Sub ClickLogin(login As LoginForm)
        Find(Of Button)(login, "btnLogin").PerformClick()
        ' Each outcome ends the wait: a disposed form is the success path, and a Login button that
        ' is enabled again is the failure path.
        Assert.True(PumpUntil(Function() login.IsDisposed OrElse Find(Of Button)(login, "btnLogin").Enabled, 20000))
    End Sub

    <Fact>
    Public Sub SignInSavesTheAccount()
        RunSta(Sub()
                   Reset()
                   Using login As New LoginForm()
                       login.Show()
                       ' The realm chosen here decides the account that is asserted below
                       ' (nickname StandIn_NA, realm NA).
                       Find(Of ComboBox)(login, "cmbRealm").SelectedItem = "NA"
                       ClickLogin(login)
                       Assert.Equal(DialogResult.OK, login.DialogResult)
                   End Using
                   Assert.True(My.Settings.WotAccountId > 0)
                   Assert.Equal("StandIn_NA", My.Settings.WotNickname)
                   Assert.Equal("NA", My.Settings.WotRealm)
                   ' The saved token is the one the backend issued: the plan can be fetched with it.
                   Dim plan = WotService.RefreshSubscriptionAsync()
                   Assert.True(PumpUntil(Function() plan.IsCompleted))
                   Assert.Equal("free", plan.Result.Plan)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExpiredSignInSavesNothing()
        Dim port = StandInProcess.FreePort()
        ' On this server a sign-in expires before the browser comes back.
        Using New StandInProcess("--backend-port", port.ToString(), "--login-ttl", "0")
            RunSta(Sub()
                       ResetSettings()
                       My.Settings.ServerBaseUrl = "http://127.0.0.1:" & port
                       Using login As New LoginForm()
                           login.Show()
                           ClickLogin(login)
                           ' On failure the dialog stays open with its status message, and
                           ' ServerAuthToken stays "" as ResetSettings left it.
                           Assert.False(login.IsDisposed)
                           Assert.Equal("Login was cancelled or timed out. Try again.", Find(Of Label)(login, "lblStatus").Text)
                       End Using
                       Assert.Equal("", My.Settings.ServerAuthToken)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub PlanDecidesTheFeatureTabs()
        RunSta(Sub()
                   Dim token = Reset(signedIn:=True)
                   Using main As New MainForm()
                       ' On the free plan only Settings and About are shown.
                       Assert.True(PumpUntil(Function() TabTexts(main).Length = 2))
                       Assert.Equal({"Settings", "About"}, TabTexts(main))
                   End Using
                   ' The plan changes to "pro" without an expires_at, and a new MainForm is built;
                   ' the wait on CachedPlan makes sure the tabs are compared only after the pro
                   ' plan has been fetched.
                   _backend.SetPlan(token, New JObject From {{"plan", "pro"}})
                   Using main As New MainForm()
                       Assert.True(PumpUntil(Function() WotService.CachedPlan?.Plan = "pro"))
                       Assert.Equal({"Statistics", "Onslaught", "Ladder", "Versus", "YouTube", "Settings", "About"}, TabTexts(main))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub UnknownTokenClearsTheSessionAndAsksForSignIn()
        RunSta(Sub()
                   Reset()
                   My.Settings.WotAccountId = 500000001
                   My.Settings.ServerAuthToken = "never-issued"
                   ' Main windows of earlier tests are still subscribed to this shared event.
                   GetType(WotService).GetField("TokenExpiredEvent", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
                   Dim tokenWhenAsked As String = Nothing
                   Dim configuredWhenAsked As Boolean
                   Using answer As New Windows.Forms.Timer With {.Interval = 100}
                       ' The timer plays the user. The first time a LoginForm is visible, it
                       ' records the saved token and WotService's state and then clicks Login.
                       ' tokenWhenAsked stays Nothing only until that first time, because the
                       ' recorded token is "", not Nothing, so Login is clicked only once.
                       AddHandler answer.Tick, Sub()
                                                   Dim login = Application.OpenForms.OfType(Of LoginForm).FirstOrDefault(Function(f) f.Visible)
                                                   If login Is Nothing Then Return
                                                   If tokenWhenAsked Is Nothing Then
                                                       tokenWhenAsked = My.Settings.ServerAuthToken
                                                       configuredWhenAsked = WotService.IsConfigured
                                                       Find(Of Button)(login, "btnLogin").PerformClick()
                                                   ElseIf Find(Of Button)(login, "btnLogin").Enabled Then
                                                       ' The sign-in failed; closing the dialog lets the test end.
                                                       login.Close()
                                                   End If
                                               End Sub
                       answer.Start()
                       Using main As New MainForm()
                           ' Signing in again brings the plan's tabs.
                           Assert.True(PumpUntil(Function() TabTexts(main).Length = 2, 20000))
                       End Using
                   End Using
                   ' Before asking, the program had already cleared the saved token and
                   ' unconfigured WotService. Afterwards a new token is saved, and the account id
                   ' set at the start is kept.
                   Assert.Equal("", tokenWhenAsked)
                   Assert.False(configuredWhenAsked)
                   Assert.NotEqual("never-issued", My.Settings.ServerAuthToken)
                   Assert.Equal(500000001L, My.Settings.WotAccountId)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExpiryCheckRemindsWarnsAndStartsTheGrace()
        RunSta(Sub()
                   Dim token = Reset(signedIn:=True)
                   ' The window stays hidden, so warnings come as tray balloons, not as message boxes.
                   Using main As New MainForm()
                       ' The test waits for the main window to create its expiry timer before
                       ' changing that timer.
                       Assert.True(PumpUntil(Function() Find(Of Windows.Forms.Timer)(main, "_expiryCheckTimer") IsNot Nothing))
                       ' The check runs from the program's own timer, only sooner.
                       Dim timer = Find(Of Windows.Forms.Timer)(main, "_expiryCheckTimer")
                       timer.Interval = 100
                       ' Each call moves the account's expiry to now plus the given hours; a
                       ' negative value puts it in the past.
                       Dim expiresIn = Sub(hours As Double) _backend.SetPlan(token, New JObject From {{"expires_at", DateTimeOffset.UtcNow.AddHours(hours).ToString("o")}})
                       ' DateTimeOffset.MinValue means "not yet set" for both the last
                       ' notification time and the grace start.
                       Dim reminded = Function() Find(Of DateTimeOffset)(main, "_lastExpiryNotificationAt") <> DateTimeOffset.MinValue
                       Dim graceStarted = Function() Find(Of DateTimeOffset)(main, "_graceStartedAt") <> DateTimeOffset.MinValue
                       Try
                           ' Five hours ahead: a reminder is given, shown in the tray icon, but
                           ' not the one-hour warning.
                           expiresIn(5)
                           Assert.True(PumpUntil(reminded))
                           Assert.True(Find(Of NotifyIcon)(main, "notify").Visible)
                           Assert.False(Find(Of Boolean)(main, "_oneHourWarningSent"))

                           ' Half an hour ahead: the one-hour warning is sent, and the grace
                           ' period has not started yet.
                           expiresIn(0.5)
                           Assert.True(PumpUntil(Function() Find(Of Boolean)(main, "_oneHourWarningSent")))
                           Assert.False(graceStarted())

                           ' Twelve minutes in the past: the grace period starts.
                           expiresIn(-0.2)
                           Assert.True(PumpUntil(graceStarted))

                           ' A renewal of more than a day re-arms every warning.
                           expiresIn(48)
                           Assert.True(PumpUntil(Function() Not graceStarted()))
                           Assert.False(Find(Of Boolean)(main, "_oneHourWarningSent"))
                           Assert.False(reminded())
                       Finally
                           ' The timer is stopped in Finally so that its 100 ms interval does not
                           ' keep running after an assertion fails.
                           timer.Stop()
                       End Try
                   End Using
               End Sub)
    End Sub

    ''' <summary>A chat viewer's balance, read as the !xp command reads it.</summary>
    Private Shared Function Xp(channel As String) As Integer
        ' Task.Run with Result blocks the test until the balance is read, whatever the calling
        ' thread.
        Return Task.Run(Function() WotService.GetChatUserXpAsync(channel)).Result
    End Function

    <Fact>
    Public Sub ChattersOfABattleEarnXpOncePerBattle()
        Reset(signedIn:=True)
        Dim game = NewGameFolder()
        Dim ledger As New ChatXpLedger()
        ' The ledger is enabled for this test only; Finally disables it again even when an
        ' assertion fails.
        ledger.Enable()
        Try
            Using tracker As New BattleStatsTracker(New BattleStatsConfig With {.WotInstallPath = game})
                ' Several messages in one battle earn one award.
                ledger.RecordActivity("UCanna") : ledger.RecordActivity("UCanna") : ledger.RecordActivity("UCben")
                WriteBattle(game, 1, SoloBattle("Ensk", 1, Vehicle(1000, 0, 0, team:=1)))
                tracker.ProcessOnce()
                Assert.True(PumpUntil(Function() Xp("UCben") = 10))
                Assert.Equal(10, Xp("UCanna"))
                ' Only who chatted during the next battle earns for it.
                ledger.RecordActivity("UCben")
                WriteBattle(game, 2, SoloBattle("Mines", 1, Vehicle(1000, 0, 0, team:=1)))
                tracker.ProcessOnce()
                Assert.True(PumpUntil(Function() Xp("UCben") = 20))
                Assert.Equal(10, Xp("UCanna"))
            End Using
        Finally
            ledger.Disable()
        End Try
    End Sub

    <Fact>
    Public Sub SoundCommandSpendsXpOnlyWhenThereIsEnough()
        Reset(signedIn:=True)
        ' 60 XP before the command; a sound costs 50, which leaves the 10 that the reply and the
        ' later !xp report.
        Assert.True(Task.Run(Function() WotService.AwardChatXpAsync({"UCcara"}, 60, "battle-for-sound")).Result)
        Dim folder = NewGameFolder()
        ' New Byte(10) has eleven zero bytes, because Visual Basic gives the upper bound and not
        ' the length.
        File.WriteAllBytes(Path.Combine(folder, "boom.wav"), New Byte(10) {})
        Dim sounds As New SoundLibrary()
        sounds.LoadFolder(folder)
        Dim processor As New ChatCommandProcessor(sounds)
        Dim replies As New Concurrent.ConcurrentQueue(Of String)
        Dim played As New Concurrent.ConcurrentQueue(Of String)
        ' Both events are collected in ConcurrentQueue, so the handlers can be raised from any
        ' thread while the test reads the counts.
        AddHandler processor.ChatReplyRequested, AddressOf replies.Enqueue
        AddHandler processor.SoundRequested, AddressOf played.Enqueue

        processor.ProcessMessage("UCcara", "Cara", "!sound boom")
        Assert.True(PumpUntil(Function() replies.Count = 1))
        Assert.Equal("@Cara playing: boom (50 XP spent — 10 remaining)", replies.Last())
        Assert.Equal({Path.Combine(folder, "boom.wav")}, played)
        ' UCdan was never awarded any XP, so the reply shows 0 available, and no second sound is
        ' played, as Assert.Single checks at the end.
        processor.ProcessMessage("UCdan", "Dan", "!sound boom")
        Assert.True(PumpUntil(Function() replies.Count = 2))
        Assert.Equal("@Dan not enough XP (0 available, 50 needed)", replies.Last())
        processor.ProcessMessage("UCcara", "Cara", "!xp")
        Assert.True(PumpUntil(Function() replies.Count = 3))
        Assert.Equal("@Cara you have 10 XP", replies.Last())
        Assert.Single(played)
    End Sub

    <Fact>
    Public Sub UploaderSendsTheBattleAndReportsAFailure()
        Reset()
        Dim log As New List(Of String)
        ' The stats server takes the battle only with a token it issued.
        Dim uploader As New BattleStatsUploader(_backend.SignIn(), "battle.wotreplay", False, New List(Of String), False)
        AddHandler uploader.LogMessage, AddressOf log.Add
        uploader.UploadBattle(New BattleData With {.Map = "Himmelsdorf", .DamageDealt = 2345, .Kills = 3})
        Assert.Equal("Battle stats uploaded successfully", log.Last())
        Dim kept = JArray.Parse(_backend.GetString(_backend.Url & "/api/battle-data")).Last
        Assert.Equal("Himmelsdorf", CStr(kept("Map")))
        Assert.Equal(2345, CInt(kept("DamageDealt")))

        ' The test expects an upload to this address to throw, and the failure to be written to
        ' the log before the exception reaches the caller.
        My.Settings.ServerBaseUrl = "http://127.0.0.1:9"
        Assert.ThrowsAny(Of Exception)(Sub() uploader.UploadBattle(New BattleData()))
        Assert.StartsWith("Battle upload error", log.Last())
    End Sub
End Class

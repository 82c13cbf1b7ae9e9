Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports WotStreamPlus.Controls
Imports WotStreamPlus.Services

''' <summary>The YouTube tab as the main window joins it: restored from a token stored as the sign-in
''' stores it, against the YouTube Data API stand-in (with the backend and OBS stand-ins).</summary>
<Collection("UI")>
Public Class YouTubeTests
    Implements IClassFixture(Of BackendFixture)

    Private ReadOnly _backend As BackendFixture
    Private Shared ReadOnly Http As New HttpClient()
    Private _youTubeUrl As String

    Public Sub New(backend As BackendFixture)
        _backend = backend
    End Sub

    ''' <summary>Stand-in arguments for a broadcast on a free port, whose chat is polled every 200 ms;
    ''' the program is sent there, with a client id and a stored token.</summary>
    Private Function YouTubeArgs(ParamArray more As String()) As String()
        Dim port = StandInProcess.FreePort()
        _youTubeUrl = "http://127.0.0.1:" & port
        Environment.SetEnvironmentVariable("YOUTUBE_API_URL", _youTubeUrl & "/youtube/v3/")
        My.Settings.YouTubeClientId = "standin-client.apps.googleusercontent.com"
        YouTubeSignIn.StoreToken("test-token", TimeSpan.FromHours(1))
        Return {"--youtube-port", port.ToString(), "--youtube-poll-ms", "200"}.Concat(more).ToArray()
    End Function

    ''' <summary>The main window, shown, with the YouTube tab brought to the front (the tab loads).</summary>
    Private Shared Function OpenTab(main As MainForm) As YouTubeControl
        main.Show()
        Dim tabs = Find(Of TabControl)(main, "tabMain")
        Assert.True(PumpUntil(Function() tabs.TabPages.Contains(Find(Of TabPage)(main, "tabYouTube"))))
        tabs.SelectedTab = Find(Of TabPage)(main, "tabYouTube")
        Application.DoEvents()
        Return Find(Of YouTubeControl)(main, "youTubeControl")
    End Function

    Private Sub Control(route As String, Optional json As JObject = Nothing)
        Dim content As New StringContent(If(json?.ToString(), ""))
        Task.Run(Function() Http.PostAsync(_youTubeUrl & "/control/" & route, content)).Result.EnsureSuccessStatusCode()
    End Sub

    Private Sub Say(channel As String, name As String, text As String)
        Control("chat", New JObject From {{"channelId", channel}, {"displayName", name}, {"text", text}})
    End Sub

    ''' <summary>What the signed-in channel (the program) wrote in the chat.</summary>
    Private Function Replies() As String()
        Dim chat = JArray.Parse(Task.Run(Function() Http.GetStringAsync(_youTubeUrl & "/control/chat")).Result)
        Return chat.Where(Function(m) CStr(m("displayName")) = "StandIn Streamer").Select(Function(m) CStr(m("text"))).ToArray()
    End Function

    Private Shared Function Xp(channel As String) As Integer
        Return Task.Run(Function() WotService.GetChatUserXpAsync(channel)).Result
    End Function

    Private Shared Function Printed(standIn As StandInProcess, text As String) As Integer
        Return standIn.Lines.Where(Function(l) l.Contains(text)).Count()
    End Function

    Private Shared Sub Expect(standIn As StandInProcess, condition As Func(Of Boolean), Optional timeoutMs As Integer = 10000)
        Assert.True(PumpUntil(condition, timeoutMs), "the stand-ins printed:" & vbLf & String.Join(vbLf, standIn.Lines))
    End Sub

    ''' <summary>The live service's next poll, now rather than after its interval (10 s at least).</summary>
    Private Shared Sub PollLiveNow(tab As YouTubeControl)
        Find(Of Threading.Timer)(Find(Of YouTubeLiveService)(tab, "_live"), "_timer").Change(0, 10000)
    End Sub

    ''' <summary>Whether the chat service's polling loop has ended.</summary>
    Private Shared Function ChatPollingEnded(tab As YouTubeControl) As Boolean
        Return Find(Of Task)(Find(Of YouTubeChatService)(tab, "_chat"), "_pollingTask").IsCompleted
    End Function

    <Fact>
    Public Sub StoredTokenShowsTheStreamAndChatCommandsMoveXp()
        RunSta(Sub()
                   ResetSettings()
                   My.Settings.ServerBaseUrl = _backend.Url
                   Dim token = _backend.SignIn()
                   _backend.SetPlan(token, New JObject From {{"plan", "pro"}})
                   My.Settings.WotAccountId = 500000001
                   My.Settings.ServerAuthToken = token
                   Dim sounds = NewGameFolder()
                   File.WriteAllBytes(Path.Combine(sounds, "boom.wav"), New Byte(10) {})
                   My.Settings.SoundsFolderPath = sounds
                   My.Settings.ChatXpPerBattle = 60
                   Dim obsPort = StandInProcess.FreePort()
                   My.Settings.ObsHost = "127.0.0.1" : My.Settings.ObsPort = obsPort : My.Settings.ObsAutoConnect = True
                   Using standIns As New StandInProcess(YouTubeArgs("--youtube-likes", "1234", "--youtube-viewers", "56", "--obs-port", obsPort.ToString(), "--obs-media")),
                         main As New MainForm()
                       Dim tab = OpenTab(main)

                       ' The stored token is restored, the live video found, its counts shown and written.
                       Expect(standIns, Function() Find(Of Label)(tab, "lblViewers").Text = "56")
                       Assert.Equal("1,234", Find(Of Label)(tab, "lblLikes").Text)
                       Assert.Equal("wsLiveVideo1", Find(Of Label)(tab, "lblStreamTitle").Text)
                       Dim widget = File.ReadAllText(Path.Combine(AppPaths.WritableDir, "youtube-widget.html"))
                       Assert.Contains("<span class=""value"">1,234</span>", widget)
                       Assert.Contains("<span class=""value"">56</span>", widget)
                       Assert.Equal(1, Printed(standIns, "search?forMine=true&eventType=live&type=video"))

                       Say("UCanna", "Anna", "gg")
                       Say("UCben", "Ben", "hello")
                       Say("UCanna", "Anna", "!xp")
                       Expect(standIns, Function() Replies().Contains("@Anna you have 0 XP"))

                       ' Who chatted earns the battle's XP once, however many messages they sent.
                       AppEventBus.RaiseBattleCompleted("battle-1")
                       Assert.True(PumpUntil(Function() Xp("UCben") = 60))
                       Assert.Equal(60, Xp("UCanna"))
                       Assert.Equal(0, Xp("UCcara"))

                       ' A sound is paid for and played through OBS; without the XP it is refused.
                       Say("UCanna", "Anna", "!sound boom")
                       Say("UCcara", "Cara", "!sound boom")
                       Expect(standIns, Function() Replies().Contains("@Anna playing: boom (50 XP spent — 10 remaining)"))
                       Expect(standIns, Function() Replies().Contains("@Cara not enough XP (0 available, 50 needed)"))
                       Assert.Equal(10, Xp("UCanna"))
                       Expect(standIns, Function() Printed(standIns, "WotStream_Sounds RESTART (media action 1 on it), local_file " & Path.Combine(sounds, "boom.wav")) = 1)

                       ' The broadcast ends: the tab says so and chat polling stops.
                       Control("end")
                       PollLiveNow(tab)
                       Expect(standIns, Function() Find(Of Label)(tab, "lblStreamTitle").Text = WotStreamPlus.My.Resources.Strings.YouTube_NoStream)
                       Expect(standIns, Function() ChatPollingEnded(tab))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub QuotaExceededIsReportedAndPollingStops()
        RunSta(Sub()
                   ResetSettings()
                   Using standIns As New StandInProcess(YouTubeArgs()),
                         main As New MainForm()
                       Dim tab = OpenTab(main)
                       Expect(standIns, Function() Printed(standIns, "GET /youtube/v3/liveChat/messages") > 0 AndAlso Find(Of Label)(tab, "lblViewers").Text = "0")
                       Control("quota", New JObject From {{"exceeded", True}})
                       PollLiveNow(tab)
                       Expect(standIns, Function() Find(Of Label)(tab, "lblStatus").Text = WotStreamPlus.My.Resources.Strings.YouTube_QuotaExceeded)
                       ' Both the chat and the live polling end.
                       Expect(standIns, Function() ChatPollingEnded(tab))
                       Expect(standIns, Function() Find(Of Threading.Timer)(Find(Of YouTubeLiveService)(tab, "_live"), "_timer") Is Nothing)
                   End Using
               End Sub)
    End Sub
End Class

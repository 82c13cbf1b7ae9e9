Imports WotStreamPlus.Controls
Imports WotStreamPlus.Services

''' <summary>The OBS output of the main window's tabs, against the OBS stand-in (stubs/StandIns).</summary>
<Collection("UI")>
Public Class ObsTests

    ''' <summary>The main window as the program opens it, with Settings pointing OBS at the stand-in.</summary>
    Private Shared Function OpenMain(port As Integer, Optional game As String = Nothing) As MainForm
        ' The settings are written before MainForm is constructed, so the window starts from this
        ' host, port and game folder. Tests that pass 9 connect later through ConnectFromSettings
        ' with a real port.
        My.Settings.ObsHost = "127.0.0.1"
        My.Settings.ObsPort = port
        ' With no folder given, a fresh empty one is made, so each window reads its own battles
        ' only.
        My.Settings.WotInstallPath = If(game, NewGameFolder())
        Dim main As New MainForm()
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>Brings a tab to the front (its controls load and can be clicked) and returns its control.</summary>
    Private Shared Function ShowTab(Of T As Control)(main As MainForm, page As String, control As String) As T
        ' DoEvents after selecting lets the tab's load handling run before its controls are looked
        ' up and clicked.
        Find(Of TabControl)(main, "tabMain").SelectedTab = Find(Of TabPage)(main, page)
        Application.DoEvents()
        Return Find(Of T)(main, control)
    End Function

    ''' <summary>Saves the OBS port and password on the Settings tab, presses Connect and returns the status once it changes.</summary>
    Private Shared Function ConnectFromSettings(main As MainForm, port As Integer, password As String) As String
        Dim settings = ShowTab(Of SettingsControl)(main, "tabSettings", "settingsControl")
        Find(Of TextBox)(settings, "txtObsHost").Text = "127.0.0.1"
        Find(Of NumericUpDown)(settings, "numObsPort").Value = port
        Find(Of TextBox)(settings, "txtObsPassword").Text = password
        ' Save comes before Connect so the connect uses the values just typed. The handler is
        ' attached only after Save, so messages raised while saving are not recorded.
        Find(Of Button)(settings, "btnSave").PerformClick()
        Dim raised As New List(Of String)
        Dim record = Sub(message As String) raised.Add(message)
        ' Messages are collected from StatusChanged as they are raised, because the label alone
        ' cannot tell the result apart from what follows it.
        AddHandler Find(Of ObsService)(main, "_obs").StatusChanged, record
        Find(Of Button)(settings, "btnObsConnect").PerformClick()
        Dim status = Find(Of Label)(settings, "lblObsStatus")
        ' The wait ends once a Connected or Error: message has been raised and the label shows one
        ' of the recorded messages, so the label has caught up with this connect. On a timeout,
        ' the label's text is the failure message.
        Try
            ' The window turns on the service's debug lines, which come to the same status line after the result.
            Assert.True(PumpUntil(Function() raised.Any(Function(m) m = "Connected" OrElse m.StartsWith("Error:")) AndAlso
                                             raised.Contains(status.Text)), status.Text)
            ' The first result is returned, so a later debug line is never taken for the outcome;
            ' a wrong password returns the text starting with Error:.
            Return raised.First(Function(m) m = "Connected" OrElse m.StartsWith("Error:"))
        Finally
            ' The handler is removed in Finally, even when the wait fails, so repeated calls on
            ' one window do not stack handlers on the same service.
            RemoveHandler Find(Of ObsService)(main, "_obs").StatusChanged, record
        End Try
    End Function

    Private Shared Function Printed(obs As StandInProcess, text As String) As Integer
        ' Lines that contain the text are counted, not occurrences, so a line mentioning it twice
        ' counts once.
        Return obs.Lines.Where(Function(l) l.Contains(text)).Count()
    End Function

    ''' <summary>Waits for the condition; on failure, shows what the stand-in printed.</summary>
    Private Shared Sub Expect(standIn As StandInProcess, condition As Func(Of Boolean), Optional what As String = "", Optional timeoutMs As Integer = 10000)
        ' The failure message appends every line the process printed, which shows which OBS
        ' requests actually arrived.
        Assert.True(PumpUntil(condition, timeoutMs), what & " - the stand-in printed:" & vbLf & String.Join(vbLf, standIn.Lines))
    End Sub

    ''' <summary>Runs an async call on the test's UI thread, pumping messages until it ends.</summary>
    Private Shared Sub Wait(task As Task)
        ' PumpUntil keeps pumping messages instead of blocking, so work the task posts back to
        ' this thread can run and the task can complete.
        Assert.True(PumpUntil(Function() task.IsCompleted))
    End Sub

    <Fact>
    Public Sub ConnectFromSettingsWithAndWithoutAPassword()
        RunSta(Sub()
                   ResetSettings()
                   ' The two processes listen on separate free ports; only the second requires a
                   ' password.
                   Dim openPort = StandInProcess.FreePort()
                   Dim lockedPort = StandInProcess.FreePort()
                   Using open As New StandInProcess("--obs-port", openPort.ToString()),
                         locked As New StandInProcess("--obs-port", lockedPort.ToString(), "--obs-password", "secret"),
                         main = OpenMain(9)
                       Dim obs = Find(Of ObsService)(main, "_obs")

                       ' The open port connects with an empty password, and the service reports
                       ' IsConnected.
                       Assert.Equal("Connected", ConnectFromSettings(main, openPort, ""))
                       Assert.True(obs.IsConnected)

                       ' A wrong password gives an Error status and leaves the service
                       ' disconnected, and the locked process logs exactly one failed
                       ' authentication.
                       Assert.StartsWith("Error", ConnectFromSettings(main, lockedPort, "wrong"))
                       Assert.False(obs.IsConnected)
                       Assert.Equal(1, Printed(locked, "authentication failed"))

                       ' The same service then reconnects to that port with the right password.
                       ' Exactly one correct authentication is logged, so the failed try did not
                       ' count as one.
                       Assert.Equal("Connected", ConnectFromSettings(main, lockedPort, "secret"))
                       Assert.True(obs.IsConnected)
                       Assert.Equal(1, Printed(locked, "authentication correct"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AutoConnectStatusSetAtStartStaysWhenSettingsLoads()
        RunSta(Sub()
                   ResetSettings()
                   ' Auto-connect is turned on before OpenMain, so the connection starts with the
                   ' window, before the Settings tab has ever been shown.
                   My.Settings.ObsAutoConnect = True
                   Dim port = StandInProcess.FreePort()
                   Using obs As New StandInProcess("--obs-port", port.ToString()), main = OpenMain(port)
                       Expect(obs, Function() Find(Of ObsService)(main, "_obs").IsConnected, "auto-connect")
                       ' The Settings control loads only now, after the start set its status.
                       Dim settings = ShowTab(Of SettingsControl)(main, "tabSettings", "settingsControl")
                       ' Showing Settings later must keep the Connected status set at start rather
                       ' than reset the label.
                       Assert.Equal("Connected", Find(Of Label)(settings, "lblObsStatus").Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub StatisticsTabCreatesTheTextSourcesAndSetsThemAsBattlesArrive()
        RunSta(Sub()
                   ResetSettings()
                   Dim port = StandInProcess.FreePort()
                   Dim game = NewGameFolder()
                   Using standIn As New StandInProcess("--obs-port", port.ToString()), main = OpenMain(port, game)
                       Dim tab = ShowTab(Of StatisticsTrackerControl)(main, "tabStatistics", "statisticsControl")
                       ' Start on the Statistics tab connects to OBS by itself, as the IsConnected
                       ' wait shows; Connect on Settings is never pressed here.
                       Find(Of Button)(tab, "btnStart").PerformClick()
                       Dim obs = Find(Of ObsService)(main, "_obs")
                       Expect(standIn, Function() obs.IsConnected)

                       WriteBattle(game, 1, SoloBattle("Lakeville", 1, Vehicle(2345, 0, 3, team:=1)))
                       ' ProcessOnce is called directly, so the test decides when the battle file
                       ' is read.
                       Find(Of BattleStatsTracker)(tab, "_tracker").ProcessOnce()
                       Expect(standIn, Function() Printed(standIn, "WotStats_TotalDamage settings now {""text"":""2345""}") = 1)
                       ' One battle gives twelve settings updates, one per source. Each source was
                       ' first created in the scene with text 0, and each name in
                       ' ObsStatsDto.SourceNames is created exactly once.
                       Expect(standIn, Function() Printed(standIn, "settings now") = 12)
                       Assert.Equal(12, Printed(standIn, "(text_gdiplus_v2) in Scene, settings {""text"":""0""}"))
                       For Each name In ObsStatsDto.SourceNames.Values
                           Assert.Equal(1, Printed(standIn, "created " & name & " "))
                       Next
                       ' The battle count reads 1 after the first battle.
                       Assert.Equal(1, Printed(standIn, "WotStats_BattleCount settings now {""text"":""1""}"))

                       ' The next battle only sets the texts again.
                       WriteBattle(game, 2, SoloBattle("Mines", 2, Vehicle(1000, 0, 0, team:=1)))
                       Find(Of BattleStatsTracker)(tab, "_tracker").ProcessOnce()
                       ' The second battle adds 1000 to the total, so 2345 + 1000 = 3345. The
                       ' creation count stays 12, so existing sources are only set again.
                       Expect(standIn, Function() Printed(standIn, "WotStats_TotalDamage settings now {""text"":""3345""}") = 1)
                       Assert.Equal(12, Printed(standIn, "created "))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub StatisticsGridModeFillsTheSquadSources()
        RunSta(Sub()
                   ResetSettings()
                   ' Squad mode, the grid view and two members separated by a line feed are set
                   ' before the window opens, so the tab starts with them.
                   My.Settings.StatsSquadMode = True
                   My.Settings.StatsShowAsGrid = True
                   My.Settings.StatsSquadMembers = "Alpha" & vbLf & "Bravo"
                   Dim port = StandInProcess.FreePort()
                   Dim game = NewGameFolder()
                   Using standIn As New StandInProcess("--obs-port", port.ToString()), main = OpenMain(port, game)
                       Dim tab = ShowTab(Of StatisticsTrackerControl)(main, "tabStatistics", "statisticsControl")
                       Find(Of Button)(tab, "btnStart").PerformClick()
                       Dim obs = Find(Of ObsService)(main, "_obs")
                       Expect(standIn, Function() obs.IsConnected)

                       WriteBattle(game, 1, SquadBattle("Ensk", 1,
                           ("Alpha", "11", Vehicle(2000, 100, 1, team:=1)),
                           ("Bravo", "12", Vehicle(1000, 0, 2, team:=1))))
                       ' Alpha's 2000 and Bravo's 1000 become a single text, one line per member,
                       ' written with \n in the JSON the process prints.
                       Find(Of BattleStatsTracker)(tab, "_tracker").ProcessOnce()
                       ' One line per member, in the order of the member list.
                       Expect(standIn, Function() Printed(standIn, "WotStats_TotalDamage_Squad settings now {""text"":""2000\n1000""}") = 1)
                       ' All twelve squad sources get settings and are each created once. The
                       ' total of 12 creations shows that no solo sources are made in grid mode.
                       Expect(standIn, Function() Printed(standIn, "_Squad settings now") = 12)
                       For Each name In ObsStatsDto.SquadSourceNames.Values
                           Assert.Equal(1, Printed(standIn, "created " & name & " "))
                       Next
                       Assert.Equal(12, Printed(standIn, "created "))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub TabsCreateTheirBrowserSourcesOnceAndSendTheirEvents()
        RunSta(Sub()
                   ResetSettings()
                   ' Ladder output is set to OBS before the window opens, so the Ladder tab's
                   ' Start ensures a browser source.
                   My.Settings.LadderOutputMode = CInt(TrackerOutputMode.Obs)
                   Dim port = StandInProcess.FreePort()
                   Dim game = NewGameFolder()
                   Using standIn As New StandInProcess("--obs-port", port.ToString()), main = OpenMain(port, game)
                       Dim obs = Find(Of ObsService)(main, "_obs")
                       ' Each tab is started, stopped and started again.
                       Dim startTwice = Sub(page As String, control As String, ensured As String, prepare As Action(Of Control))
                                            Dim tab = ShowTab(Of Control)(main, page, control)
                                            prepare(tab)
                                            For i = 1 To 2
                                                Dim lists = Printed(standIn, "GetInputList")
                                                Find(Of Button)(tab, "btnStart").PerformClick()
                                                Expect(standIn, Function() Find(Of Boolean)(obs, ensured) AndAlso Printed(standIn, "GetInputList") > lists, page)
                                                If i = 1 Then Find(Of Button)(tab, "btnStop").PerformClick()
                                            Next
                                        End Sub
                       ' Onslaught first: its start and stop close the shared connection.
                       startTwice("tabOnslaught", "onslaughtControl", "_onslaughtSourceEnsured", Sub(t)
                                                                                               End Sub)
                       ' The Ladder tab gets one stair before Start; Onslaught above needed
                       ' nothing.
                       startTwice("tabLadder", "ladderControl", "_ladderSourceEnsured",
                                  Sub(t) Find(Of Button)(t, "btnAddStair").PerformClick())
                       ' Versus switches to OBS output and gets one player per side, Alpha on A
                       ' and Bravo on B, which the battle below relies on.
                       startTwice("tabVersus", "versusControl", "_versusSourceEnsured",
                                  Sub(t)
                                      Find(Of RadioButton)(t, "rbOutputObs").Checked = True
                                      Find(Of ListBox)(t, "lstSideA").Items.Add("Alpha")
                                      Find(Of ListBox)(t, "lstSideB").Items.Add("Bravo")
                                  End Sub)
                       ' The YouTube tab ensures its source once signed in to YouTube; here through the same call.
                       Dim youTubeUrl = New Uri(Path.Combine(AppPaths.WritableDir, "youtube-widget.html")).AbsoluteUri
                       ' Two direct calls check the same once-only creation as the second start of
                       ' the other tabs.
                       Wait(obs.EnsureYouTubeSourceAsync(youTubeUrl))
                       Wait(obs.EnsureYouTubeSourceAsync(youTubeUrl))

                       ' Each browser source is created exactly once despite two starts or calls,
                       ' so a repeat only lists the inputs.
                       For Each source In {"WotStream_Onslaught", "WotStream_Ladder", "WotStream_Versus", "WotStream_YouTube"}
                           Assert.Equal(1, Printed(standIn, "created " & source & " (browser_source) in Scene"))
                       Next
                       ' The ladder source points at ladder-widget.html in WritableDir, given as a
                       ' file URI.
                       Assert.Equal(1, Printed(standIn, "created WotStream_Ladder (browser_source) in Scene, settings {""url"":""" &
                                                      New Uri(Path.Combine(AppPaths.WritableDir, "ladder-widget.html")).AbsoluteUri & """"))

                       ' A versus round as the game writes it reaches the browser source as an event.
                       WriteBattle(game, 1, SquadBattle("Ensk", 1,
                           ("Alpha", "11", Vehicle(2000, 0, 1, team:=1)),
                           ("Bravo", "12", Vehicle(1000, 0, 0, team:=2))))
                       ' The processor is reached through the versus control and run once. Alpha,
                       ' on side A and team 1, and Bravo, on side B and team 2, give an event with
                       ' side A winning 1 to 0 under the default labels.
                       Find(Of VersusProcessor)(Find(Of Control)(main, "versusControl"), "_processor").ProcessOnce()
                       Expect(standIn, Function() Printed(standIn, "emit_event obsCustomEvent: {""SideALabel"":""Side A"",""SideBLabel"":""Side B"",""SideAWins"":1,""SideBWins"":0") = 1)

                       ' The Onslaught tab sends each processed battle the same way (its battle reading needs the
                       ' rank table and the page template, so the update is built here as the tab builds it).
                       Dim rating As New OnslaughtRating With {.RankName = "Gold", .DivisionName = "II", .Points = 1520}
                       ' The history holds one battle on Ensk worth +30.
                       Dim history = {New OnslaughtHistoryItem With {.Map = "Ensk", .Delta = 30}}
                       ' The update shows the points as a string, the rank and division
                       ' lowercased, and the session change of 30 signed as +30.
                       Wait(obs.PushOnslaughtAsync(ObsOnslaughtDto.FromOnslaughtState(rating, history, 30, False)))
                       Expect(standIn, Function() Printed(standIn, "emit_event onslaught_update: {""Points"":""1520"",""Rank"":""gold"",""Division"":""ii"",""Session"":""+30""") = 1)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ChatSoundsPlayThroughTheMediaInputOnly()
        RunSta(Sub()
                   ResetSettings()
                   Dim plainPort = StandInProcess.FreePort()
                   Dim mediaPort = StandInProcess.FreePort()
                   Using withoutMedia As New StandInProcess("--obs-port", plainPort.ToString()),
                         withMedia As New StandInProcess("--obs-port", mediaPort.ToString(), "--obs-media"),
                         main = OpenMain(9)
                       ' Only the path of the sound is queued and compared; it lies in the temp
                       ' folder.
                       Dim sound = Path.Combine(Path.GetTempPath(), "horn.mp3")
                       Dim youTube = ShowTab(Of YouTubeControl)(main, "tabYouTube", "youTubeControl")
                       Dim status = Find(Of Label)(youTube, "lblStatus")

                       ' Without the media input made by hand in OBS, the sound is not played and the tab says so.
                       Assert.Equal("Connected", ConnectFromSettings(main, plainPort, ""))
                       ' The YouTube tab is shown again because ConnectFromSettings leaves
                       ' Settings in front.
                       youTube = ShowTab(Of YouTubeControl)(main, "tabYouTube", "youTubeControl")
                       ' Queuing straight into _soundQueue plays a sound with no chat message
                       ' involved.
                       Find(Of Queue(Of String))(youTube, "_soundQueue").Enqueue(sound)
                       ' With no media input in OBS, the tab shows the missing-sounds warning and
                       ' never sends SetInputSettings.
                       Expect(withoutMedia, Function() status.Text = WotStreamPlus.My.Resources.Strings.YouTube_SoundsMissingWarning, status.Text)
                       Assert.Equal(0, Printed(withoutMedia, "SetInputSettings"))

                       ' With it, the file is set on WotStream_Sounds and the media restarted (sounds are 5 s apart).
                       Assert.Equal("Connected", ConnectFromSettings(main, mediaPort, ""))
                       ' The same tab is brought back after switching to the OBS process that has
                       ' the media input.
                       youTube = ShowTab(Of YouTubeControl)(main, "tabYouTube", "youTubeControl")
                       Find(Of Queue(Of String))(youTube, "_soundQueue").Enqueue(sound)
                       ' The longer timeout leaves room for the gap between sounds before the
                       ' restart line appears.
                       Expect(withMedia, Function() Printed(withMedia, "WotStream_Sounds RESTART (media action 1 on it), local_file " & sound) = 1, timeoutMs:=15000)
                       ' The input is set to local-file mode with exactly the queued path, printed
                       ' once.
                       Assert.Equal(1, Printed(withMedia, "WotStream_Sounds settings now {""is_local_file"":true,""local_file"":""" & sound & """}"))
                   End Using
               End Sub)
    End Sub
End Class

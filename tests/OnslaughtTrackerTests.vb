Imports Newtonsoft.Json.Linq
Imports WotStreamPlus.Services

''' <summary>The Onslaught tracker over battle_stats files with the shipped rank config and widget templates, and its tab.</summary>
<Collection("UI")>
Public Class OnslaughtTrackerTests

    ''' <summary>An Onslaught battle as the game writes it: rating before the battle, its delta, rank id and division index.</summary>
    Private Shared Function OnslaughtBattle(map As String, rating As Integer, delta As Integer, rank As Integer, division As Integer,
                                            Optional qualification As Boolean = False) As JObject
        Return New JObject From {
            {"bonus_type", 43}, {"map_name", map}, {"vehicle_name", "T-34"},
            {"result", New JObject From {{"personal", New JObject From {{"avatar", New JObject From {
                {"comp7Rating", rating}, {"comp7RatingDelta", delta}, {"comp7Rank", New JArray(rank, division)},
                {"comp7QualActive", qualification}}}}}}}}
    End Function

    ''' <summary>The page the tracker wrote, read once its writer has let go of it.</summary>
    Private Shared Function ReadWidget(path As String) As String
        Dim text As String = Nothing
        Assert.True(PumpUntil(Function()
                                  Try
                                      text = File.ReadAllText(path)
                                      Return True
                                  Catch ex As IOException
                                      Return False
                                  End Try
                              End Function))
        Return text
    End Function

    <Fact>
    Public Sub TabStartsAndWritesTheWidgetFromABattle()
        RunSta(Sub()
                   ResetSettings()
                   My.Settings.OnslaughtOutputMode = CInt(WotStreamPlus.Controls.TrackerOutputMode.HtmlWidget)
                   Dim widget = Path.Combine(AppPaths.WritableDir, "onslaught-widget.html")
                   File.Delete(widget)
                   Dim game = NewGameFolder()
                   ' Stamped after the start, so the first poll reads it.
                   WriteBattle(game, 1, OnslaughtBattle("Himmelsdorf", 3100, 40, rank:=4, division:=1))
                   Using form As New Form(), tab As New WotStreamPlus.Controls.OnslaughtTrackerControl()
                       form.Controls.Add(tab)
                       form.Show()
                       ' Loading the tab writes the waiting page from the shipped template.
                       Assert.Contains(">qualification<", ReadWidget(widget))
                       tab.SetWotInstallPath(game)
                       Find(Of Button)(tab, "btnStart").PerformClick()
                       Dim status = Find(Of Label)(tab, "lblStatus")
                       Assert.True(PumpUntil(Function() status.Text.Contains(My.Resources.Strings.Tracker_UpdatedAt)),
                                   Find(Of TextBox)(tab, "txtLog").Text)
                       Dim html = ReadWidget(widget)
                       ' Rank 4, division index 1 is Gold II in config\comp7-ranks.json.
                       Assert.Contains(">gold-ii<", html)
                       Assert.Contains(">3140<", html)
                       Assert.Contains("class=""session boost"">+40<", html)
                       Assert.Contains("<td class=""map"">Himmelsdorf</td><td class=""positive"">+40</td>", html)
                       Find(Of Button)(tab, "btnStop").PerformClick()
                       ' The last rating becomes the next session's start points.
                       Assert.Equal(3140, My.Settings.StartPoints)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub StartPointsRanksBoostsAndHistoryFollowTheConfig()
        Dim game = NewGameFolder()
        Dim output = Path.Combine(game, "widget.html")
        Dim log As New List(Of String)
        Dim raised As New List(Of (Rating As OnslaughtRating, Boost As Integer, Qual As Boolean))
        Using tracker As New OnslaughtTracker(New TrackerConfig With {
                .WotInstallPath = game, .StartPoints = 1250, .Output = output, .MaxRetries = 2,
                .Template = Path.Combine(AppContext.BaseDirectory, "templates", "onslaught-template-obs.html")})
            AddHandler tracker.LogMessage, Sub(m) log.Add(m)
            AddHandler tracker.BattleProcessed, Sub(r, h, b, q) raised.Add((r, b, q))

            ' The start points alone pick the division by its points range: 1250 lies in Bronze II.
            tracker.PushInitialState()
            Dim html = File.ReadAllText(output)
            Assert.Contains(">bronze-ii<", html)
            Assert.Contains(">1250<", html)
            ' The OBS page also takes the live updates.
            Assert.Contains("'onslaught_update'", html)
            Assert.Equal(1, raised.Count)

            ' A name of date and time alone is read too.
            WriteBattle(game, 1, OnslaughtBattle("Mines", 1250, -30, rank:=2, division:=1), suffixed:=False)
            WriteBattle(game, 2, New JObject From {{"bonus_type", 1}, {"map_name", "Ensk"}})
            WriteBattle(game, 3, OnslaughtBattle("Ensk", 1220, 40, rank:=2, division:=1))
            WriteBattle(game, 4, OnslaughtBattle("Erlenberg", 10050, 60, rank:=6, division:=0))
            WriteBattle(game, 5, OnslaughtBattle("Westfield", 0, 0, rank:=0, division:=0, qualification:=True))

            tracker.ProcessOnce()
            html = File.ReadAllText(output)
            Assert.Contains("class=""session strive"">-30<", html)
            Assert.Contains("<td class=""map"">Mines</td><td class=""negative"">-30</td>", html)

            ' A battle of another mode changes nothing and is not read again.
            tracker.ProcessOnce()
            Assert.Contains("Skipping non-Onslaught battle", log)
            Assert.Equal(html, File.ReadAllText(output))

            ' The session gain counts from the start points; history rows come oldest first.
            tracker.ProcessOnce()
            html = File.ReadAllText(output)
            Assert.Contains(">1260<", html)
            Assert.Contains("class=""session boost"">+10<", html)
            Assert.Contains("<td class=""negative"">-30</td></tr><tr><td class=""map"">Ensk</td>", html)

            ' Legend carries no division, and past 9999 points the legend class is used.
            tracker.ProcessOnce()
            html = File.ReadAllText(output)
            Assert.Contains(">legend<", html)
            Assert.Contains("icons/legend.png", html)
            Assert.Contains("class=""session boost-legend"">+8860<", html)

            ' During qualification the page shows that state only.
            tracker.ProcessOnce()
            html = File.ReadAllText(output)
            Assert.Contains(">qualification<", html)
            Assert.DoesNotContain("<tr>", html)
            Assert.True(raised.Last().Qual)
            Assert.Equal({"Bronze", "Bronze", "Bronze", "Legend"}, raised.Take(4).Select(Function(r) r.Rating.RankName))
            Assert.Equal({0, -30, 10, 8860}, raised.Take(4).Select(Function(r) r.Boost))

            ' A battle that waits for its data and is then removed is given up, and the next one is read.
            Dim pending = WriteBattle(game, 6, New JObject From {{"bonus_type", 43}, {"map_name", "Ruinberg"}})
            WriteBattle(game, 7, OnslaughtBattle("Lakeville", 1000, 20, rank:=2, division:=1))
            tracker.ProcessOnce()
            File.Delete(pending)
            For i = 1 To 3
                tracker.ProcessOnce()
            Next
            Assert.Equal(1020, raised.Last().Rating.Points)
        End Using
    End Sub
End Class

Imports WotStreamPlus.Services

''' <summary>The statistics tracker over battle_stats files, solo and squad, and its tab.</summary>
<Collection("UI")>
Public Class StatisticsTrackerTests

    ''' <summary>The tracker as the tab builds it: bonuses from the tab, the folder from Settings.</summary>
    Private Shared Function NewTracker(gameDir As String, Optional squad As List(Of String) = Nothing) As BattleStatsTracker
        ' The 1000 victory bonus and 500 kill bonus are the numbers the expected points below are
        ' built from. Squad mode is on only when a member list is passed, and Nothing becomes an
        ' empty list.
        Return New BattleStatsTracker(New BattleStatsConfig With {
            .WotInstallPath = gameDir, .SquadMode = squad IsNot Nothing,
            .SquadMembers = If(squad, New List(Of String)), .VictoryBonus = 1000, .KillBonus = 500})
    End Function

    <Fact>
    Public Sub SoloBattlesGiveTotalsAveragesAndPoints()
        ' Each test gets its own folder, so no other test's battle files are read.
        Dim game = NewGameFolder()
        ' Names are stamped 1 and 2 minutes ahead, which gives distinct, ordered times; GetBattles
        ' lists Himmelsdorf first.
        WriteBattle(game, 1, SoloBattle("Himmelsdorf", 1, Vehicle(3000, 800, 2, team:=1, credits:=30000, repair:=12000)))
        ' A name of date and time alone is read too.
        WriteBattle(game, 2, SoloBattle("Prokhorovka", 2, Vehicle(1000, 400, 1, team:=1, credits:=10000, repair:=12500)), suffixed:=False)
        Using tracker = NewTracker(game)
            ' Called once for each battle file written.
            tracker.ProcessOnce()
            tracker.ProcessOnce()
            Dim s = tracker.GetCurrentStats()
            Assert.Equal(2, s.BattleCount)
            Assert.Equal(4000.0, s.TotalDamage)
            Assert.Equal(2000.0, s.AverageDamage)
            ' Assisted damage here is the radio value: (800 + 400) / 2 = 600.
            Assert.Equal(600.0, s.AverageAssistedDamage)
            ' (2 + 1) kills over 2 battles.
            Assert.Equal(1.5, s.AverageKills)
            ' Damage plus assisted damage per battle: (3000 + 800 + 1000 + 400) / 2 = 2600.
            Assert.Equal(2600.0, s.OverallAverageDamage)
            ' Only Himmelsdorf is won, because its winner team 1 is the vehicle's team;
            ' Prokhorovka's winner is team 2.
            Assert.Equal(1, s.Wins)
            ' 4000 damage + 3 kills * 500 + 1 win * 1000
            Assert.Equal(6500, s.Points)
            ' Costs never take a battle's net credits below zero.
            Assert.Equal(40000.0, s.TotalCredits)
            ' Himmelsdorf nets 30000 - 12000 = 18000, and Prokhorovka's 10000 - 12500 counts as 0,
            ' giving 18000.
            Assert.Equal(18000.0, s.TotalCreditsAfterShellCosts)
            Assert.Equal({"Himmelsdorf", "Prokhorovka"}, tracker.GetBattles().Select(Function(b) b.Map))

            ' Battle numbers start at 1 in list order, so this removes Himmelsdorf and, with it,
            ' the only win.
            tracker.RemoveBattle(1)
            Assert.Equal(1, tracker.GetCurrentStats().BattleCount)
            Assert.Equal(1000.0, tracker.GetCurrentStats().TotalDamage)
            Assert.Equal(0, tracker.GetCurrentStats().Wins)
            ' An out-of-range number removes nothing.
            tracker.RemoveBattle(5)
            Assert.Equal(1, tracker.GetBattles().Count)
        End Using
    End Sub

    <Fact>
    Public Sub SquadBattlesAddUpTheNamedMembersOnly()
        Dim game = NewGameFolder()
        ' Stranger is in the file but not among the members, so its 5000 damage and 5 kills must
        ' not count.
        WriteBattle(game, 1, SquadBattle("Ensk", 1,
            ("Alpha", "11", Vehicle(2000, 100, 1, team:=1)),
            ("Bravo", "12", Vehicle(1000, 0, 2, team:=1)),
            ("Stranger", "13", Vehicle(5000, 0, 5, team:=1))))
        WriteBattle(game, 2, SquadBattle("Mines", 2,
            ("Alpha", "11", Vehicle(4000, 300, 0, team:=1))))
        ' "alpha" still matches the realName "Alpha": members("11") below has two battles.
        Using tracker = NewTracker(game, New List(Of String) From {"alpha", "Bravo"})
            tracker.ProcessOnce()
            tracker.ProcessOnce()
            Dim s = tracker.GetCurrentStats()
            ' Ensk gives 2000 + 1000 and Mines gives 4000, which is 7000; Stranger's 5000 is left
            ' out.
            Assert.Equal(7000.0, s.TotalDamage)
            ' Ensk is won (winner 1, team 1) and Mines is lost (winner 2).
            Assert.Equal(1, s.Wins)
            ' Member stats are keyed by account id, not by name.
            Dim members = tracker.GetSquadMemberStats()
            Assert.Equal(2, members.Count)
            ' Each member's averages count only the battles that member played.
            Assert.Equal(2, members("11").BattleCount)
            ' Alpha's (2000 + 4000) / 2.
            Assert.Equal(3000.0, members("11").AverageDamage)
            Assert.Equal(1, members("12").BattleCount)
            Assert.Equal(1000.0, members("12").AverageDamage)
            ' Member points: damage + kills * kill bonus + one point a win.
            Assert.Equal(1000 + 2 * 500 + 1, members("12").Points)

            ' The personal section's credits replace all of that member's vehicle entries' credits.
            Dim third = SquadBattle("Lakeville", 1, ("Alpha", "11", Vehicle(100, 0, 0, team:=1, credits:=10000)),
                                    ("Bravo", "12", Vehicle(100, 0, 0, team:=1, credits:=3000)))
            ' A second veh1 entry for account 11 raises Alpha's vehicle-entry credits to 10000 +
            ' 5000.
            CType(third("result")("vehicles")("veh1"), Newtonsoft.Json.Linq.JArray).Add(Vehicle(100, 0, 0, team:=1, credits:=5000, accountDbid:="11"))
            ' The personal entry is matched to Alpha by its accountDBID 11, not by its key.
            third("result")("personal") = New Newtonsoft.Json.Linq.JObject From {{"5001", Vehicle(0, 0, 0, team:=1, credits:=20000, accountDbid:="11")}}
            WriteBattle(game, 3, third)
            tracker.ProcessOnce()
            ' Alpha's 15000 becomes the personal 20000, and Bravo keeps its 3000.
            Assert.Equal(20000.0 + 3000.0, tracker.GetCurrentStats().TotalCredits)
        End Using
    End Sub

    <Fact>
    Public Sub IncompleteFileIsRetriedThenSkipped()
        Dim game = NewGameFolder()
        ' The JSON has no result section, so it cannot be read as a battle yet.
        Dim path = WriteBattle(game, 1, New Newtonsoft.Json.Linq.JObject From {{"map_name", "Ruinberg"}})
        Using tracker = New BattleStatsTracker(New BattleStatsConfig With {.WotInstallPath = game, .MaxRetries = 2})
            ' Three calls run past the two retries allowed, so the file is given up while still
            ' incomplete.
            tracker.ProcessOnce()
            tracker.ProcessOnce()
            tracker.ProcessOnce()
            ' Once given up, the file is not read again even when it is complete.
            File.WriteAllText(path, SoloBattle("Ruinberg", 1, Vehicle(500, 0, 0, team:=1)).ToString())
            tracker.ProcessOnce()
            Assert.Equal(0, tracker.GetCurrentStats().BattleCount)

            ' A pending file that is removed is given up the same way, and the next battle is read.
            Dim pending = WriteBattle(game, 2, New Newtonsoft.Json.Linq.JObject From {{"map_name", "Mines"}})
            WriteBattle(game, 3, SoloBattle("Lakeville", 1, Vehicle(700, 0, 0, team:=1)))
            ' This call meets the pending file while it exists. The three calls after its deletion
            ' must both give it up and reach Lakeville.
            tracker.ProcessOnce()
            File.Delete(pending)
            For i = 1 To 3
                tracker.ProcessOnce()
            Next
            ' Mines never appears, and Lakeville is read once.
            Assert.Equal({"Lakeville"}, tracker.GetBattles().Select(Function(b) b.Map))
        End Using
    End Sub

    <Fact>
    Public Sub TabStartsWritesTheWidgetAndDeletesABattle()
        RunSta(Sub()
                   ResetSettings()
                   ' In HtmlWidget mode the tab writes wot_stats_widget.html, which the test reads
                   ' below.
                   My.Settings.StatsOutputMode = CInt(WotStreamPlus.Controls.TrackerOutputMode.HtmlWidget)
                   Dim game = NewGameFolder()
                   ' A battle stamped after the start is read at the tracker's first poll.
                   WriteBattle(game, 1, SoloBattle("Lakeville", 1, Vehicle(2345, 0, 3, team:=1)))
                   ' ResetSettings empties WritableDir, so an older widget file cannot satisfy the
                   ' checks.
                   Dim widget = Path.Combine(WotStreamPlus.Services.AppPaths.WritableDir, "wot_stats_widget.html")
                   Using form As New Form(), tab As New WotStreamPlus.Controls.StatisticsTrackerControl()
                       form.Controls.Add(tab)
                       form.Show()
                       ' The game folder is set before Start, because the tracker reads from it.
                       tab.SetWotInstallPath(game)
                       Find(Of Button)(tab, "btnStart").PerformClick()
                       Dim log = Find(Of ListView)(tab, "lvBattleLog")
                       ' The log is updated through the message loop, so it is pumped instead of
                       ' waited on.
                       Assert.True(PumpUntil(Function() log.Items.Count = 1))
                       ' Sub-item 2 is the map column.
                       Assert.Equal("Lakeville", log.Items(0).SubItems(2).Text)
                       ' The damage is matched as an element's whole text.
                       Assert.Contains(">2345<", File.ReadAllText(widget))
                       Assert.True(tab.IsTrackerRunning)

                       ' The first battle, and the only one in the log.
                       Find(Of NumericUpDown)(tab, "numDeleteBattle").Value = 1
                       Find(Of Button)(tab, "btnDeleteBattle").PerformClick()
                       Assert.True(PumpUntil(Function() log.Items.Count = 0))
                       ' Deleting the battle rewrites the widget without its damage.
                       Assert.DoesNotContain(">2345<", File.ReadAllText(widget))

                       Find(Of Button)(tab, "btnStop").PerformClick()
                       Assert.False(tab.IsTrackerRunning)
                   End Using
               End Sub)
    End Sub
End Class

Imports WotStreamPlus.Controls
Imports WotStreamPlus.Services

''' <summary>The ladder tab and the stair rules of StairsProcessor over battle_stats files.</summary>
<Collection("UI")>
Public Class LadderTests

    <Fact>
    Public Sub TabClimbsFromASquadBattleWritesTheWidgetAndKeepsItsSetup()
        RunSta(Sub()
                   ResetSettings()
                   Dim game = NewGameFolder()
                   ' Stranger is on the same team as Alpha and Bravo but has far more damage and
                   ' kills. The expected 1200 damage and 2 kills are Alpha's 800 plus Bravo's 400
                   ' and their 1 + 1 kills, so Stranger's 5000 and 4 would change the log row if
                   ' they counted.
                   WriteBattle(game, 1, SquadBattle("Ensk", 1,
                       ("Alpha", "11", Vehicle(800, 0, 1, team:=1)),
                       ("Bravo", "12", Vehicle(400, 0, 1, team:=1)),
                       ("Stranger", "13", Vehicle(5000, 0, 4, team:=1))))
                   ' The tab sits in a shown form, as in the program, before any of its buttons or
                   ' lists are used.
                   Using form As New Form(), tab As New LadderControl()
                       form.Controls.Add(tab)
                       form.Show()
                       tab.SetWotInstallPath(game)
                       ' The members go straight into lstPlayers; the log row below shows that
                       ' only these names are summed, not the whole team.
                       Find(Of ListBox)(tab, "lstPlayers").Items.AddRange({"Alpha", "Bravo"})
                       ' Each click adds one StairRowControl to _stairRows, so two clicks give
                       ' rows 0 and 1, numbered 1 and 2 as the reload check shows.
                       Find(Of Button)(tab, "btnAddStair").PerformClick()
                       Find(Of Button)(tab, "btnAddStair").PerformClick()
                       Dim rows = Find(Of List(Of StairRowControl))(tab, "_stairRows")
                       ' SetValues takes the damage goal, frags goal, prize and retries in the
                       ' order the reload string prints them. Stair 2 has no frags goal and no
                       ' retries, and its prize holds & and <b> to test the widget's HTML
                       ' encoding.
                       rows(0).SetValues(1000, 2, "Cap", 999)
                       rows(1).SetValues(3000, Nothing, "Tank & <b>", Nothing)
                       Find(Of Button)(tab, "btnStart").PerformClick()

                       ' Only the named members count: 1200 damage and 2 kills pass stair 1.
                       Dim log = Find(Of ListView)(tab, "lvwLog")
                       ' PumpUntil keeps pumping messages until both the log row and the reached
                       ' mark appear, so the test does not depend on when the tab reads the
                       ' battle.
                       Assert.True(PumpUntil(Function() log.Items.Count = 1 AndAlso rows(0).IsReached))
                       ' The log row holds the map, the summed damage, the summed kills and the
                       ' outcome; stair 2 needs 3000 damage, so 1200 leaves it current.
                       Assert.Equal({"Ensk", "1200", "2", "▲ Up"}, log.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
                       Assert.False(rows(1).IsReached)
                       Dim html = File.ReadAllText(Path.Combine(AppPaths.WritableDir, "ladder-widget.html"))
                       Assert.Contains("<div class=""stair passed""><span class=""stair-num"">#1<", html)
                       Assert.Contains("<div class=""stair current""><span class=""stair-num"">#2<", html)
                       Assert.Contains("Tank &amp; &lt;b&gt;", html)

                       ' Stop clears the reached marks and the log, but the players and stairs
                       ' stay and are saved for the next start.
                       Find(Of Button)(tab, "btnStop").PerformClick()
                       Assert.False(rows(0).IsReached)
                       Assert.Equal(0, log.Items.Count)
                   End Using

                   ' The next start of the program loads the players and stairs saved at Stop.
                   Using form As New Form(), tab As New LadderControl()
                       form.Controls.Add(tab)
                       form.Show()
                       Assert.Equal({"Alpha", "Bravo"}, Find(Of ListBox)(tab, "lstPlayers").Items.Cast(Of String))
                       Dim rows = Find(Of List(Of StairRowControl))(tab, "_stairRows")
                       ' Unset frags and retries print as empty text in the interpolation, which
                       ' gives the double space after 3000 and the trailing space. The prize comes
                       ' back raw, because the escaping applies only to the widget output.
                       Assert.Equal({"1 1000 2 Cap 999", "2 3000  Tank & <b> "},
                                    rows.Select(Function(r) $"{r.StairNumber} {r.DamageGoal} {r.FragsGoal} {r.Prize} {r.Retries}"))
                   End Using
               End Sub)
    End Sub

    ''' <summary>Feeds solo battles (damage, kills) to a processor; each battle gives "outcome stair>current".</summary>
    Private Shared Function Climb(stairs As List(Of LadderStair), ParamArray battles As (Damage As Integer, Kills As Integer)()) As List(Of String)
        ' Battle i is written as file i + 1, and ProcessOnce is then called once per battle
        ' written.
        Dim game = NewGameFolder()
        For i = 0 To battles.Length - 1
            WriteBattle(game, i + 1, SoloBattle("Map" & i, 1, Vehicle(battles(i).Damage, 0, battles(i).Kills, team:=1)))
        Next
        Dim seen As New List(Of String)
        Dim outcome = ""
        Using p As New StairsProcessor(New LadderConfig With {.WotInstallPath = game, .Stairs = stairs})
            ' BattleLogged only stores the outcome and stair number, and StateChanged adds the
            ' line, so each expected entry relies on BattleLogged coming first for the same
            ' battle. A battle that raises no StateChanged adds nothing to the list.
            AddHandler p.BattleLogged, Sub(map, damage, kills, o, stair) outcome = $"{o} {stair}"
            AddHandler p.StateChanged, Sub(current, passed) seen.Add($"{outcome}>{current}")
            AddHandler p.LadderCompleted, Sub() seen.Add("completed")
            For i = 0 To battles.Length - 1
                p.ProcessOnce()
            Next
        End Using
        Return seen
    End Function

    Private Shared Function Stair(number As Integer, damage As Integer, retries As Integer?, Optional frags As Integer? = Nothing) As LadderStair
        Return New LadderStair With {.Number = number, .DamageGoal = damage, .Retries = retries, .FragsGoal = frags}
    End Function

    <Fact>
    Public Sub RetriesDecideWhetherAFailedStairStaysOrStepsDown()
        ' 999 is a floor, 0 steps down at once, 3 stays three times and steps down on the fourth
        ' failure, no value never steps down.
        Dim stairs = New List(Of LadderStair) From {
            Stair(1, 1000, 999), Stair(2, 2000, 0), Stair(3, 3000, 3, frags:=1), Stair(4, 4000, Nothing)}
        ' Trace: stair 1 stays at 500 and is passed at 1500. Stair 2 drops at its first failure.
        ' Stair 3 fails on 3500 with no kill and on 100 with a kill, stays three times and drops
        ' on the fourth. Back on stair 3, one failure only stays, so the count starts over, and
        ' 3000 with 1 kill passes, so a goal is met when equalled. Stair 4 stays twice, 4000
        ' completes it with current -1, and the 16th battle adds nothing.
        Assert.Equal({"Stay 1>1", "Up 1>2", "Down 2>1", "Up 1>2", "Up 2>3",
                      "Stay 3>3", "Stay 3>3", "Stay 3>3", "Down 3>2", "Up 2>3", "Stay 3>3", "Up 3>4",
                      "Stay 4>4", "Stay 4>4", "completed", "Up 4>-1"},
                     Climb(stairs, (500, 0), (1500, 0), (500, 0), (1500, 0), (2500, 0),
                           (3500, 0), (100, 1), (100, 1), (100, 1), (2500, 0), (100, 1), (3000, 1),
                           (0, 0), (0, 0), (4000, 0), (9000, 9)))
        ' The first stair cannot step down, whatever its retries.
        Assert.Equal({"Stay 1>1"}, Climb(New List(Of LadderStair) From {Stair(1, 1000, 0), Stair(2, 2000, 0)}, (500, 0)))
    End Sub
End Class

Imports Newtonsoft.Json.Linq
Imports WotStreamPlus.Controls
Imports WotStreamPlus.Services

''' <summary>The versus tab and VersusProcessor's scoring over squad battle_stats files.</summary>
<Collection("UI")>
Public Class VersusTests

    <Fact>
    Public Sub TabScoresARoundEndsTheBestOfAndKeepsItsSetup()
        RunSta(Sub()
                   ResetSettings()
                   Dim game = NewGameFolder()
                   WriteBattle(game, 1, SquadBattle("Mines", 1,
                       ("Alpha", "11", Vehicle(900, 0, 3, team:=1)),
                       ("Bravo", "12", Vehicle(2500, 0, 1, team:=1))))
                   ' Each VersusControl saves and loads its setup through the data folder that
                   ' ResetSettings has just cleared.
                   Using form As New Form(), tab As New VersusControl()
                       form.Controls.Add(tab)
                       form.Show()
                       tab.SetWotInstallPath(game)
                       Find(Of RadioButton)(tab, "rbModeTeam").Checked = True
                       Find(Of RadioButton)(tab, "rbOutputHtml").Checked = True
                       Find(Of ListBox)(tab, "lstSideA").Items.Add("Alpha")
                       Find(Of ListBox)(tab, "lstSideB").Items.Add("Bravo")
                       Find(Of TextBox)(tab, "txtSideAName").Text = "Reds"
                       Find(Of TextBox)(tab, "txtSideBName").Text = "Blues"
                       ' In a best of 1, a single round win ends the match.
                       Find(Of NumericUpDown)(tab, "nudBestOf").Value = 1
                       ' The kill multiplier is only kept here; the second tab checks that it was
                       ' saved.
                       Find(Of NumericUpDown)(tab, "nudKillMult").Value = 50
                       ' The field picker lists the fields in their enum order.
                       Find(Of ComboBox)(tab, "cmbFieldPicker").SelectedIndex = CInt(VersusField.Kills)
                       Find(Of Button)(tab, "btnAddNewRule").PerformClick()
                       Find(Of Button)(tab, "btnStart").PerformClick()

                       ' Kills decide (3 to 1), and one win ends a best of 1.
                       Dim log = Find(Of ListView)(tab, "lvwLog")
                       Dim start = Find(Of Button)(tab, "btnStart")
                       ' The test waits for both the log row and Start being enabled again, so the
                       ' status, score and widget checked below belong to the finished match.
                       Assert.True(PumpUntil(Function() log.Items.Count = 1 AndAlso start.Enabled))
                       ' The columns are map, side A value, side B value, round winner and running
                       ' score: Alpha's 3 kills against Bravo's 1.
                       Assert.Equal({"Mines", "3", "1", "A", "1:0"}, log.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
                       Assert.Equal("Reds wins the match! (1:0)", Find(Of Label)(tab, "lblStatus").Text)
                       Assert.Equal("A: 1 — B: 0", Find(Of Label)(tab, "lblScore").Text)
                       ' The widget is written to WritableDir under the name versus-widget.html.
                       Dim html = File.ReadAllText(Path.Combine(AppPaths.WritableDir, "versus-widget.html"))
                       ' Each side's display name is followed by its win counter, so the names and
                       ' wins must pair up this way.
                       Assert.Contains(">Reds</div><div class=""counter-tile""><span class=""counter-val"" id=""wins-a"">1<", html)
                       Assert.Contains(">Blues</div><div class=""counter-tile""><span class=""counter-val"" id=""wins-b"">0<", html)
                       Assert.Contains(">BO1<", html)
                       Assert.Contains("<span class=""log-map"">Mines</span><span class=""log-val"">3 / 1</span>", html)
                   End Using

                   ' The next start of the program loads the setup saved when the match ended.
                   Using form As New Form(), tab As New VersusControl()
                       form.Controls.Add(tab)
                       form.Show()
                       Assert.True(Find(Of RadioButton)(tab, "rbModeTeam").Checked)
                       Assert.Equal({"Alpha"}, Find(Of ListBox)(tab, "lstSideA").Items.Cast(Of String))
                       Assert.Equal({"Bravo"}, Find(Of ListBox)(tab, "lstSideB").Items.Cast(Of String))
                       Assert.Equal("Reds", Find(Of TextBox)(tab, "txtSideAName").Text)
                       ' NumericUpDown.Value is a Decimal, hence 1D and 50D.
                       Assert.Equal(1D, Find(Of NumericUpDown)(tab, "nudBestOf").Value)
                       Assert.Equal(50D, Find(Of NumericUpDown)(tab, "nudKillMult").Value)
                       Dim rules = Find(Of FlowLayoutPanel)(tab, "flpRules").Controls
                       Assert.Equal(1, rules.Count)
                       ' A rule's first child shows its number in the list, then the field's
                       ' display name.
                       Assert.Equal("1: " & VersusRule.GetFieldDisplayName(VersusField.Kills), rules(0).Controls(0).Text)
                   End Using
               End Sub)
    End Sub

    ''' <summary>Feeds squad battles to a processor; each scored round gives "winner scoreA/scoreB a:b".</summary>
    Private Shared Function Play(cfg As VersusConfig, ParamArray battles As JObject()) As List(Of String)
        ' Each call gets a fresh folder, and battle i is stamped i + 1 minutes ahead, so the files
        ' are read in argument order.
        cfg.WotInstallPath = NewGameFolder()
        For i = 0 To battles.Length - 1
            WriteBattle(cfg.WotInstallPath, i + 1, battles(i))
        Next
        Dim seen As New List(Of String)
        Using p As New VersusProcessor(cfg)
            ' A round line reads winner, side scores as A/B, then running wins as A:B, for example
            ' "SideA 2/1 1:0".
            AddHandler p.RoundProcessed, Sub(r) seen.Add($"{r.Winner} {r.SideAScore}/{r.SideBScore} {r.SideAWins}:{r.SideBWins}")
            AddHandler p.SessionCompleted, Sub(w, a, b) seen.Add($"match {w} {a}:{b}")
            ' One call per battle. A battle that scores no round adds no line, which is why four
            ' battles can give three lines.
            For i = 0 To battles.Length - 1
                p.ProcessOnce()
            Next
        End Using
        Return seen
    End Function

    ''' <summary>
    ''' Several fields in one rule are compared as their sum.
    ''' </summary>
    Private Shared Function Rule(ParamArray fields As VersusField()) As VersusRule
        Dim r As New VersusRule()
        r.Fields.AddRange(fields)
        Return r
    End Function

    <Fact>
    Public Sub OneVersusOneRulesBreakTiesInListOrder()
        ' BestOfN 9 needs more wins than these four battles can give, so no match line appears. A
        ' fully tied round yields "None" and leaves the wins as they were.
        Dim cfg As New VersusConfig With {
            .Mode = VersusMode.PlayerVsPlayer, .BestOfN = 9,
            .SideAPlayers = New List(Of String) From {"Alpha", "Charlie"},
            .SideBPlayers = New List(Of String) From {"Bravo"},
            .Rules = New List(Of VersusRule) From {Rule(VersusField.Kills), Rule(VersusField.DamageDealt, VersusField.AssistedDamage)}}
        ' 1: kills decide against more damage. 2: kills tie, damage plus assistance decides (1900 to
        ' 1500); the scores shown stay those of the first rule. 3: all rules tie; only the first
        ' side A player counts in 1 vs 1, so Charlie's kill changes nothing. 4: nobody named plays.
        Assert.Equal({"SideA 2/1 1:0", "SideA 1/1 2:0", "None 1/1 2:0"},
                     Play(cfg,
                          SquadBattle("Ensk", 1, ("Alpha", "11", Vehicle(1000, 0, 2, team:=1)), ("Bravo", "12", Vehicle(3000, 0, 1, team:=2))),
                          SquadBattle("Mines", 1, ("Alpha", "11", Vehicle(1000, 900, 1, team:=1)), ("Bravo", "12", Vehicle(1500, 0, 1, team:=2))),
                          SquadBattle("Himmelsdorf", 1, ("Alpha", "11", Vehicle(1000, 0, 1, team:=1)), ("Charlie", "13", Vehicle(500, 0, 1, team:=1)),
                                      ("Bravo", "12", Vehicle(1000, 0, 1, team:=2))),
                          SquadBattle("Lakeville", 1, ("Stranger", "14", Vehicle(1000, 0, 1, team:=1)))))
    End Sub

    <Fact>
    Public Sub OneVersusOneWinRuleCreditsEachSideWithItsOwnResult()
        ' A BattleWin score is 1 for the side whose players' team won and 0 for the other.
        ' Himmelsdorf goes to Alice_T's team 1, and Ensk goes to Carl_P's team 2.
        Dim cfg As New VersusConfig With {
            .Mode = VersusMode.PlayerVsPlayer, .BestOfN = 9,
            .SideAPlayers = New List(Of String) From {"Alice_T"},
            .SideBPlayers = New List(Of String) From {"Carl_P"},
            .Rules = New List(Of VersusRule) From {Rule(VersusField.BattleWin)}}
        ' Whichever side's vehicle is listed last, the side on the winning team gets the win.
        Assert.Equal({"SideA 1/0 1:0", "SideB 0/1 1:1"},
                     Play(cfg,
                          SquadBattle("Himmelsdorf", 1, ("Alice_T", "11", Vehicle(1000, 0, 1, team:=1)), ("Carl_P", "12", Vehicle(1000, 0, 1, team:=2))),
                          SquadBattle("Ensk", 2, ("Carl_P", "12", Vehicle(1000, 0, 1, team:=2)), ("Alice_T", "11", Vehicle(1000, 0, 1, team:=1)))))
    End Sub

    <Fact>
    Public Sub TeamsAddUpInPointsModeAndTheMajorityEndsTheMatch()
        ' Side B's net credits are 0 because Bravo's 40000 repair exceeds its 30000 credits, and
        ' net credits are not taken below zero. Battle is a function, so each of the three files
        ' is built from new JObjects, since SquadBattle writes accountDBID into the vehicles it
        ' gets.
        Dim cfg As New VersusConfig With {
            .Mode = VersusMode.TeamVsTeam, .BestOfN = 4, .UsePoints = True, .KillMultiplier = 100, .WinMultiplier = 1000,
            .SideAPlayers = New List(Of String) From {"Alpha", "Charlie"},
            .SideBPlayers = New List(Of String) From {"Bravo", "Delta"},
            .Rules = New List(Of VersusRule) From {Rule(VersusField.Kills)}}
        ' Each side has its own players' result: side A's team 1 won, though the losing side B's
        ' vehicles are listed last in the file.
        Dim battle = Function() SquadBattle("Ensk", 1,
            ("Alpha", "11", Vehicle(1000, 100, 2, team:=1, credits:=20000, repair:=5000)),
            ("Charlie", "13", Vehicle(500, 0, 1, team:=1, credits:=10000)),
            ("Bravo", "12", Vehicle(1500, 0, 0, team:=2, credits:=30000, repair:=40000)),
            ("Delta", "14", Vehicle(600, 0, 1, team:=2)))
        ' Points: damage + assistance + credits + net credits + kills * 100 + win * 1000.
        ' A: 1500 + 100 + 30000 + 25000 + 300 + 1000; B: 2100 + 0 + 30000 + 0 + 100 + 0.
        ' Three wins of a best of 4 end the match.
        Assert.Equal({"SideA 57900/32200 1:0", "SideA 57900/32200 2:0", "SideA 57900/32200 3:0", "match SideA 3:0"},
                     Play(cfg, battle(), battle(), battle()))
    End Sub
End Class

Imports Newtonsoft.Json.Linq
Imports WotStreamPlus.Services

''' <summary>Reading .wotreplay files: the battle statistics reader, as the uploader uses it, and the Onslaught reader.</summary>
Public Class ReplayReaderTests

    ''' <summary>A replay as the readers parse it: signature, block count, then blocks of Int32 length and UTF-8 JSON.</summary>
    Private Shared Function WriteReplay(blocks As IEnumerable(Of JToken), Optional extension As String = ".wotreplay",
                                        Optional signature As Byte() = Nothing, Optional rawBlock As String = Nothing) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
        Dim texts = blocks.Select(Function(b) b.ToString()).ToList()
        ' A raw block goes second, between the engine block and the results.
        If rawBlock IsNot Nothing Then texts.Insert(1, rawBlock)
        Using w As New BinaryWriter(File.Create(path))
            w.Write(If(signature, New Byte() {&H12, &H32, &H34, &H11}))
            w.Write(texts.Count)
            For Each block In texts
                Dim bytes = Text.Encoding.UTF8.GetBytes(block)
                w.Write(bytes.Length)
                w.Write(bytes)
            Next
        End Using
        Return path
    End Function

    ''' <summary>The engine block: the player's tank, the map, the vehicles and the Onslaught rank table.</summary>
    Private Shared Function Engine(Optional gameplay As String = "comp7") As JObject
        Return New JObject From {
            {"playerVehicle", "uk-GB91_Super_Conqueror"}, {"mapDisplayName", "Himmelsdorf"}, {"gameplayID", gameplay},
            {"vehicles", New JObject From {{"v1", New JObject From {{"vehicleType", "uk:GB91_Super_Conqueror"}}}}},
            {"serverSettings", New JObject From {{"comp7_ranks_config", New JObject From {
                {"ranks", New JObject From {{"2", "Bronze"}}},
                {"divisions", New JArray(New JObject From {{"rank", 2}, {"index", 1}, {"id", 21}, {"name", "II"},
                                                          {"range", New JArray(1200, 1400)}, {"tags", New JArray("bronze")}})}}}}}}
    End Function

    ''' <summary>A solo result block, in the array shape [ {flat} ], with a key the readers drop.</summary>
    Private Shared Function SoloResult() As JArray
        Dim avatar As New JObject From {{"credits", 30000}, {"creditsAfterShellCosts", 18000},
                                        {"comp7Rating", 1200}, {"comp7RatingDelta", 25}, {"comp7Rank", New JArray(2, 1)}}
        Return New JArray(New JObject From {
            {"personal", New JObject From {{"avatar", avatar}, {"5001", Vehicle(3000, 800, 2, team:=1)}}},
            {"common", New JObject From {{"winnerTeam", 1}}}, {"arenaUniqueID", 42}})
    End Function

    <Fact>
    Public Sub SoloReplayGivesThePlayersBattle()
        Dim path = WriteReplay({Engine(), SoloResult()}, rawBlock:="{broken")
        Dim uploader As New BattleStatsUploader("token", path, False, Nothing, False)
        Assert.True(uploader.ValidateStats())
        Dim b = uploader.ExtractStats()
        Assert.Equal({3000, 800, 2, 1}, {b.DamageDealt, b.AssistedDamage, b.Kills, b.Win})
        Assert.Equal({"Himmelsdorf", "Super Conqueror"}, {b.Map, b.Tank})
        Assert.Equal({30000, 18000}, {b.Credits, b.CreditsAfterShellCosts})

        ' A block that does not parse is logged and keeps its place as Nothing; only the four known keys are kept.
        Dim reader As New BattleStatsReplayReader(path)
        Dim log As New List(Of String)
        AddHandler reader.LogMessage, AddressOf log.Add
        Dim data = reader.GetReplayData()
        Assert.Equal("comp7", CStr(data.EngineData("gameplayID")))
        Assert.Equal(2, data.ExtraData.Count)
        Assert.Null(data.ExtraData(0))
        Assert.Equal({"personal", "common"}, data.ExtraData(1).Properties().Select(Function(p) p.Name))
        Assert.Contains(log, Function(m) m.StartsWith("Failed to parse extra data block #1"))

        ' Squad mode needs players, vehicles and common, which a solo result lacks.
        Assert.False(New BattleStatsUploader("token", path, True, {"Alpha"}, False).ValidateStats())
    End Sub

    <Fact>
    Public Sub SquadReplayAddsUpTheNamedMembersOnly()
        ' The block in the nested shape [ [ {flat} ] ].
        Dim result As New JObject From {
            {"players", New JObject From {{"11", New JObject From {{"realName", "Alpha"}}},
                                          {"12", New JObject From {{"realName", "Bravo"}}},
                                          {"13", New JObject From {{"realName", "Stranger"}}}}},
            {"vehicles", New JObject From {{"v1", New JArray(Vehicle(2000, 100, 1, team:=1, accountDbid:="11"))},
                                           {"v2", New JArray(Vehicle(1000, 0, 2, team:=1, accountDbid:="12"))},
                                           {"v3", New JArray(Vehicle(5000, 0, 5, team:=1, accountDbid:="13"))}}},
            {"common", New JObject From {{"winnerTeam", 1}}}}
        ' An extra block without results comes first.
        Dim path = WriteReplay({Engine(), New JArray(CObj(New JArray(result)))}, rawBlock:="{""arenaUniqueID"": 42}")
        Dim uploader As New BattleStatsUploader("token", path, True, {"alpha", "Bravo"}, False)
        Assert.True(uploader.ValidateStats())
        Dim b = uploader.ExtractStats()
        Assert.Equal({3000, 100, 3, 1}, {b.DamageDealt, b.AssistedDamage, b.Kills, b.Win})
        Assert.Equal({"11", "12"}, b.Detailed.Keys.OrderBy(Function(k) k))
        Assert.Equal("Alpha", b.Detailed("11").Name)
        Assert.Equal(2000, b.Detailed("11").DamageDealt)
        ' The tank comes from the engine vehicles under the same key as the result's vehicle entry.
        Assert.Equal("Super Conqueror", b.Detailed("11").Tank)
        Assert.Equal("Unknown", b.Detailed("12").Tank)
    End Sub

    <Fact>
    Public Sub OnslaughtReplayGivesPointsRankAndDivision()
        ' A block that does not parse comes before the one with the player's results.
        Dim reader As New OnslaughtReplayReader(WriteReplay({Engine(), SoloResult()}, rawBlock:="{broken"), Nothing)
        Assert.True(reader.IsOnslaughtGame())
        Assert.True(reader.IsReplayStatsValid())
        Dim item = reader.ExtractBattleStats()
        Assert.Equal({1225, 25, 2, 1}, {item.Points, item.Delta, item.RankId, item.DivisionIndex})
        Assert.Equal({"Super Conqueror", "Himmelsdorf"}, {item.Tank, item.Map})
        ' The rank table now comes from this replay.
        Assert.Equal("II", reader.Config.GetCurrentRating(item).DivisionName)

        Dim random As New OnslaughtReplayReader(WriteReplay({Engine("ctf"), SoloResult()}), Nothing)
        Assert.False(random.IsOnslaughtGame())
        Assert.False(random.IsReplayStatsValid())
    End Sub

    <Fact>
    Public Sub ReadersRejectAWrongExtensionAMissingFileAndABadSignature()
        Dim json = WriteReplay({Engine()}, ".json")
        Assert.Throws(Of ArgumentException)(Function() New BattleStatsReplayReader(json))
        Assert.Throws(Of ArgumentException)(Function() New OnslaughtReplayReader(json, Nothing))
        ' A missing file is reported as missing even when its extension is wrong too.
        Dim missing = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".json")
        Assert.Throws(Of FileNotFoundException)(Function() New BattleStatsReplayReader(missing))
        Assert.Throws(Of FileNotFoundException)(Function() New OnslaughtReplayReader(missing, Nothing))
        Dim bad = WriteReplay({Engine()}, signature:={1, 2, 3, 4})
        Assert.Contains("is not a valid replay", Assert.Throws(Of Exception)(Function() New BattleStatsReplayReader(bad).GetReplayData()).Message)
        Assert.Contains("is not a valid replay", Assert.Throws(Of Exception)(Function() New OnslaughtReplayReader(bad, Nothing).GetReplayData()).Message)
    End Sub
End Class

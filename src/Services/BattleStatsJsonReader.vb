Option Strict On
Option Explicit On
Option Infer Off

Imports Newtonsoft.Json.Linq

Namespace Services
''' <summary>
''' Reads the battle stats JSON file and populates BattleData.
''' </summary>
Public Class BattleStatsJsonReader

    Private ReadOnly _jsonPath As String

    Public Event LogMessage(message As String)

    ''' <summary>
    ''' The file must exist when the reader is made. Every later call opens it again, so a file
    ''' removed afterwards makes those calls throw.
    ''' </summary>
    Public Sub New(jsonPath As String)
        If Not IO.File.Exists(jsonPath) Then
            Throw New IO.FileNotFoundException("Battle stats JSON file not found.", jsonPath)
        End If
        _jsonPath = jsonPath
    End Sub

    ''' <summary>Parses the JSON file into a JObject.</summary>
    Private Function ReadJson() As JObject
        ' Reads the whole file anew on each call, so IsStatsValid and a later Extract call may see
        ' different contents if the file is rewritten between them.
        Dim content As String = IO.File.ReadAllText(_jsonPath, System.Text.Encoding.UTF8)
        Return JObject.Parse(content)
    End Function

    ''' <summary>
    ''' Checks whether the JSON contains parseable battle data.
    ''' </summary>
    Public Function IsStatsValid(squadMode As Boolean) As Boolean
        ' Any failure, including a missing file or malformed JSON, is logged and returned as False
        ' instead of thrown.
        Try
            Dim root As JObject = TryCast(ReadJson()("result"), JObject)
            If root Is Nothing Then
                RaiseEvent LogMessage("JSON has no 'result' section, skipping...")
                Return False
            End If

            ' Squad mode needs all three sections to be objects, but their contents are not
            ' checked here.
            If squadMode Then
                If TypeOf root("players") Is JObject AndAlso
                   TypeOf root("vehicles") Is JObject AndAlso
                   TypeOf root("common") Is JObject Then
                    Return True
                End If

                RaiseEvent LogMessage("Missing players/vehicles/common for squad mode, skipping...")
                Return False
            Else
                Dim personal As JObject = TryCast(root("personal"), JObject)
                If personal Is Nothing OrElse personal.Count = 0 Then
                    RaiseEvent LogMessage("No personal data found, skipping...")
                    Return False
                End If

                ' Any key other than avatar counts as vehicle data, whatever its value.
                ' ExtractBattleStats later skips values that are not objects.
                For Each kvp As KeyValuePair(Of String, JToken) In personal
                    If Not String.Equals(kvp.Key, "avatar", StringComparison.OrdinalIgnoreCase) Then
                        Return True
                    End If
                Next

                RaiseEvent LogMessage("No personal vehicle data found, skipping...")
                Return False
            End If

        Catch ex As Exception
            RaiseEvent LogMessage("Failed to validate JSON: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Extracts all solo battle stats from the JSON.
    ''' All vehicles in the battle are accumulated into one number per player.
    ''' Win detection uses common.winnerTeam vs personal.vehicle.team.
    ''' </summary>
    Public Function ExtractBattleStats() As BattleData
        Dim root As JObject = ReadJson()
        ' Map and vehicle names are read from the top level, beside result, and fall back to
        ' Unknown.
        Dim mapName As String = CStr(If(root("map_name"), "Unknown"))
        Dim tankName As String = CStr(If(root("vehicle_name"), "Unknown"))

        Dim result As JObject = TryCast(root("result"), JObject)
        If result Is Nothing Then Throw New InvalidOperationException("JSON has no 'result' section")

        Dim common As JObject = TryCast(result("common"), JObject)
        ' With no common section or no winnerTeam, the winning team is taken as 0.
        Dim winnerTeam As Integer = If(common IsNot Nothing, CInt(If(common("winnerTeam"), 0)), 0)

        Dim personal As JObject = TryCast(result("personal"), JObject)
        If personal Is Nothing Then Throw New InvalidOperationException("No personal data in JSON")

        Dim totalDamage As Integer = 0 ' Действительный нанесённый урон
        Dim totalAssistedRadio As Integer = 0 ' Засвет
        Dim totalAssistedTrack As Integer = 0 ' Гусеницы
        Dim totalAssistedStun As Integer = 0 ' Оглушение
        Dim totalKills As Integer = 0 ' Уничтожил
        Dim playerTeam As Integer = 0
        Dim totalCredits As Integer = 0 ' Заработанно кредитов
        Dim totalCreditsAfterShellCosts As Integer = 0 ' Заработанно кредитов за вычетом расходов
        Dim foundAny As Boolean = False

        ' Each entry except avatar is summed, so all vehicles of the player add up to one set of
        ' totals.
        For Each kvp As KeyValuePair(Of String, JToken) In personal
            If String.Equals(kvp.Key, "avatar", StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim vs As JObject = TryCast(kvp.Value, JObject)
            If vs Is Nothing Then Continue For
            foundAny = True
            Dim pd As BattlePlayerData = ExtractPlayerStats(vs) ' Достаем игровую статистику игрока из json файла
            totalDamage += pd.DamageDealt ' Суммируем урон выведенный игроком
            totalAssistedRadio += pd.AssistedRadio ' Суммируем подсвеченный урон выведенный игроком
            totalAssistedTrack += pd.AssistedTrack ' Суммируем подбитые гусеницы
            totalAssistedStun += pd.AssistedStun ' Суммируем оглушенные игроки
            totalKills += pd.Kills ' Суммируем уничтоженные игроки
            ' Keeps the last nonzero team seen, so entries without a team leave it unchanged.
            If pd.Team <> 0 Then playerTeam = pd.Team

            Dim veh As (Credits As Integer, AfterShell As Integer) = ExtractVehicleCredits(vs) ' Достаем игровую статистику по кредитам из json файла
            totalCredits += veh.Credits ' Суммируем заработанные кредиты
            totalCreditsAfterShellCosts += veh.AfterShell ' Суммируем заработанные кредиты за вычетом расходов
        Next

        ' Throws when personal holds no vehicle object, unlike the squad path, which returns zero
        ' stats for a missing result.
        If Not foundAny Then Throw New InvalidOperationException("Unable to extract solo battle stats from JSON")
        ' Solo results carry an empty Detailed map, so squad accumulation adds nothing for them.
        ' Assisted damage is radio plus track plus stun, for example 800 + 300 + 150 = 1250.
        Return New BattleData With {
            .DamageDealt = totalDamage,
            .AssistedDamage = totalAssistedRadio + totalAssistedTrack + totalAssistedStun,
            .AssistedRadio = totalAssistedRadio,
            .AssistedTrack = totalAssistedTrack,
            .AssistedStun = totalAssistedStun,
            .Kills = totalKills,
            .Win = If(playerTeam = winnerTeam, 1, 0),
            .Map = mapName,
            .Tank = tankName,
            .Credits = totalCredits,
            .CreditsAfterShellCosts = totalCreditsAfterShellCosts,
            .Detailed = New Dictionary(Of String, BattlePlayerData)()
        }
    End Function

    ''' <summary>
    ''' Extracts stats for squad members only.
    ''' </summary>
    Public Function ExtractSquadStats(squadMembers As IEnumerable(Of String)) As BattleData
        Dim root As JObject = ReadJson()
        Dim mapName As String = CStr(If(root("map_name"), "Unknown"))

        Dim result As JObject = TryCast(root("result"), JObject)
        ' A missing result yields zero stats with only the map set, not an exception.
        If result Is Nothing Then Return New BattleData With {.Map = mapName}

        Dim data As New BattleData With {.Map = mapName}

        ' Squad members are matched by realName ignoring case. From here on, matched players are
        ' tracked by their players key.
        Dim squadSet As New HashSet(Of String)(squadMembers, StringComparer.OrdinalIgnoreCase)
        Dim squadDbids As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim squadTeam As Integer = 0

        Dim players As JObject = TryCast(result("players"), JObject)
        If players IsNot Nothing Then
            For Each kvp As KeyValuePair(Of String, JToken) In players
                Dim pd As JObject = TryCast(kvp.Value, JObject)
                If pd Is Nothing Then Continue For
                Dim realName As String = CStr(If(pd("realName"), ""))
                If squadSet.Contains(realName) Then
                    squadDbids.Add(kvp.Key)
                    data.Detailed(kvp.Key) = New BattlePlayerData With {.Name = realName}
                End If
            Next
        End If

        Dim vehicles As JObject = TryCast(result("vehicles"), JObject)
        If vehicles IsNot Nothing Then
            For Each kvp As KeyValuePair(Of String, JToken) In vehicles
                Dim vehList As JArray = TryCast(kvp.Value, JArray)
                If vehList Is Nothing Then Continue For
                For Each item As JToken In vehList
                    Dim vs As JObject = TryCast(item, JObject)
                    If vs Is Nothing Then Continue For
                    ' The accountDBID is compared as text against the players keys, so a numeric
                    ' id still matches its key.
                    Dim dbid As String = CStr(If(vs("accountDBID"), ""))
                    If Not squadDbids.Contains(dbid) Then Continue For

                    Dim pd As BattlePlayerData = ExtractPlayerStats(vs) ' Достаем игровую статистику игрока из json файла
                    Dim veh As (Credits As Integer, AfterShell As Integer) = ExtractVehicleCredits(vs) ' Достаем игровую статистику по кредитам из json файла
                    ' Squad totals add every matching vehicle entry.
                    data.DamageDealt += pd.DamageDealt ' Суммируем урон выведенный игроком
                    data.AssistedDamage += pd.AssistedDamage ' Суммируем подсвеченный урон выведенный игроком
                    data.AssistedRadio += pd.AssistedRadio ' Суммируем засвеченные игроки
                    data.AssistedTrack += pd.AssistedTrack ' Суммируем подбитые гусеницы
                    data.AssistedStun += pd.AssistedStun ' Суммируем оглушенные игроки
                    data.Kills += pd.Kills ' Суммируем уничтоженные игроки
                    data.Credits += veh.Credits ' Суммируем заработанные кредиты
                    data.CreditsAfterShellCosts += veh.AfterShell ' Суммируем заработанные кредиты за вычетом расходов
                    ' Holds the team of the last matched vehicle with a nonzero team. It is
                    ' compared with common.winnerTeam below.
                    If pd.Team <> 0 Then squadTeam = pd.Team
                    ' Per-player values are assigned, not added, except credits. A player with
                    ' several vehicle entries keeps only the last one's battle figures here, while
                    ' the squad totals include all of them. Credits add up like the totals, so the
                    ' personal section below can swap out that player's whole share.
                    If data.Detailed.ContainsKey(dbid) Then
                        With data.Detailed(dbid)
                            .DamageDealt = pd.DamageDealt ' Выведенный игроком урон
                            .AssistedDamage = pd.AssistedDamage ' Выведенный игроком подсвеченный урон
                            .AssistedRadio = pd.AssistedRadio ' Выведенный игроком подсвеченный игроком
                            .AssistedTrack = pd.AssistedTrack ' Выведенный игроком подбитые гусеницы
                            .AssistedStun = pd.AssistedStun ' Выведенный игроком оглушенный урон
                            .Kills = pd.Kills ' Выведенный игроком уничтоженными игроками
                            .Team = pd.Team
                            .Credits += veh.Credits
                            .CreditsAfterShellCosts += veh.AfterShell
                        End With
                    End If
                Next
            Next
        End If

        ' Credits from the personal section replace the vehicles-section credits for the player
        ' they belong to. The other members keep their vehicles-section credits.
        Dim personal As JObject = TryCast(result("personal"), JObject)
        If personal IsNot Nothing Then
            Dim matchDbid As String = Nothing
            Dim matchCredits As Integer = 0
            Dim matchAfterShell As Integer = 0
            For Each kvp As KeyValuePair(Of String, JToken) In personal
                If String.Equals(kvp.Key, "avatar", StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim vs As JObject = TryCast(kvp.Value, JObject)
                If vs Is Nothing Then Continue For
                Dim dbid As String = CStr(If(vs("accountDBID"), ""))
                If squadDbids.Contains(dbid) Then
                    ' When several personal entries match, their credits are summed and given to
                    ' the last matching id.
                    matchDbid = dbid
                    Dim veh As (Credits As Integer, AfterShell As Integer) = ExtractVehicleCredits(vs) ' Достаем игровую статистику по кредитам из json файла
                    matchCredits += veh.Credits ' Заработанные кредиты
                    matchAfterShell += veh.AfterShell ' Заработанные кредиты за вычетом расходов
                End If
            Next
            If matchDbid IsNot Nothing AndAlso data.Detailed.ContainsKey(matchDbid) Then
                Dim memberData As BattlePlayerData = data.Detailed(matchDbid)
                Dim vehicleCredits As Integer = memberData.Credits
                Dim vehicleAfterShell As Integer = memberData.CreditsAfterShellCosts
                memberData.Credits = matchCredits
                memberData.CreditsAfterShellCosts = matchAfterShell
                ' Swaps that player's share of the squad total. A total of 50000 with 20000 from
                ' vehicles and 35000 from personal becomes 50000 - 20000 + 35000 = 65000.
                data.Credits = data.Credits - vehicleCredits + matchCredits
                data.CreditsAfterShellCosts = data.CreditsAfterShellCosts - vehicleAfterShell + matchAfterShell
            End If
        End If

        Dim common As JObject = TryCast(result("common"), JObject)
        If common IsNot Nothing Then
            Dim commonWinner As Integer = CInt(If(common("winnerTeam"), 0))
            data.WinnerTeam = commonWinner
            ' A team of 0 never counts as a win. Without a common section, Win keeps its default.
            data.Win = If(squadTeam <> 0 AndAlso squadTeam = commonWinner, 1, 0)
        End If

        Return data
    End Function

    Private Shared Function ExtractPlayerStats(stats As JObject) As BattlePlayerData
        Dim radio As Integer = CInt(If(stats("damageAssistedRadio"), 0))
        Dim track As Integer = CInt(If(stats("damageAssistedTrack"), 0))
        Dim stun As Integer = CInt(If(stats("damageAssistedStun"), 0))
        Return New BattlePlayerData With {
            .DamageDealt = CInt(If(stats("damageDealt"), 0)),
            .AssistedDamage = radio + track + stun,
            .AssistedRadio = radio,
            .AssistedTrack = track,
            .AssistedStun = stun,
            .Kills = CInt(If(stats("kills"), 0)),
            .Team = CInt(If(stats("team"), 0))
        }
    End Function

    Private Shared Function ExtractVehicleCredits(vehicleStats As JObject) As (Credits As Integer, AfterShell As Integer)
        ' Costs are the three cost arrays plus repair. After-cost credits never go below 0, while
        ' Credits stays as read: 10000 earned against 12500 costs gives (10000, 0), and 30000
        ' against 15000 gives (30000, 15000).
        Dim credits As Integer = CInt(If(vehicleStats("credits"), 0))
        ' Сумма автообеспечения, автозагрузки и ремонта, т.е. общие расходы за бой
        Dim shellCosts As Integer = SumIntArray(vehicleStats, "autoEquipBoostersCost") +
                                     SumIntArray(vehicleStats, "autoEquipCost") +
                                     SumIntArray(vehicleStats, "autoLoadCost") +
                                     CInt(If(vehicleStats("repair"), 0))
        ' Возвращаем сумму кредитов за вычетом общих расходов
        Return (credits, Math.Max(0, credits - shellCosts))
    End Function

    Private Shared Function SumIntArray(obj As JObject, key As String) As Integer
        ' A missing key or a value that is not an array adds 0, and so does any element that is
        ' not a number.
        Dim arr As JArray = TryCast(obj(key), JArray)
        If arr Is Nothing Then Return 0
        Dim total As Integer = 0
        For Each item As JToken In arr
            total += If(item.Type = JTokenType.Integer OrElse item.Type = JTokenType.Float, CInt(item), 0)
        Next
        Return total
    End Function

End Class
End Namespace

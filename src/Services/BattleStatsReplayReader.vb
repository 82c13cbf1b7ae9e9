' Reads a binary replay file into a ReplayInfo and turns its JSON blocks into battle statistics.
' GetReplayData checks the four-byte signature and reads a block count. It then reads each
' length-prefixed UTF-8 JSON block: the first is kept whole as EngineData, and later ones are
' reduced to their personal, players, vehicles and common entries in ExtraData.
' IsReplayStatsValid, ExtractBattleStats and ExtractSquadStats each call GetReplayData again, so
' every call reopens the file and sees its current contents. Block parse failures and skipped
' checks are reported through the LogMessage event, while a bad signature, malformed engine data
' or missing solo stats throw.
Imports System.IO
Imports System.Linq
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Services

''' <summary>
''' Bound to one replay path at construction and keeps no other state between calls.
''' </summary>
Public Class BattleStatsReplayReader
    Private ReadOnly _replayPath As String

    ''' <summary>
    ''' Fails fast on a missing file (FileNotFoundException) or a name not ending in .wotreplay,
    ''' compared case-insensitively (ArgumentException). Later reads therefore only have to deal
    ''' with files that existed when the reader was built.
    ''' </summary>
    Public Sub New(replayPath As String)
        If Not File.Exists(replayPath) Then Throw New FileNotFoundException("Replay file not found.", replayPath)
        If Not replayPath.EndsWith(".wotreplay", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Replay must have .wotreplay extension", NameOf(replayPath))
        _replayPath = replayPath
    End Sub

    Public Event LogMessage(message As String)

    ''' <summary>
    ''' The first four bytes every replay must have, compared byte for byte in GetReplayData.
    ''' </summary>
    Private Shared ReadOnly ReplaySignature As Byte() = {&H12, &H32, &H34, &H11}

    ''' <summary>
    ''' Returns EngineData plus one ExtraData entry per block after the first, in file order. An
    ''' entry is Nothing when its JSON failed to parse, and an empty JObject when the block parsed
    ''' but held no recognised data object.
    ''' </summary>
    Public Function GetReplayData() As ReplayInfo
        Dim replayInfo As New ReplayInfo()

        Using fs As New FileStream(_replayPath, FileMode.Open, FileAccess.Read)
            Dim reader As New BinaryReader(fs)

            Dim signature = reader.ReadBytes(4)
            ' Checked before anything else so a non-replay file is rejected before its bytes are
            ' read as counts or lengths.
            If Not signature.SequenceEqual(ReplaySignature) Then Throw New Exception($"File {_replayPath} is not a valid replay")

            ' The count and each block length are Int32 values as BinaryReader reads them. A count
            ' of 0 or less skips the loop, leaving EngineData unset and ExtraData empty.
            Dim blocksCount As Integer = reader.ReadInt32()

            Dim extraDataList As New List(Of JObject)

            For i As Integer = 0 To blocksCount - 1
                Dim length As Integer = reader.ReadInt32()
                ' ReadBytes returns fewer bytes at end of stream instead of throwing, so a
                ' truncated block yields cut-off JSON that then fails to parse.
                Dim dataBytes As Byte() = reader.ReadBytes(length)
                Dim jsonString As String = Encoding.UTF8.GetString(dataBytes)

                ' Block 0 is parsed outside any Try, so malformed engine JSON aborts the whole
                ' read instead of being logged.
                If i = 0 Then
                    replayInfo.EngineData = JToken.Parse(jsonString)
                Else
                    Try
                        Dim tok As JToken = JToken.Parse(jsonString)
                        Dim extractedObj As New JObject()
                        
                        Dim dataObj As JObject = Nothing

                        ' Finds the data object in one of three shapes: the block itself as an
                        ' object, the first element of a top-level array, or the first element of
                        ' a nested first array. For example, [[{...}, ...], ...] selects the inner
                        ' {...}; any other shape leaves dataObj Nothing.
                        Select Case tok.Type
                            Case JTokenType.Object
                                dataObj = DirectCast(tok, JObject)

                            Case JTokenType.Array
                                Dim arr = DirectCast(tok, JArray)
                                If arr.Count > 0 Then
                                    Dim firstElement = arr(0)
                                    If firstElement.Type = JTokenType.Array Then
                                        Dim innerArray = DirectCast(firstElement, JArray)
                                        If innerArray.Count > 0 AndAlso innerArray(0).Type = JTokenType.Object Then
                                            dataObj = DirectCast(innerArray(0), JObject)
                                        End If
                                    ElseIf firstElement.Type = JTokenType.Object Then
                                        dataObj = DirectCast(firstElement, JObject)
                                    End If
                                End If
                        End Select

                        If dataObj IsNot Nothing Then
                            ' Only these four keys are copied, so consumers never see other data
                            ' from the extra blocks. A missing key is left absent rather than set
                            ' to null.
                            Dim keysToExtract As String() = {"personal", "players", "vehicles", "common"}
                            For Each key In keysToExtract
                                Dim val = dataObj.Item(key)
                                If val IsNot Nothing Then extractedObj(key) = val
                            Next
                        End If

                        ' Added even when empty so list positions keep matching block order.
                        extraDataList.Add(extractedObj)

                    Catch ex As Exception
                        RaiseEvent LogMessage($"Failed to parse extra data block #{i}: {ex.Message}")
                        ' A Nothing placeholder marks the failed block; every consumer in this
                        ' class skips Nothing entries.
                        extraDataList.Add(Nothing)
                    End Try
                End If
            Next

            replayInfo.ExtraData = extraDataList
        End Using

        Return replayInfo
    End Function

    ''' <summary>
    ''' Writes EngineData and ExtraData as indented JSON into the application base directory, named
    ''' after the replay file, and logs each path. Nothing entries become JSON null, and any error
    ''' is logged rather than rethrown.
    ''' </summary>
    Private Sub DumpReplayJson(replayData As ReplayInfo)
        Try
            Dim baseName As String = Path.GetFileNameWithoutExtension(_replayPath)
            Dim baseDir As String = AppDomain.CurrentDomain.BaseDirectory
            'Engine Data
            Dim enginePath As String = Path.Combine(baseDir, $"{baseName}_engineData.json")
            Dim engineJson As String = If(replayData.EngineData Is Nothing, "null", replayData.EngineData.ToString(Formatting.Indented))
            File.WriteAllText(enginePath, engineJson, Encoding.UTF8)
            RaiseEvent LogMessage($"[DBG] engineData → {enginePath}")

            'Extra Data
            Dim extraArr As New JArray()
            ' Requires ExtraData to be set; a Nothing list throws here and ends up in the Catch
            ' below.
            For Each obj As JObject In replayData.ExtraData
                extraArr.Add(If(obj Is Nothing, JValue.CreateNull(), DirectCast(obj, JToken)))
            Next

            Dim extraPath As String = Path.Combine(baseDir, $"{baseName}_extraData.json")
            File.WriteAllText(extraPath, JToken.Parse(extraArr.ToString()).ToString(Formatting.Indented), Encoding.UTF8)
            RaiseEvent LogMessage($"[DBG] extraData  → {extraPath}")
        Catch ex As Exception
            RaiseEvent LogMessage($"[DBG] Dump failed: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Rereads the file and checks that the data needed by the chosen extraction is present. Solo
    ''' mode passes as soon as any block has a non-empty personal object. Squad mode needs
    ''' EngineData vehicles and, across all blocks together, at least one players, one vehicles and
    ''' one common entry, which may come from different blocks.
    ''' </summary>
    Public Function IsReplayStatsValid(squadMode As Boolean) As Boolean
        Dim rawReplayData As ReplayInfo = GetReplayData()
        If rawReplayData Is Nothing Then Return False

        If Not squadMode Then
            For Each obj As JObject In rawReplayData.ExtraData
                If obj Is Nothing Then Continue For

                Dim personalToken As JToken = obj("personal")
                ' The TypeOf test also rejects a missing key, because the indexer returns Nothing
                ' for it.
                If TypeOf personalToken Is JObject Then
                    Dim personalObj As JObject = DirectCast(personalToken, JObject)

                    If personalObj.Count > 0 Then
                        Return True
                    End If
                End If
            Next

            RaiseEvent LogMessage("No personal data found, skipping...")
            Return False
        Else
            If rawReplayData.EngineData("vehicles") Is Nothing Then
                RaiseEvent LogMessage("No engine vehicles data, skipping...")
                Return False
            End If

            Dim hasPlayers As Boolean = False
            Dim hasVehicles As Boolean = False
            Dim hasCommon As Boolean = False

            For Each obj As JObject In rawReplayData.ExtraData
                If obj Is Nothing Then Continue For

                If obj("players") IsNot Nothing Then hasPlayers = True
                If obj("vehicles") IsNot Nothing Then hasVehicles = True
                If obj("common") IsNot Nothing Then hasCommon = True
            Next

            If Not hasCommon OrElse Not hasPlayers OrElse Not hasVehicles Then
                RaiseEvent LogMessage("Missing players/vehicles/common data for squad mode, skipping...")
                Return False
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds solo stats from the first block that has a common object and a personal object
    ''' containing a non-avatar object entry. That first entry is taken as the player and the method
    ''' returns at once. Win compares the entry's team with winnerTeam: team 2 with winnerTeam 2
    ''' gives 1, and team 1 gives 0.
    ''' </summary>
    Public Function ExtractBattleStats() As BattleData
        Dim replayData As ReplayInfo = GetReplayData()

        Dim tankName As String = GetTankName(replayData.EngineData)
        Dim mapName As String = CStr(If(replayData.EngineData("mapDisplayName"), "Unknown"))

        For Each obj As JObject In replayData.ExtraData
            If obj Is Nothing Then Continue For

            Dim commonInfo = TryCast(obj("common"), JObject)
            If commonInfo Is Nothing Then Continue For

            ' winnerTeam defaults to 0 when the key is absent.
            Dim winningTeam As Integer = CInt(If(commonInfo("winnerTeam"), 0))
            Dim personalInfo = TryCast(obj("personal"), JObject)
            If personalInfo Is Nothing Then Continue For

            ' Credits come from the avatar child of personal, not from the player entry chosen
            ' below.
            Dim credits As (Integer, Integer) = ExtractAvatarCredits(personalInfo)
            For Each prop As KeyValuePair(Of String, JToken) In personalInfo

                ' avatar is read separately for credits, so it is skipped when picking the player
                ' entry.
                If String.Equals(prop.Key, "avatar", StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim playerObject As JObject = TryCast(prop.Value, JObject)
                If playerObject Is Nothing Then Continue For

                Dim stats = ExtractPlayerStats(playerObject)

                Return New BattleData With {
                    .DamageDealt = stats.DamageDealt,
                    .AssistedDamage = stats.AssistedDamage,
                    .AssistedRadio = stats.AssistedRadio,
                    .AssistedTrack = stats.AssistedTrack,
                    .AssistedStun = stats.AssistedStun,
                    .Kills = stats.Kills,
                    .Win = If(stats.Team = winningTeam, 1, 0),
                    .Map = mapName,
                    .Tank = tankName,
                    .Credits = credits.Item1,
                    .CreditsAfterShellCosts = credits.Item2,
                    .Detailed = New Dictionary(Of String, BattlePlayerData)()
                }
            Next
        Next

        ' Reached when no block yields both common and a usable personal entry, including when
        ' every extra block failed to parse.
        Throw New InvalidOperationException("Unable to extract solo battle stats from replay")
    End Function

    ''' <summary>
    ''' Sums stats for the named squad members. Names are matched case-insensitively against each
    ''' players entry's realName to collect account IDs (the players keys). Those IDs are then
    ''' matched against accountDBID in each vehicles array; each match adds to the totals and fills
    ''' that member's Detailed entry. Blocks are handled in order, so a member counts only if their
    ''' players entry is seen in the same block as the vehicles data or an earlier one.
    ''' </summary>
    Public Function ExtractSquadStats(squadMembers As IEnumerable(Of String)) As BattleData
        Dim replayData As ReplayInfo = GetReplayData()

        Dim mapName As String = CStr(If(replayData.EngineData("mapDisplayName"), "Unknown"))
        Dim vehiclesInfo = TryCast(replayData.EngineData("vehicles"), JObject)

        Dim squadStats As New BattleData With {.Map = mapName}
        ' Duplicate or differently cased names collapse into one entry.
        Dim squadSet As New HashSet(Of String)(squadMembers, StringComparer.OrdinalIgnoreCase)
        Dim squadDbids As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Dim squadTeam As Integer = 0

        For Each obj As JObject In replayData.ExtraData
            If obj Is Nothing Then Continue For

            Dim playersInfo = TryCast(obj("players"), JObject)
            If playersInfo IsNot Nothing Then
                For Each prop As KeyValuePair(Of String, JToken) In playersInfo
                    Dim playerObj = TryCast(prop.Value, JObject)
                    If playerObj IsNot Nothing Then
                        ' A missing realName becomes an empty string, which matches only if the
                        ' squad list contains an empty name.
                        Dim realName As String = CStr(If(playerObj("realName"), ""))
                        If squadSet.Contains(realName) Then
                            squadDbids.Add(prop.Key)

                            ' Detailed is keyed by account ID and starts with just the name; the
                            ' vehicles and personal passes fill in the rest.
                            squadStats.Detailed(prop.Key) = New BattlePlayerData With {
                                        .Name = realName
                                    }
                        End If
                    End If
                Next

            End If

            Dim vehiclesInfoData = TryCast(obj("vehicles"), JObject)
            If vehiclesInfoData IsNot Nothing Then
                ' Each key maps to an array of result objects and is also passed as the vehicle ID
                ' to GetTankFromVehicleInfo.
                For Each teamProp As KeyValuePair(Of String, JToken) In vehiclesInfoData
                    Dim vehiclesArr = TryCast(teamProp.Value, JArray)
                    If vehiclesArr IsNot Nothing Then
                        For Each vehicleItem As JToken In vehiclesArr
                            Dim vehicleObj = TryCast(vehicleItem, JObject)
                            If vehicleObj IsNot Nothing Then
                                Dim dbid As String = CStr(If(vehicleObj("accountDBID"), ""))

                                If squadDbids.Contains(dbid) Then
                                    Dim stats = ExtractPlayerStats(vehicleObj)

                                    squadStats.DamageDealt += stats.DamageDealt
                                    squadStats.AssistedDamage += stats.AssistedDamage
                                    squadStats.AssistedRadio += stats.AssistedRadio
                                    squadStats.AssistedTrack += stats.AssistedTrack
                                    squadStats.AssistedStun += stats.AssistedStun
                                    squadStats.Kills += stats.Kills
                                    squadStats.Credits += stats.Credits
                                    squadStats.CreditsAfterShellCosts += stats.CreditsAfterShellCosts

                                    ' Overwritten by each matched vehicle, so the last match
                                    ' decides the team used for Win.
                                    squadTeam = stats.Team

                                    If squadStats.Detailed.ContainsKey(dbid) Then
                                        With squadStats.Detailed(dbid)
                                            .DamageDealt = stats.DamageDealt
                                            .AssistedDamage = stats.AssistedDamage
                                            .AssistedRadio = stats.AssistedRadio
                                            .AssistedTrack = stats.AssistedTrack
                                            .AssistedStun = stats.AssistedStun
                                            .Kills = stats.Kills
                                            .Team = stats.Team
                                            ' Looked up in EngineData vehicles, which was read
                                            ' once before the loop; if that is Nothing, the tank
                                            ' is Unknown.
                                            .Tank = GetTankFromVehicleInfo(vehiclesInfo, teamProp.Key)
                                            .Credits = stats.Credits
                                            .CreditsAfterShellCosts = stats.CreditsAfterShellCosts
                                        End With
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            Dim personalInfoData = TryCast(obj("personal"), JObject)
            If personalInfoData IsNot Nothing Then
                For Each prop As KeyValuePair(Of String, JToken) In personalInfoData
                    If String.Equals(prop.Key, "avatar", StringComparison.OrdinalIgnoreCase) Then Continue For

                    ' Each member's credits come from their own avatar object within personal,
                    ' keyed by account ID. They are added to both the member's entry and the
                    ' totals.
                    If squadDbids.Contains(prop.Key) Then
                        Dim playerObj = TryCast(prop.Value, JObject)
                        If playerObj IsNot Nothing Then
                            Dim credits As (Integer, Integer) = ExtractAvatarCredits(playerObj)
                            If squadStats.Detailed.ContainsKey(prop.Key) Then
                                squadStats.Detailed(prop.Key).Credits = credits.Item1
                                squadStats.Detailed(prop.Key).CreditsAfterShellCosts = credits.Item2
                                squadStats.Credits += credits.Item1
                                squadStats.CreditsAfterShellCosts += credits.Item2
                            End If
                        End If
                    End If
                Next
            End If

            Dim commonInfo = TryCast(obj("common"), JObject)
            If commonInfo IsNot Nothing Then
                Dim commonWinningTeam As Integer = CInt(If(commonInfo("winnerTeam"), 0))
                ' Recomputed for each block that has common, using the team seen so far. squadTeam
                ' 0 (no vehicle matched yet) gives 0; squadTeam 1 with winnerTeam 1 gives Win 1.
                squadStats.Win = If(squadTeam <> 0 AndAlso squadTeam = commonWinningTeam, 1, 0)
            End If
        Next

        Return squadStats
    End Function

    ''' <summary>
    ''' Missing fields count as 0. AssistedDamage is the sum of radio, track and stun, so 300 + 150
    ''' + 50 gives 500. Credits are not read here.
    ''' </summary>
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

    ''' <summary>
    ''' Returns (credits, creditsAfterShellCosts) from the avatar child, or (0, 0) when there is no
    ''' avatar object; each missing field alone is 0.
    ''' </summary>
    Private Shared Function ExtractAvatarCredits(personalData As JObject) As (Integer, Integer)
        Dim avatarPersonalData As JObject = TryCast(personalData("avatar"), JObject)
        If avatarPersonalData Is Nothing Then Return (0, 0)

        Return (CInt(If(avatarPersonalData("credits"), 0)),
                CInt(If(avatarPersonalData("creditsAfterShellCosts"), 0)))
    End Function

    ''' <summary>
    ''' Drops everything up to and including the first underscore, then turns remaining underscores
    ''' into spaces, so ab-cd_Tank_Name becomes Tank Name. Without an underscore only the
    ''' replacement applies, and a missing key gives Unknown.
    ''' </summary>
    Private Shared Function GetTankName(engineData As JToken) As String
        Dim playerVehicle As String = CStr(If(engineData("playerVehicle"), "Unknown"))
        Dim underscoreIndex As Integer = playerVehicle.IndexOf("_"c)
        If underscoreIndex >= 0 Then Return playerVehicle.Substring(underscoreIndex + 1).Replace("_", " ")

        Return playerVehicle.Replace("_", " ")
    End Function

    ''' <summary>
    ''' Applies the same trimming as GetTankName to the entry's vehicleType. A missing vehicles
    ''' object, entry or type returns Unknown before any trimming.
    ''' </summary>
    Private Shared Function GetTankFromVehicleInfo(vehiclesInfo As JObject, vehicleId As String) As String
        If vehiclesInfo Is Nothing Then Return "Unknown"

        Dim vehicleObj As JObject = TryCast(vehiclesInfo(vehicleId), JObject)
        If vehicleObj Is Nothing Then Return "Unknown"

        Dim vehicleType As String = CStr(If(vehicleObj("vehicleType"), "Unknown"))
        If vehicleType = "Unknown" Then Return "Unknown"

        Dim underscoreIndex As Integer = vehicleType.IndexOf("_"c)
        If underscoreIndex >= 0 Then Return vehicleType.Substring(underscoreIndex + 1).Replace("_", " ")

        Return vehicleType.Replace("_", " ")
    End Function

End Class
End Namespace

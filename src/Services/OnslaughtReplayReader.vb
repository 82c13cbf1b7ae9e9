Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Services

''' <summary>
''' Replay-file based version of the Onslaught (Clash) stats reader.
''' ---------------------------------------------------------------
''' 1.  Uses <br/>
'''     • <c>BinaryReader</c> to collect <i>all</i> length-prefixed data blocks from the replay.<br/>
'''     • <c>Newtonsoft.Json</c> to interpret <u>only the <b>very first</b> block</u> (-→ engineData) and <u>every subsequent block</u> (-→ extraData).<br/>
''' 2.  Provides helper methods:<br/>
'''     <b>GetReplayData()</b><br/>
'''     <b>IsOnslaughtGame()</b><br/>
'''     <b>IsReplayStatsValid()</b><br/>
'''     <b>ExtractBattleStats()</b><br/>
''' All of them surface progress / warnings through the <c>LogMessage</c> event so the UI can update in real-time.
''' </summary>
Public Class OnslaughtReplayReader
    Private ReadOnly _replayPath As String
    Private _config As Comp7Config
    ''' <summary>
    ''' Every replay must start with these four bytes, compared byte for byte in GetReplayData.
    ''' </summary>
    Private Shared ReadOnly ReplaySignature As Byte() = {18, 50, 52, 17}

    ''' <summary>
    ''' Creates the reader.  Fails fast when the replay file is invalid.
    ''' </summary>
    ''' <exception cref="FileNotFoundException">Replay file missing.</exception>
    ''' <exception cref="ArgumentException">Wrong file extension.</exception>
    Public Sub New(replayPath As String, config As Comp7Config)
        _replayPath = replayPath
        _config = config

        ' Existence is checked before the extension. A missing file with a wrong extension
        ' therefore throws FileNotFoundException.
        If Not File.Exists(_replayPath) Then
            Throw New FileNotFoundException("Replay file not found.", _replayPath)
        End If

        If Not _replayPath.EndsWith(".wotreplay", StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("Replay must have wotreplay extension", NameOf(replayPath))
        End If
    End Sub

    Public ReadOnly Property Config As Comp7Config
        Get
            Return _config
        End Get
    End Property

    ''' <summary>
    ''' Streams the whole replay and turns each binary block into JSON.
    ''' <br/>∙ First block → <c>EngineData</c><br/>
    ''' ∙ Remaining blocks → <c>ExtraData</c> (list keeps 1-to-1 index semantics).<br/>
    ''' Emits progress/warnings via <c>LogMessage</c>.
    ''' </summary>
    ''' <remarks>
    ''' The replay format (as far as we could reverse-engineer it) looks like:<br/>
    ''' ┌─ 4 byte magic<br/>
    ''' ├─ Int32 LE  blockCount<br/>
    ''' └─ blockCount × ( Int32 LE length + length bytes of UTF-8 JSON )
    ''' </remarks>
    Public Function GetReplayData() As ReplayInfo
        Dim result As New ReplayInfo()

        ' Each call reopens and parses the whole file. IsReplayStatsValid reads it twice, once
        ' directly and once through IsOnslaughtGame.
        Using fs As New FileStream(_replayPath, FileMode.Open, FileAccess.Read)
            Dim reader As New BinaryReader(fs)
            ' --- check magic ----------------------------------------------------
            Dim fileSignature = reader.ReadBytes(4)
            ' ReadBytes returns fewer bytes on a file shorter than four bytes. The comparison then
            ' fails and the call throws.
            If Not fileSignature.SequenceEqual(ReplaySignature) Then
                Throw New Exception("File " & _replayPath & " is not a valid replay")
            End If

            ' --- number of JSON blocks -----------------------------------------
            Dim blockCount = reader.ReadInt32()
            ' BinaryReader reads Int32 little-endian. A count of zero or less skips the loop, so
            ' EngineData stays unset and ExtraData is empty.
            RaiseLog("Block count: " & blockCount)

            Dim extraDataList As New List(Of JObject)()

            For index As Integer = 0 To blockCount - 1
                ' A negative size makes ReadBytes throw. A truncated file returns a short array,
                ' which usually fails to parse.
                Dim blockSize = reader.ReadInt32()
                Dim blockBytes = reader.ReadBytes(blockSize)
                Dim jsonString = System.Text.Encoding.UTF8.GetString(blockBytes)

                RaiseLog("Reading block #" & index & " with size " & blockSize)

                ' The first block is parsed outside the Try. A bad engine block therefore aborts
                ' the whole read, while a bad extra block is only logged.
                If index = 0 Then
                    ' First block ------------------------------------------------
                    result.EngineData = JToken.Parse(jsonString)
                Else
                    ' Extra telemetry block -------------------------------------
                    Try
                        Dim rawToken = JToken.Parse(jsonString)
                        Dim filtered As New JObject()

                        ' ── 1) Bestimme das echte Flat-Objekt ─────────────────────────
                        Dim flatObj As JObject = Nothing

                        ' Accepts an object, [ {flat}, … ] or [ [ {flat} ] ]. Only the first
                        ' element of an array is looked at.
                        Select Case rawToken.Type
                            Case JTokenType.Object
                                flatObj = DirectCast(rawToken, JObject)

                            Case JTokenType.Array
                                Dim arr = DirectCast(rawToken, JArray)
                                If arr.Count > 0 Then
                                    ' Neuer Replay-Fall: [ [ {flat} ] ]
                                    Dim first = arr(0)
                                    If first.Type = JTokenType.Array Then
                                        ' inneres Array auspacken
                                        Dim inner = DirectCast(first, JArray)
                                        If inner.Count > 0 AndAlso inner(0).Type = JTokenType.Object Then
                                            flatObj = DirectCast(inner(0), JObject)
                                        End If
                                    ElseIf first.Type = JTokenType.Object Then
                                        ' Classic: [ {flat} , ... ]
                                        flatObj = DirectCast(first, JObject)
                                    End If
                                End If

                            Case Else
                                ' anderes JTokenType (String, Zahl …) ignorieren
                        End Select

                        ' ── 2) Filtere die benötigten Kategorien ────────────────────
                        If flatObj IsNot Nothing Then
                            ' Only these four top-level keys survive. Anything else in the block
                            ' is dropped.
                            For Each cat In {"personal", "players", "vehicles", "common"}
                                Dim [sub] = flatObj(cat)
                                If [sub] IsNot Nothing Then filtered(cat) = [sub]
                            Next
                        End If

                        ' ── 3) Ergebnis speichern (auch wenn komplett leer) ─────────
                        extraDataList.Add(filtered)

                    Catch ex As Exception
                        RaiseLog("Failed to parse extra data block #" & index & ": " & ex.Message)
                        ' The Nothing placeholder keeps positions aligned: ExtraData(i) always
                        ' comes from block i+1.
                        extraDataList.Add(Nothing)
                    End Try
                End If
            Next

            result.ExtraData = extraDataList
        End Using

        Return result
    End Function


    ''' <summary>
    ''' materialize <c>GetReplayData()</c> to disk.
    ''' <list type="bullet">
    '''   <item>Hauptdatei <c>…_engineData.json</c> – enthält den ersten JSON-Block (EngineData)</item>
    '''   <item>Nebendatei <c>…_extraData.json</c> – enthält ein JSON-Array.<br/>
    '''        Jeder Extra-Block landet so, wie er übergeben wurde, im Array;
    '''        nicht geparste Blöcke werden als null geschrieben.</item>
    ''' </list>
    ''' Beide Dateien werden im Ordner der EXE abgelegt.
    ''' </summary>
    Private Sub DumpReplayJson(replayData As ReplayInfo)
        ' Any failure is only logged, so dumping never interrupts the caller.
        Try
            ' ---------- Pfade zusammenbauen ----------
            Dim baseName As String = IO.Path.GetFileNameWithoutExtension(_replayPath) ' Name ohne .wotreplay
            Dim folder As String = AppDomain.CurrentDomain.BaseDirectory ' gleicher Ordner wie EXE

            ' Dumps are named after the replay, so dumping the same replay again overwrites the
            ' earlier files.
            Dim fileNameEngine As String = IO.Path.Combine(folder, baseName & "_engineData.json")
            Dim fileNameExtra As String = IO.Path.Combine(folder, baseName & "_extraData.json")

            ' ---------- EngineData ----------
            File.WriteAllText(
                fileNameEngine,
                If(replayData.EngineData Is Nothing, "null", replayData.EngineData.ToString(Formatting.Indented)),
                Text.Encoding.UTF8
            )
            RaiseLog("[DBG] engineData → " & fileNameEngine)

            ' ---------- ExtraData ----------
            Dim extraArray As New JArray()
            For Each obj In replayData.ExtraData
                ' Nothing becomes JSON null so array positions still match the blocks.
                extraArray.Add(If(obj Is Nothing, JValue.CreateNull(), obj))
            Next

            File.WriteAllText(
                fileNameExtra,
                extraArray.ToString(Formatting.Indented),
                Text.Encoding.UTF8
            )
            RaiseLog("[DBG] extraData  → " & fileNameExtra)

        Catch ex As Exception
            RaiseLog("[DBG] Dump failed: " & ex.Message)
        End Try
    End Sub


    ''' <summary>Checks if the replay has hints that it is a comp7 game.</summary>
    Public Function IsOnslaughtGame() As Boolean
        Dim replayData = GetReplayData()
        If replayData.EngineData("gameplayID") IsNot Nothing Then
            ' The comparison with "comp7" ignores case.
            Return String.Equals(replayData.EngineData.Value(Of String)("gameplayID"), "comp7", StringComparison.OrdinalIgnoreCase)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Lightweight sanity-check: Makes sure it's a onslaught replay and that the self stats are not empty.
    ''' </summary>
    Public Function IsReplayStatsValid() As Boolean
        Dim replayData = GetReplayData()

        If Not IsOnslaughtGame() Then Return False
        ' The count includes Nothing placeholders and empty filtered blocks. True therefore does
        ' not guarantee that ExtractBattleStats finds an avatar.
        Return replayData.ExtraData IsNot Nothing AndAlso replayData.ExtraData.Count > 0
    End Function

    ''' <summary>
    ''' Extracts all relevant data (player's stats) from the replay.
    ''' </summary>
    ''' <returns>Populated <c>OnslaughtHistoryItem</c>.</returns>
    Public Function ExtractBattleStats() As OnslaughtHistoryItem
        Dim replayData = GetReplayData()

        Dim tank As String = ""
        Dim map As String = "Unknown"

        ' ---------- playerVehicle ----------
        If replayData.EngineData("playerVehicle") IsNot Nothing Then
            tank = CStr(replayData.EngineData("playerVehicle"))
        End If
        ' Drops everything up to the first underscore, then turns the remaining underscores into
        ' spaces, e.g. "x_ab_cd" → "ab cd". Without playerVehicle the name stays "".
        Dim index As Integer = tank.IndexOf("_"c)
        Dim tankName = If(index >= 0, tank.Substring(index + 1), tank)
        tankName = tankName.Replace("_", " ")

        ' ---------- mapDisplayName ----------
        If replayData.EngineData("mapDisplayName") IsNot Nothing Then
            map = CStr(replayData.EngineData("mapDisplayName"))
        End If


        ' Replaces the config passed to the constructor, so Config reflects this replay's rank
        ' table afterwards.
        Dim ranksConfig As JObject = DirectCast(DirectCast(replayData.EngineData("serverSettings"), JObject)("comp7_ranks_config"), JObject)
        Me.RaiseLog(ranksConfig.ToString)
        _config = New Comp7Config(ranksConfig)

        ' ---------- Spieler-Stats suchen ----------
        If replayData.ExtraData IsNot Nothing AndAlso replayData.ExtraData.Count > 0 Then
            ' Iteriere alle ExtraData-Blöcke, bis wir einen mit personal.avatar finden
            For Each block As JObject In replayData.ExtraData
                ' The first block that has personal.avatar wins. Later blocks are not read. A block
                ' that failed to parse is a Nothing placeholder.
                If block Is Nothing Then Continue For
                Dim personal As JObject = Nothing
                If block("personal") IsNot Nothing Then
                    personal = CType(block("personal"), JObject)
                End If
                If personal Is Nothing Then Continue For

                Dim avatar As JObject = Nothing
                If personal("avatar") IsNot Nothing Then
                    avatar = CType(personal("avatar"), JObject)
                End If
                If avatar Is Nothing Then Continue For

                ' Punkte-Daten
                Dim delta As Integer = CInt(avatar("comp7RatingDelta"))
                ' Points stores rating plus delta: comp7Rating 1200 with delta 25 gives 1225.
                Dim points As Integer = CInt(avatar("comp7Rating"))
                Dim rank As JArray = CType(avatar("comp7Rank"), JArray)
                ' comp7Rank is [rankId, divisionIndex], the pair GetCurrentRating matches on.
                Dim rankId As Integer = CInt(rank(0))
                Dim divisionIndex As Integer = CInt(rank(1))

                ' Objekt zusammenbauen
                Dim battleResult As New OnslaughtHistoryItem() With {
                    .Tank = tankName,
                    .Map = map,
                    .Points = points + delta,
                    .Delta = delta,
                    .RankId = rankId,
                    .DivisionIndex = divisionIndex
                }
                Return battleResult
            Next
        End If

        ' Wenn wir hier ankommen, kein Avatar-Block gefunden
        Throw New InvalidOperationException("Unable to extract battle stats from replay")
    End Function

    ' --- Events für Logging an das UI ---
    Public Event LogMessage(message As String)

    ''' <summary>Raises the LogMessage event to write in the tracker log.</summary>
    Public Sub RaiseLog(message As String)
        ' With no handler attached, RaiseEvent does nothing.
        RaiseEvent LogMessage(message)
    End Sub
End Class
End Namespace

Imports System.IO
Imports System.Text
Imports Newtonsoft.Json.Linq

Namespace Services

''' <summary>
''' Legacy reader based on the in-game result <b>JSON file</b> (classic "stat"
'''  JSON dump).  Prefer the <c>OnslaughtReplayReader</c> for new code.
''' </summary>
Public Class OnslaughtJsonReader
    Private ReadOnly _jsonPath As String

    ''' <summary>
    ''' Creates the reader and validates that the JSON file exists.
    ''' </summary>
    ''' <param name="jsonPath">Path to the *.json result file.</param>
    Public Sub New(jsonPath As String)
        ' Existence is checked only here. Every method rereads the file, so a later deletion shows
        ' up as False in the two checks and as an exception in ExtractBattleStats.
        If Not File.Exists(jsonPath) Then
            Throw New FileNotFoundException("Battle stats JSON file not found.", jsonPath)
        End If
        _jsonPath = jsonPath
    End Sub

    ''' <summary>Reads the entire JSON file and parses it into <c>JObject</c>.</summary>
    Private Function ReadJson() As JObject
        Dim jsonString = File.ReadAllText(_jsonPath, Encoding.UTF8)
        Return JObject.Parse(jsonString)
    End Function

    ''' <summary>
    ''' Check whether we are dealing with an <b>Onslaught</b> battle,
    ''' it checks bonus type flag 43 or 47.
    ''' </summary>
    ''' <returns><c>True</c> if onslaught battle, else <c>False</c>.</returns>
    Public Function IsOnslaughtBattle() As Boolean
        Try
            Dim root = ReadJson()
            ' A missing bonus_type becomes -1, which never matches. A non-numeric value throws and
            ' is caught as False.
            Dim bType As Integer = CInt(If(root("bonus_type"), -1))
            ' These are the same two values IsStatsValid accepts. Keep both lists in sync.
            Return bType = 43 OrElse bType = 47
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Light-weight existence check for the vital Comp-7 rating values.
    ''' Reports through the <c>LogMessage</c> event for easy debugging.
    ''' </summary>
    ''' <returns><c>True</c> if stat is valid</returns>
    Public Function IsStatsValid() As Boolean
        Try
            Dim root = ReadJson()
            Dim bType As Integer = CInt(If(root("bonus_type"), -1))
            Select Case bType
                Case 43, 47
                    Dim result = TryCast(root("result"), JObject)
                    If result Is Nothing Then
                        RaiseEvent LogMessage("JSON has no 'result' section, skipping...")
                        Return False
                    End If

                    Dim personal = TryCast(result("personal"), JObject)
                    If personal Is Nothing Then
                        RaiseEvent LogMessage("No personal data found, skipping...")
                        Return False
                    End If

                    Dim avatar = TryCast(personal("avatar"), JObject)
                    ' Only comp7Rating is required here. Delta and rank default in
                    ' ExtractBattleStats when absent.
                    If avatar IsNot Nothing AndAlso avatar("comp7Rating") IsNot Nothing Then
                        Return True
                    Else
                        RaiseEvent LogMessage("No comp7 rating data found, skipping...")
                        Return False
                    End If

                Case Else
                    RaiseEvent LogMessage("Not an Onslaught battle (bonus_type=" & bType & "), skipping...")
                    Return False
            End Select

        Catch ex As Exception
            RaiseEvent LogMessage("Failed to validate JSON: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Pulls the numbers we care about out of the result JSON.
    ''' </summary>
    ''' <returns>A filled-in <c>OnslaughtHistoryItem</c>.</returns>
    ''' <exception cref="InvalidOperationException">Whenever the JSON tree is missing the required paths.</exception>
    Public Function ExtractBattleStats() As OnslaughtHistoryItem
        Dim root = ReadJson()

        ' Missing names become "Unknown". The vehicle name is used as stored, without the replay
        ' reader's reformatting.
        Dim mapName As String = CStr(If(root("map_name"), CType("Unknown", JToken)))
        Dim vehicleName As String = CStr(If(root("vehicle_name"), CType("Unknown", JToken)))

        Dim result = TryCast(root("result"), JObject)
        If result Is Nothing Then
            Throw New InvalidOperationException("JSON has no 'result' section")
        End If

        Dim personal = TryCast(result("personal"), JObject)
        If personal Is Nothing Then
            Throw New InvalidOperationException("No personal data in JSON")
        End If

        Dim avatar = TryCast(personal("avatar"), JObject)
        If avatar Is Nothing Then
            Throw New InvalidOperationException("No personal.avatar in JSON")
        End If

        ' Missing values count as 0. Points is rating plus delta: 1500 and -20 give 1480.
        Dim rating = CInt(If(avatar("comp7Rating"), CType(0, JToken)))
        Dim delta = CInt(If(avatar("comp7RatingDelta"), CType(0, JToken)))

        Dim baseRank = 0
        Dim divisionIndex = 0

        Dim rankArr = TryCast(avatar("comp7Rank"), JArray)
        ' A rank array shorter than two entries leaves rank and division at 0.
        If rankArr IsNot Nothing AndAlso rankArr.Count >= 2 Then
            baseRank = CInt(rankArr(0))
            divisionIndex = CInt(rankArr(1))
        End If

        Return New OnslaughtHistoryItem() With {
            .Tank = vehicleName,
            .Map = mapName,
            .Points = rating + delta,
            .Delta = delta,
            .RankId = baseRank,
            .DivisionIndex = divisionIndex,
            .QualActive = CBool(If(avatar("comp7QualActive"), CType(False, JToken)))
        }
    End Function

    ''' <summary>
    ''' Raised only by IsStatsValid.
    ''' </summary>
    Public Event LogMessage(message As String)

End Class
End Namespace

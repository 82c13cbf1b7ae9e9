' Connects a replay file to the stats upload. Each validate or extract call builds a fresh
' BattleStatsReplayReader for the stored path and runs the solo or squad method chosen by the mode
' and member list fixed at construction. UploadBattle posts the resulting BattleData as JSON with
' a bearer token. ValidateStats can be checked before ExtractStats, because solo extraction throws
' instead of returning partial data.
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports WotStreamPlus.Services
Imports Newtonsoft.Json

Namespace Services

    Public Class BattleStatsUploader
        Private ReadOnly _authToken As String
        Private ReadOnly _replayPath As String
        Private ReadOnly _squadMode As Boolean
        Private ReadOnly _squadMembers As IEnumerable(Of String)
        Private ReadOnly _uploadReplay As Boolean

        Public Event LogMessage(message As String)

        Public Sub New(authToken As String, replayPath As String, squadMode As Boolean, squadMembers As IEnumerable(Of String), uploadReplay As Boolean)
            _authToken = authToken
            _replayPath = replayPath
            _squadMode = squadMode
            _squadMembers = squadMembers
            _uploadReplay = uploadReplay
        End Sub
        ''' <summary>
        ''' A new reader is built on each call, so a missing or wrongly named file throws from its
        ''' constructor instead of returning False.
        ''' </summary>
        Public Function ValidateStats() As Boolean
            Dim replayStats As New BattleStatsReplayReader(_replayPath)
            Return replayStats.IsReplayStatsValid(_squadMode)
        End Function

        Public Function ExtractStats() As BattleData
            Dim replayStats As New BattleStatsReplayReader(_replayPath)
            ' Squad mode returns totals even when no member matched, while solo mode throws if no
            ' player entry is found.
            Dim stats = If(_squadMode, replayStats.ExtractSquadStats(_squadMembers), replayStats.ExtractBattleStats())
            RaiseEvent LogMessage("Stats extracted from replay successfully")
            Return stats
        End Function

        Public Sub UploadBattle(battleStats As BattleData)
            Try
                RaiseEvent LogMessage("Uploading battle stats")

                ' Sets the process-wide allowed protocols, which affects every later connection in
                ' the process, not just this request.
                ServicePointManager.SecurityProtocol =
                    SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or
                    SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls13
                Using client As New HttpClient()
                    client.DefaultRequestHeaders.Accept.Clear()
                    client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                    client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", _authToken)

                    ' Wrapped so the request body is an object with a single battleData property.
                    Dim requestData = New With {.battleData = battleStats}
                    Dim jsonContent = JsonConvert.SerializeObject(requestData)
                    Dim content = New StringContent(jsonContent, Encoding.UTF8, "application/json")

                    Dim apiUrl = WotService.ResolveBaseUrl("https://stats-api.example") & "/api/battle-data"
                    ' Blocks on the async calls, so network failures arrive as an
                    ' AggregateException and are handled by the Catch below.
                    Dim response = client.PostAsync(apiUrl, content).Result
                    Dim responseContent = response.Content.ReadAsStringAsync().Result

                    If Not response.IsSuccessStatusCode Then
                        Dim errorMessage = $"Failed to upload battle stats (Status: {response.StatusCode}). Response: {responseContent}"
                        RaiseEvent LogMessage(errorMessage)
                        ' A non-success status is logged with the response body and thrown. The
                        ' outer Catch logs it again and rethrows, so callers get the exception and
                        ' two log lines.
                        Throw New HttpRequestException(errorMessage)
                    Else
                        RaiseEvent LogMessage("Battle stats uploaded successfully")
                    End If
                End Using
            Catch ex As Exception
                RaiseEvent LogMessage($"Battle upload error: {ex.Message}")
                Throw
            End Try
        End Sub

    End Class
End Namespace

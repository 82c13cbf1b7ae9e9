' Holds the settings, round results and summed battle statistics for a contest between two sides
' of players, and saves them as JSON. VersusConfigStore.Save flattens a VersusConfig into
' VersusSaveData, writing enums as integers, and writes it to versus-config.json in
' AppPaths.WritableDir. Load returns Nothing when that file is missing or cannot be read or
' parsed, so callers must fall back to their own defaults. VersusRule only turns its field list
' into display text. VersusAggStats builds totals through repeated calls to Accumulate.
Namespace Services

    Public Class VersusRule
        Public Property Fields As New List(Of VersusField)()

        ''' <summary>
        ''' Looks up a localized label for each known field in the resources. Any other value falls
        ''' back to the enum's own name through ToString.
        ''' </summary>
        Public Shared Function GetFieldDisplayName(f As VersusField) As String
            Select Case f
                Case VersusField.DamageDealt : Return My.Resources.Strings.Versus_Field_Damage
                Case VersusField.AssistedDamage : Return My.Resources.Strings.Versus_Field_Assisted
                Case VersusField.AssistedRadio : Return My.Resources.Strings.Versus_Field_Radio
                Case VersusField.AssistedTrack : Return My.Resources.Strings.Versus_Field_Track
                Case VersusField.AssistedStun : Return My.Resources.Strings.Versus_Field_Stun
                Case VersusField.Kills : Return My.Resources.Strings.Versus_Field_Kills
                Case VersusField.Credits : Return My.Resources.Strings.Versus_Field_Credits
                Case VersusField.CreditsAfterShellCosts : Return My.Resources.Strings.Versus_Field_NetCredits
                Case VersusField.BattleWin : Return My.Resources.Strings.Versus_Field_Win
                Case Else : Return f.ToString()
            End Select
        End Function

        ''' <summary>
        ''' A rule with no fields shows "(empty)". Fields {DamageDealt, Kills} produce the damage
        ''' label, then " + ", then the kills label.
        ''' </summary>
        Public Function GetDisplayText() As String
            If Fields.Count = 0 Then Return "(empty)"
            Return String.Join(" + ", Fields.Select(Function(f) GetFieldDisplayName(f)))
        End Function
    End Class

    ''' <summary>
    ''' WotInstallPath, PollInterval and MaxRetries have no matching property in VersusSaveData, so
    ''' Save does not write them.
    ''' </summary>
    Public Class VersusConfig
        Public Property WotInstallPath As String = String.Empty
        Public Property Mode As VersusMode = VersusMode.PlayerVsPlayer
        Public Property SideAPlayers As New List(Of String)()
        Public Property SideBPlayers As New List(Of String)()
        Public Property Rules As New List(Of VersusRule)()
        Public Property UsePoints As Boolean = False
        Public Property KillMultiplier As Double = 1.0
        Public Property WinMultiplier As Double = 1.0
        Public Property BestOfN As Integer = 3
        Public Property PollInterval As Double = 15
        Public Property MaxRetries As Integer = 16
        Public Property SideAName As String = "Side A"
        Public Property SideBName As String = "Side B"
        Public Property FontFamily As String = ""
        Public Property FontSize As Integer = 0
    End Class

    Public Class VersusRoundResult
        Public Property MapName As String = String.Empty
        Public Property SideAScore As Double
        Public Property SideBScore As Double
        ''' <summary>
        ''' Stays VersusSide.None until a winner is assigned.
        ''' </summary>
        Public Property Winner As VersusSide = VersusSide.None
        Public Property SideAWins As Integer
        Public Property SideBWins As Integer
    End Class

    Public Class VersusAggStats
        Public Property DamageDealt As Long
        Public Property AssistedDamage As Long
        Public Property AssistedRadio As Long
        Public Property AssistedTrack As Long
        Public Property AssistedStun As Long
        Public Property Kills As Integer
        Public Property Credits As Long
        Public Property CreditsAfterShellCosts As Long
        Public Property BattleWin As Integer
        Public Property HasData As Boolean

        ''' <summary>
        ''' Adds the player's counters onto the running totals, so repeated calls sum across players
        ''' or battles.
        ''' </summary>
        Public Sub Accumulate(pd As BattlePlayerData, win As Integer)
            DamageDealt += pd.DamageDealt
            AssistedDamage += pd.AssistedDamage
            AssistedRadio += pd.AssistedRadio
            AssistedTrack += pd.AssistedTrack
            AssistedStun += pd.AssistedStun
            Kills += pd.Kills
            Credits += pd.Credits
            CreditsAfterShellCosts += pd.CreditsAfterShellCosts
            ' Only the first call sets BattleWin, because HasData becomes True right after it. For
            ' example, calls with win 1 and then win 0 leave BattleWin at 1.
            If Not HasData Then BattleWin = win
            HasData = True
        End Sub
    End Class

    ' Serialization
    Public Class VersusRuleSave
        ''' <summary>
        ''' Holds the fields as their integer enum values, as Save produces them with CInt. The
        ''' order of the rule's fields is kept.
        ''' </summary>
        Public Property Fields As New List(Of Integer)()
    End Class

    Public Class VersusSaveData
        ''' <summary>
        ''' Stores the enum as an integer. Loaded data must be cast back to VersusMode.
        ''' </summary>
        Public Property Mode As Integer = 0
        Public Property SideAPlayers As New List(Of String)()
        Public Property SideBPlayers As New List(Of String)()
        Public Property Rules As New List(Of VersusRuleSave)()
        Public Property UsePoints As Boolean = False
        Public Property KillMultiplier As Double = 1.0
        Public Property WinMultiplier As Double = 1.0
        Public Property BestOfN As Integer = 3
        ''' <summary>
        ''' Not part of VersusConfig. Save receives it as a separate argument.
        ''' </summary>
        Public Property OutputMode As Integer = 1
        Public Property SideAName As String = "Side A"
        Public Property SideBName As String = "Side B"
        Public Property FontFamily As String = ""
        Public Property FontSize As Integer = 0
    End Class

    Friend NotInheritable Class VersusConfigStore
        ''' <summary>
        ''' Shared and ReadOnly, so the path is fixed the first time the class is used.
        ''' </summary>
        Private Shared ReadOnly FilePath As String = IO.Path.Combine(AppPaths.WritableDir, "versus-config.json")

        Public Shared Sub Save(cfg As VersusConfig, outputMode As Integer)
            ' Any exception is discarded, so a failed write leaves the earlier file, or none, and
            ' the caller gets no signal.
            Try
                ' Copies the player lists into new lists so the saved object does not hold the
                ' config's own list instances.
                Dim saveData As New VersusSaveData() With {
                .Mode = cfg.Mode,
                .SideAPlayers = New List(Of String)(cfg.SideAPlayers),
                .SideBPlayers = New List(Of String)(cfg.SideBPlayers),
                .UsePoints = cfg.UsePoints,
                .KillMultiplier = cfg.KillMultiplier,
                .WinMultiplier = cfg.WinMultiplier,
                .BestOfN = cfg.BestOfN,
                .OutputMode = outputMode,
                .SideAName = cfg.SideAName,
                .SideBName = cfg.SideBName,
                .FontFamily = cfg.FontFamily,
                .FontSize = cfg.FontSize
            }
                For Each rule In cfg.Rules
                    Dim rs As New VersusRuleSave()
                    ' Each rule becomes a VersusRuleSave whose integers follow the order of the
                    ' rule's fields.
                    rs.Fields.AddRange(rule.Fields.Select(Function(f) CInt(f)))
                    saveData.Rules.Add(rs)
                Next
                ' Overwrites any existing file with indented JSON.
                IO.File.WriteAllText(FilePath, Newtonsoft.Json.JsonConvert.SerializeObject(saveData, Newtonsoft.Json.Formatting.Indented))
            Catch
            End Try
        End Sub

        Public Shared Function Load() As VersusSaveData
            Try
                ' A missing file is reported as Nothing rather than as default settings.
                If Not IO.File.Exists(FilePath) Then Return Nothing
                Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of VersusSaveData)(IO.File.ReadAllText(FilePath))
            Catch
                ' Read and parse failures also return Nothing, so the caller cannot tell them
                ' apart from a missing file.
                Return Nothing
            End Try
        End Function
    End Class

End Namespace

Namespace Services

    Public Class VersusObsDto
        ''' <summary>
        ''' A constant, so it is shared by every instance and is not a per-instance property.
        ''' </summary>
        Public Const SourceName As String = "WotStream_Versus"
        Public Property SideALabel As String = "Side A"
        Public Property SideBLabel As String = "Side B"
        Public Property SideAWins As Integer
        Public Property SideBWins As Integer
        Public Property BestOfN As Integer
        Public Property Mode As String = "1v1"
        Public Property LastWinner As String = ""
        Public Property SessionDone As Boolean = False
        Public Property SessionWinner As String = ""
    End Class

End Namespace

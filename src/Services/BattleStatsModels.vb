Namespace Services
    ''' <summary>
    ''' Configuration for battle stats reading and processing.
    ''' Supports both solo (extract current player's stats) and squad modes (aggregate multiple players).
    ''' </summary>
    Public Class BattleStatsConfig
        ''' <summary>
        ''' Path to the World of Tanks installation directory.
        ''' This is where the 'logs/battle_stats' folder is located.
        ''' </summary>
        Public Property WotInstallPath As String = String.Empty

        ''' <summary>
        ''' List of player names in the squad.
        ''' Used for squad mode to aggregate multiple players' stats.
        ''' </summary>
        Public Property SquadMembers As New List(Of String)

        ''' <summary>
        ''' When true, the stats of the squad members are aggregated; otherwise only the player's own stats are read.
        ''' </summary>
        Public Property SquadMode As Boolean = False

        ''' <summary>
        ''' A case-insensitive substring that stats file names must contain to be processed. An
        ''' empty value processes every file.
        ''' </summary>
        Public Property TrackOnly As String = String.Empty

        Public Property VictoryBonus As Integer = 1

        Public Property KillBonus As Integer = 1

        ''' <summary>
        ''' Interval in seconds between battle stats file checks.
        ''' </summary>
        Public Property PollInterval As Double = 15.0

        ''' <summary>
        ''' The number of re-reads allowed after a file first fails validation before it is
        ''' abandoned. With the default 15-second poll interval, a file is given up after about 16 ×
        ''' 15 = 240 seconds. A value of 1 or less gives up on the second read. While a file is
        ''' being retried, no newer file is processed.
        ''' </summary>
        Public Property MaxRetries As Integer = 16
    End Class

    ''' <summary>
    ''' Represents damage, assistance, and kill stats for one or more players.
    ''' </summary>
    Public Class BattlePlayerData
        Public Property DamageDealt As Integer
        Public Property AssistedDamage As Integer
        Public Property AssistedRadio As Integer
        Public Property AssistedTrack As Integer
        Public Property AssistedStun As Integer
        Public Property Kills As Integer
        Public Property Team As Integer
        Public Property Name As String = String.Empty

        ''' <summary>
        ''' Tank name of this player (e.g., "Obj_140_Jagdtiger").
        ''' </summary>
        Public Property Tank As String = String.Empty

        ''' <summary>
        ''' Maps game credits for this player.
        ''' </summary>
        Public Property Credits As Integer

        ''' <summary>
        ''' Credits after shell costs were deducted.
        ''' </summary>
        Public Property CreditsAfterShellCosts As Integer
    End Class

    ''' <summary>
    ''' Represents stats extracted from a battle (solo player or squad).
    ''' </summary>
    Public Class BattleData
        ''' <summary>
        ''' Total damage dealt by tracked players in this battle.
        ''' </summary>
        Public Property DamageDealt As Integer

        ''' <summary>
        ''' Total assisted damage (all types combined).
        ''' </summary>
        Public Property AssistedDamage As Integer

        ''' <summary>
        ''' Total assisted radio damage.
        ''' </summary>
        Public Property AssistedRadio As Integer

        ''' <summary>
        ''' Total assisted track damage.
        ''' </summary>
        Public Property AssistedTrack As Integer

        ''' <summary>
        ''' Total assisted stun damage.
        ''' </summary>
        Public Property AssistedStun As Integer

        ''' <summary>
        ''' Total kills by tracked players in this battle.
        ''' </summary>
        Public Property Kills As Integer

        ''' <summary>
        ''' Whether a player win was detected.
        ''' </summary>
        Public Property Win As Integer

        ''' <summary>
        ''' The battle's winning team (common.winnerTeam), read in squad mode; 0 when not known.
        ''' </summary>
        Public Property WinnerTeam As Integer

        ''' <summary>
        ''' Game map name where this battle was fought.
        ''' </summary>
        Public Property Map As String = "Unknown"

        ''' <summary>
        ''' Tank name driven during this battle (from the self-player entry).
        ''' </summary>
        Public Property Tank As String = String.Empty

        ''' <summary>
        ''' Maps game credits earned in this battle.
        ''' </summary>
        Public Property Credits As Integer

        ''' <summary>
        ''' Credits after shell costs were deducted.
        ''' </summary>
        Public Property CreditsAfterShellCosts As Integer

        ''' <summary>
        ''' Local time of the battle, taken from the stats file name when possible.
        ''' </summary>
        Public Property RecordedAt As DateTime = DateTime.MinValue

        ''' <summary>
        ''' Contains detailed per-player breakdown if in squad mode.
        ''' In solo mode, this will be empty.
        ''' Keys are the players' account ids, values are their stats.
        ''' </summary>
        Public Property Detailed As New Dictionary(Of String, BattlePlayerData)
    End Class

End Namespace

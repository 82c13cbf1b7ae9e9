Namespace Services
''' <summary>
''' Goals and retry state for one stair. StairsProcessor changes RetriesUsed on these same objects
''' while it runs, so they hold live state as well as settings.
''' </summary>
Public Class LadderStair
    ''' <summary>Stair number (1-based).</summary>
    Public Property Number As Integer

    ''' <summary>Minimum damage required to pass this stair.</summary>
    Public Property DamageGoal As Integer

    ''' <summary>Minimum kills required to pass this stair. Nothing = any number of kills is acceptable.</summary>
    Public Property FragsGoal As Integer?

    ''' <summary>Prize label.</summary>
    Public Property Prize As String = String.Empty

    ''' <summary>Max retries before going back one stair. Nothing = unlimited. 0 = immediately step back on failure. 999 = floor stair (never step back).</summary>
    Public Property Retries As Integer?

    ''' <summary>How many retries have been consumed at this stair.</summary>
    Public Property RetriesUsed As Integer = 0
End Class

''' <summary>
''' List order sets the climbing order: index 0 is the first stair, and Number is only used for
''' display. StairsProcessor rejects a Nothing or empty Stairs list. A Nothing or empty SquadMembers
''' list selects solo mode.
''' </summary>
Public Class LadderConfig
    ''' <summary>World of Tanks installation directory.</summary>
    Public Property WotInstallPath As String = String.Empty

    ''' <summary>Squad player names. If empty, solo mode is used.</summary>
    Public Property SquadMembers As List(Of String) = New List(Of String)()

    ''' <summary>Ordered list of stairs (bottom to top).</summary>
    Public Property Stairs As List(Of LadderStair) = New List(Of LadderStair)()

    ''' <summary>How often to poll for new battles.</summary>
    Public Property PollInterval As Double = 15.0

    ''' <summary>Maximum number of retries passed to the battle poller.</summary>
    Public Property MaxRetries As Integer = 16
End Class
End Namespace

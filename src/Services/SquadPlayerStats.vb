' Holds one named squad member's battle totals, averages and counts as a plain mutable record. It
' pairs a Name with the same twelve numeric properties, names and types as BattleSessionStats.
' Each property reads and writes its own private backing field with no validation and no derived
' values, so averages and totals match only when a caller sets them together.
Namespace Services
Public Class SquadPlayerStats

    ''' <summary>
    ''' Name starts as String.Empty rather than Nothing, so reading it on a fresh instance gives an
    ''' empty string. The setter still accepts Nothing, after which the getter returns Nothing.
    ''' </summary>
    Private _Name As String = String.Empty
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _TotalDamage As Double = 0.0
    Public Property TotalDamage As Double
        Get
            Return _TotalDamage
        End Get
        Set(value As Double)
            _TotalDamage = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of TotalDamage and BattleCount: a player with TotalDamage 4500 and BattleCount 3
    ''' keeps AverageDamage at 0 until a caller stores 1500.
    ''' </summary>
    Private _AverageDamage As Double = 0.0
    Public Property AverageDamage As Double
        Get
            Return _AverageDamage
        End Get
        Set(value As Double)
            _AverageDamage = value
        End Set
    End Property

    Private _TotalAssistedDamage As Double = 0.0
    Public Property TotalAssistedDamage As Double
        Get
            Return _TotalAssistedDamage
        End Get
        Set(value As Double)
            _TotalAssistedDamage = value
        End Set
    End Property

    Private _AverageAssistedDamage As Double = 0.0
    Public Property AverageAssistedDamage As Double
        Get
            Return _AverageAssistedDamage
        End Get
        Set(value As Double)
            _AverageAssistedDamage = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Double while the battle counters below are Integer, so a fractional kill value is
    ''' kept as assigned.
    ''' </summary>
    Private _TotalKills As Double = 0.0
    Public Property TotalKills As Double
        Get
            Return _TotalKills
        End Get
        Set(value As Double)
            _TotalKills = value
        End Set
    End Property

    Private _AverageKills As Double = 0.0
    Public Property AverageKills As Double
        Get
            Return _AverageKills
        End Get
        Set(value As Double)
            _AverageKills = value
        End Set
    End Property

    ''' <summary>
    ''' Separate from AverageDamage; no code here ties the two values together.
    ''' </summary>
    Private _OverallAverageDamage As Double = 0.0
    Public Property OverallAverageDamage As Double
        Get
            Return _OverallAverageDamage
        End Get
        Set(value As Double)
            _OverallAverageDamage = value
        End Set
    End Property

    ''' <summary>
    ''' Begins at 0, and anything that divides by it for this player must handle that zero case
    ''' itself.
    ''' </summary>
    Private _BattleCount As Integer = 0
    Public Property BattleCount As Integer
        Get
            Return _BattleCount
        End Get
        Set(value As Integer)
            _BattleCount = value
        End Set
    End Property

    ''' <summary>
    ''' Wins is not checked against BattleCount, so any Integer is stored, even one larger than the
    ''' battle count.
    ''' </summary>
    Private _Wins As Integer = 0
    Public Property Wins As Integer
        Get
            Return _Wins
        End Get
        Set(value As Integer)
            _Wins = value
        End Set
    End Property

    Private _Points As Integer = 0
    Public Property Points As Integer
        Get
            Return _Points
        End Get
        Set(value As Integer)
            _Points = value
        End Set
    End Property

    Private _TotalCredits As Double = 0.0
    Public Property TotalCredits As Double
        Get
            Return _TotalCredits
        End Get
        Set(value As Double)
            _TotalCredits = value
        End Set
    End Property

    ''' <summary>
    ''' Not calculated from TotalCredits; both credit figures are set independently and neither
    ''' setter touches the other.
    ''' </summary>
    Private _TotalCreditsAfterShellCosts As Double = 0.0
    Public Property TotalCreditsAfterShellCosts As Double
        Get
            Return _TotalCreditsAfterShellCosts
        End Get
        Set(value As Double)
            _TotalCreditsAfterShellCosts = value
        End Set
    End Property

End Class
End Namespace

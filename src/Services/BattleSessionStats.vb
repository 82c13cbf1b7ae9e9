' Holds battle totals, averages and counts for a session as a plain mutable record. It has twelve
' public properties, and each one reads and writes its own private backing field, with every value
' starting at zero. No member computes anything, so totals, averages and counts stay consistent
' only if the caller updates them together.
Namespace Services
Public Class BattleSessionStats

    ''' <summary>
    ''' Damage, assisted damage, kills and credits are Double, so fractional values are kept as
    ''' given. The setter stores any value, including negative numbers, without checks.
    ''' </summary>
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
    ''' Not derived from TotalDamage and BattleCount: after setting TotalDamage to 3000 and
    ''' BattleCount to 3, this still reads 0 until a caller assigns 1000.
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
    ''' Kills are a Double, unlike BattleCount, Wins and Points, so a fractional kill total is
    ''' accepted without rounding.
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
    ''' Stored separately from AverageDamage; nothing here relates the two, so each must be set by
    ''' its caller.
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
    ''' Integer counters start at 0 and accept any Int32, including negative values. Any division by
    ''' BattleCount in a caller must handle its starting value of 0.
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
    ''' Kept apart from TotalCredits rather than computed from it, so changing TotalCredits leaves
    ''' this value unchanged.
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

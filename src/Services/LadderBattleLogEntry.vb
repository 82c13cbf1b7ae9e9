' Holds a single ladder battle's map name, damage, kills and outcome.
Namespace Services
Public Class LadderBattleLogEntry
    Public Property MapName As String = String.Empty
    Public Property Damage As Integer
    Public Property Kills As Integer
    Public Property Outcome As BattleOutcome
End Class

End Namespace

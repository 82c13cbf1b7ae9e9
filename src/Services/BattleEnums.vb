' Enumerations for battle comparisons: versus mode, outcome direction, compared statistic fields,
' and which side (or neither) leads.
Namespace Services

Public Enum VersusMode
    PlayerVsPlayer
    TeamVsTeam
End Enum

Public Enum BattleOutcome
    Up
    Stay
    Down
End Enum

Public Enum VersusField
    DamageDealt
    AssistedDamage
    Kills
    Credits
    CreditsAfterShellCosts
    AssistedRadio
    AssistedTrack
    AssistedStun
    BattleWin
End Enum

Public Enum VersusSide
    None
    SideA
    SideB
End Enum

End Namespace

' Holds one history entry: tank, map, points and their change, rank, division index and
' qualification flag.
Namespace Services

Public Class OnslaughtHistoryItem
    Public Property Tank As String
    Public Property Map As String
    Public Property Points As Integer
    Public Property Delta As Integer
    Public Property RankId As Integer
    Public Property DivisionIndex As Integer
    Public Property QualActive As Boolean
End Class

End Namespace

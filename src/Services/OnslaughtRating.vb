' Holds a rating snapshot: rank and division, each by name and id, plus points.
Namespace Services

Public Class OnslaughtRating
    Public Property RankName As String
    Public Property RankId As Integer
    Public Property Points As Integer
    Public Property DivisionName As String
    Public Property DivisionId As Integer
End Class

End Namespace

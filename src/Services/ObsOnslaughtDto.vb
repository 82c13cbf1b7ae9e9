' Flattens onslaught rating, history and boost state into an object of display strings, with a
' source-name constant beside it. FromOnslaughtState fills every property from its inputs unless
' qualification is active, in which case most properties keep their empty defaults.
Imports System.Globalization

Namespace Services

    Public Class ObsOnslaughtDto

        Public Const SourceName As String = "WotStream_Onslaught"

        Public Property Points As String = String.Empty
        Public Property Rank As String = String.Empty
        Public Property Division As String = String.Empty
        Public Property Session As String = String.Empty
        Public Property BoostClass As String = String.Empty
        Public Property QualActive As Boolean = False
        Public Property History As List(Of HistoryEntry) = New List(Of HistoryEntry)

        Public Shared Function FromOnslaughtState(rating As OnslaughtRating, history As IEnumerable(Of OnslaughtHistoryItem), boost As Integer, qualActive As Boolean) As ObsOnslaughtDto
            Dim dto As New ObsOnslaughtDto

            dto.QualActive = qualActive
            ' While qualifying, only QualActive and Rank are set, and rating, history and boost
            ' are never read.
            If qualActive Then
                dto.Rank = "qualification"
                Return dto
            End If

            Dim ranksWithDivision As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"Iron", "Bronze", "Silver", "Gold"}
            dto.Points = rating.Points.ToString(CultureInfo.InvariantCulture)
            dto.Rank = rating.RankName.ToLowerInvariant
            ' Only Iron, Bronze, Silver and Gold, matched without regard to case, get a lowercased
            ' division; other ranks leave Division empty.
            dto.Division = If(ranksWithDivision.Contains(rating.RankName), rating.DivisionName.ToLower, String.Empty)

            ' Positive boosts gain a plus sign and negative ones keep their minus, so 12 gives
            ' "+12" and -5 gives "-5"; zero leaves Session empty.
            dto.Session = If(boost = 0, String.Empty, String.Format(CultureInfo.InvariantCulture, "{0}{1}", If(boost < 0, String.Empty, "+"), boost))
            ' BoostClass is set even when boost is zero. For example, 10000 points with boost -5
            ' gives "strive-legend", and 9999 points with boost 0 gives "boost".
            dto.BoostClass = If(boost < 0, If(rating.Points > 9999, "strive-legend", "strive"), If(rating.Points > 9999, "boost-legend", "boost"))

            ' Each history item becomes a new HistoryEntry, kept in input order.
            dto.History = history.Select(Function(h) New HistoryEntry With {
                .Map = h.Map,
                .Delta = h.Delta
            }).ToList()

            Return dto
        End Function

        Public Class HistoryEntry
            Public Property Map As String = String.Empty
            Public Property Delta As Integer = 0
        End Class

    End Class

End Namespace

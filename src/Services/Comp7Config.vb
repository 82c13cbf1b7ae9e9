' Wraps a ranks configuration JSON object and maps a player's rating onto one of its division
' entries. The constructor keeps the "ranks", "divisions" and "divisionsByRank" sections as they
' are. Both lookups scan Divisions in order and return the first matching entry as an
' OnslaughtRating. They return Nothing when no entry matches or Divisions is absent. One lookup
' matches by points within a range; the other matches by the rank id and division index of a
' history item.
Imports Newtonsoft.Json.Linq

Namespace Services
Public Class Comp7Config
    ''' <summary>JSON "ranks": { rankId: rankName }</summary>
    Public ReadOnly Property Ranks As JObject
    ''' <summary>JSON "divisions": [ { …, range: [min,max), index: 0‒2 }, … ]</summary>
    Public ReadOnly Property Divisions As JArray
    Public ReadOnly Property DivisionsByRank As JObject

    Public Sub New(config As JObject)
        ' DirectCast of a missing key gives Nothing, so an absent section leaves its property
        ' Nothing; a section of another JSON type throws InvalidCastException.
        Ranks = DirectCast(config("ranks"), JObject)
        Divisions = DirectCast(config("divisions"), JArray)
        DivisionsByRank = DirectCast(config("divisionsByRank"), JObject)
    End Sub

    Public Function GetCurrentRatingByPoints(points As Integer) As OnslaughtRating
        If Me.Divisions Is Nothing Then Return Nothing

        For Each divisionToken In Me.Divisions
            Dim division As JObject = DirectCast(divisionToken, JObject)
            Dim rangeArray As JArray = DirectCast(division("range"), JArray)
            If rangeArray IsNot Nothing AndAlso rangeArray.Count >= 2 Then
                Dim lowerBound As Integer = CInt(rangeArray(0))
                Dim upperBound As Integer = CInt(rangeArray(1))
                ' The range is half-open: for range [1000, 2000], 1999 matches this division but
                ' 2000 moves on to the next one.
                If points >= lowerBound AndAlso points < upperBound Then
                    Dim rating As New OnslaughtRating()
                    Dim baseTag As JArray = DirectCast(division("tags"), JArray)
                    ' RankName takes the division's first tag, or "Unknown" when "tags" is missing
                    ' or empty.
                    Dim baseTagName As String = "Unknown"
                    If baseTag IsNot Nothing AndAlso baseTag.Count > 0 Then
                        baseTagName = CStr(baseTag(0))
                    End If
                    rating.RankName = baseTagName
                    rating.RankId = CInt(division("rank"))
                    rating.Points = points
                    rating.DivisionName = CStr(division("name"))
                    rating.DivisionId = CInt(division("id"))
                    Return rating
                End If
            End If
        Next
        ' Points outside every range give Nothing, and so do divisions without a two-element
        ' range.
        Return Nothing
    End Function
    Public Function GetCurrentRating(historyItem As OnslaughtHistoryItem) As OnslaughtRating
        If historyItem Is Nothing OrElse Me.Divisions Is Nothing Then Return Nothing

        For Each divToken In Me.Divisions
            Dim div As JObject = DirectCast(divToken, JObject)

            Dim rankId As Integer = CInt(div("rank"))
            Dim divisionIndex As Integer = CInt(div("index"))

            If rankId = historyItem.RankId AndAlso divisionIndex = historyItem.DivisionIndex Then
                Dim rating As New OnslaughtRating()
                Dim baseTag As JArray = DirectCast(div("tags"), JArray)
                Dim baseTagName As String = "Unknown"
                If baseTag IsNot Nothing AndAlso baseTag.Count > 0 Then
                    baseTagName = CStr(baseTag(0))
                End If

                rating.RankName = baseTagName
                ' Points and RankId are copied from the history item rather than the division, so
                ' the rating carries the battle's own values.
                rating.RankId = historyItem.RankId
                rating.Points = historyItem.Points
                rating.DivisionName = CStr(div("name"))
                rating.DivisionId = CInt(div("id"))
                Return rating
            End If
        Next

        Return Nothing
    End Function
End Class
End Namespace

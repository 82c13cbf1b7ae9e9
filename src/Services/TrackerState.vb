Imports Newtonsoft.Json.Linq

Namespace Services

''' <summary>
''' Central, mutable state bag shared across all Onslaught-tracker helpers.
''' </summary>
Friend Class TrackerState
    Public ReadOnly Property Config As TrackerConfig
    Public ReadOnly Property History As List(Of OnslaughtHistoryItem)
    ''' <summary>
    ''' Case-insensitive, so one path differing only in case is tracked once.
    ''' </summary>
    Public ReadOnly Property TrackedFiles As HashSet(Of String)
    Public Property RetryFile As String
    Public Property RetriesMade As Integer

    ''' <summary>Timestamp when the tracker started, used to ignore older files.</summary>
    Public Property ScriptStartTime As Date

#Region "onslaught stuff"
    ''' <summary>last Onslaught rating seen by the tracker.</summary>
    Public Property LastRating As OnslaughtRating
    Public Property Comp7Config As Comp7Config

    ''' <summary>start points is a predefined value in the config</summary>
    Public Property PredefinedPoints As Integer

#End Region

    Public Sub New(cfg As TrackerConfig)
        Config = cfg
        History = New List(Of OnslaughtHistoryItem)()
        TrackedFiles = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ' Local time. Files older than this are ignored.
        ScriptStartTime = Date.Now
        ' Before any battle, the rating holds the configured start points, rank 0 and empty names.
        LastRating = New OnslaughtRating() With {
            .RankName = String.Empty,
            .RankId = 0,
            .Points = cfg.StartPoints,
            .DivisionName = String.Empty,
            .DivisionId = 0
        }
        ' Keeps the configured start value even after LastRating is replaced.
        PredefinedPoints = cfg.StartPoints
    End Sub
End Class
End Namespace

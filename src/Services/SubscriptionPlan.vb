' Models a subscription read from JSON: an account's plan name, an optional expiry and
' per-component settings, each with an enabled flag and a feature list, with lookups falling back
' to permissive defaults when data is absent.
Imports Newtonsoft.Json

Namespace Services
Public Class ComponentPlan
    <JsonProperty("enabled")> Public Property Enabled As Boolean = True
    <JsonProperty("features")> Public Property Features As List(Of String) = New List(Of String)()

    Public Function HasFeature(name As String) As Boolean
        ' Feature names match regardless of case, so "Export" finds "export".
        Return Features.Contains(name, StringComparer.OrdinalIgnoreCase)
    End Function
End Class

Public Class SubscriptionPlan
    <JsonProperty("account_id")> Public Property AccountId As Long
    <JsonProperty("plan")> Public Property Plan As String = "free"
    <JsonProperty("expires_at")> Public Property ExpiresAt As Nullable(Of DateTimeOffset)
    <JsonProperty("components")> Public Property Components As Dictionary(Of String, ComponentPlan) = New Dictionary(Of String, ComponentPlan)()

    Public Function GetComponent(name As String) As ComponentPlan
        Dim comp As ComponentPlan = Nothing
        ' The name is lowercased before lookup; an unknown name yields a new enabled component
        ' with no features rather than Nothing.
        Return If(Components.TryGetValue(name.ToLowerInvariant(), comp), comp, New ComponentPlan With {.Enabled = True})
    End Function

    Public ReadOnly Property IsExpired As Boolean
        Get
            ' A plan with no expiry date never counts as expired.
            Return ExpiresAt.HasValue AndAlso ExpiresAt.Value < DateTimeOffset.UtcNow
        End Get
    End Property
End Class
End Namespace

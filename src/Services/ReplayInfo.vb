Namespace Services

''' <summary>
''' Both properties start as Nothing until assigned, so check them before reading.
''' </summary>
Public Class ReplayInfo
    ''' <summary>
    ''' The engine_data object from the replay.
    ''' </summary>
    Public Property EngineData As Newtonsoft.Json.Linq.JToken

    ''' <summary>
    ''' The player data objects loaded from the replay.
    ''' </summary>
    Public Property ExtraData As List(Of Newtonsoft.Json.Linq.JObject)
End Class

End Namespace

' Stand-in for the Google.Apis.YouTube.v3 client library (not served by NuGet here):
' the data classes, with the JSON names of the YouTube Data API, that the program's YouTube
' services read or set. Serialised by the real Google.Apis package (Newtonsoft.Json).
Imports Google.Apis.Requests
Imports Newtonsoft.Json

Namespace Google.Apis.YouTube.v3.Data

    Public MustInherit Class YouTubeData
        Implements IDirectResponseSchema

        <JsonProperty("etag")>
        Public Overridable Property ETag As String Implements IDirectResponseSchema.ETag
    End Class

    ''' <summary>
    ''' Only the members shown exist, where the library's classes have many more, such as kind and
    ''' pageInfo; Newtonsoft.Json skips JSON fields that have no property, so those values are lost
    ''' here.
    ''' </summary>
    Public Class LiveChatMessageListResponse
        Inherits YouTubeData
        <JsonProperty("items")> Public Overridable Property Items As IList(Of LiveChatMessage)
        <JsonProperty("nextPageToken")> Public Overridable Property NextPageToken As String
        <JsonProperty("pollingIntervalMillis")> Public Overridable Property PollingIntervalMillis As Long?
    End Class

    Public Class LiveChatMessage
        Inherits YouTubeData
        <JsonProperty("id")> Public Overridable Property Id As String
        <JsonProperty("snippet")> Public Overridable Property Snippet As LiveChatMessageSnippet
        <JsonProperty("authorDetails")> Public Overridable Property AuthorDetails As LiveChatMessageAuthorDetails
    End Class

    ''' <summary>
    ''' The library gives every data class its own ETag; this class and the other classes outside
    ''' YouTubeData have none, so their etag is dropped.
    ''' </summary>
    Public Class LiveChatMessageSnippet
        <JsonProperty("liveChatId")> Public Overridable Property LiveChatId As String
        <JsonProperty("type")> Public Overridable Property Type As String
        <JsonProperty("displayMessage")> Public Overridable Property DisplayMessage As String
        <JsonProperty("textMessageDetails")> Public Overridable Property TextMessageDetails As LiveChatTextMessageDetails
    End Class

    Public Class LiveChatTextMessageDetails
        <JsonProperty("messageText")> Public Overridable Property MessageText As String
    End Class

    Public Class LiveChatMessageAuthorDetails
        <JsonProperty("channelId")> Public Overridable Property ChannelId As String
        <JsonProperty("displayName")> Public Overridable Property DisplayName As String
    End Class

    Public Class SearchListResponse
        Inherits YouTubeData
        <JsonProperty("items")> Public Overridable Property Items As IList(Of SearchResult)
    End Class

    Public Class SearchResult
        <JsonProperty("id")> Public Overridable Property Id As ResourceId
    End Class

    Public Class ResourceId
        <JsonProperty("videoId")> Public Overridable Property VideoId As String
    End Class

    Public Class VideoListResponse
        Inherits YouTubeData
        <JsonProperty("items")> Public Overridable Property Items As IList(Of Video)
    End Class

    Public Class Video
        <JsonProperty("id")> Public Overridable Property Id As String
        <JsonProperty("statistics")> Public Overridable Property Statistics As VideoStatistics
        <JsonProperty("liveStreamingDetails")> Public Overridable Property LiveStreamingDetails As VideoLiveStreamingDetails
    End Class

    Public Class VideoStatistics
        <JsonProperty("likeCount")> Public Overridable Property LikeCount As ULong?
    End Class

    Public Class VideoLiveStreamingDetails
        <JsonProperty("activeLiveChatId")> Public Overridable Property ActiveLiveChatId As String
        <JsonProperty("concurrentViewers")> Public Overridable Property ConcurrentViewers As ULong?
    End Class

End Namespace

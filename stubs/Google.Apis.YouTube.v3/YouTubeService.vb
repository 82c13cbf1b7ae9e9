' Stand-in for the Google.Apis.YouTube.v3 client library (not served by NuGet here).
' Only what the program's YouTube services call: the service, its Scope, and the
' liveChatMessages.list/insert, search.list and videos.list requests. Requests, JSON, credentials
' and GoogleApiException come from the real Google.Apis package. The base address is the YouTube
' Data API's, unless the environment variable YOUTUBE_API_URL names another one.
Imports Google.Apis.Discovery
Imports Google.Apis.Requests
Imports Google.Apis.Services
Imports Google.Apis.Util
Imports Google.Apis.YouTube.v3.Data

Namespace Google.Apis.YouTube.v3

    Public Class YouTubeService
        Inherits BaseClientService

        Public Const DefaultBaseUri As String = "https://www.googleapis.com/youtube/v3/"

        ''' <summary>
        ''' Only these three resources are built; the library's service also exposes channels,
        ''' playlists and the API's other resources, which do not exist here.
        ''' </summary>
        Public Sub New(initializer As BaseClientService.Initializer)
            MyBase.New(initializer)
            LiveChatMessages = New LiveChatMessagesResource(Me)
            Search = New SearchResource(Me)
            Videos = New VideosResource(Me)
        End Sub

        Public ReadOnly Property LiveChatMessages As LiveChatMessagesResource
        Public ReadOnly Property Search As SearchResource
        Public ReadOnly Property Videos As VideosResource

        Public Overrides ReadOnly Property Features As IList(Of String)
            Get
                Return New String() {}
            End Get
        End Property

        Public Overrides ReadOnly Property Name As String
            Get
                Return "youtube"
            End Get
        End Property

        Public Overrides ReadOnly Property BaseUri As String
            Get
                If BaseUriOverride IsNot Nothing Then Return BaseUriOverride
                ' The library's service reads no environment variable; here YOUTUBE_API_URL
                ' replaces the base address, with a slash appended so the relative RestPath joins
                ' under it.
                Dim fromEnv = Environment.GetEnvironmentVariable("YOUTUBE_API_URL")
                If String.IsNullOrEmpty(fromEnv) Then Return DefaultBaseUri
                Return If(fromEnv.EndsWith("/"), fromEnv, fromEnv & "/")
            End Get
        End Property

        Public Overrides ReadOnly Property BasePath As String
            Get
                Return ""
            End Get
        End Property

        Public Class Scope
            Public Const YoutubeForceSsl As String = "https://www.googleapis.com/auth/youtube.force-ssl"
            Public Const YoutubeReadonly As String = "https://www.googleapis.com/auth/youtube.readonly"
        End Class
    End Class

    ''' <summary>A request with a "part" query parameter, the one every YouTube request takes.</summary>
    Public MustInherit Class YouTubeRequest(Of TResponse)
        Inherits ClientServiceRequest(Of TResponse)

        Private ReadOnly _method As String
        Private ReadOnly _path As String

        Protected Sub New(service As IClientService, part As String, method As String, path As String)
            MyBase.New(service)
            Me.Part = part
            _method = method
            _path = path
            InitParameters()
        End Sub

        <RequestParameter("part", RequestParameterType.Query)>
        Public Overridable Property Part As String

        ''' <summary>
        ''' Returns the REST path, where the library's requests return the method's short name, such
        ''' as list or insert.
        ''' </summary>
        Public Overrides ReadOnly Property MethodName As String
            Get
                Return _path
            End Get
        End Property

        Public Overrides ReadOnly Property HttpMethod As String
            Get
                Return _method
            End Get
        End Property

        Public Overrides ReadOnly Property RestPath As String
            Get
                Return _path
            End Get
        End Property

        Protected Overrides Sub InitParameters()
            MyBase.InitParameters()
            AddQuery("part", True)
        End Sub

        Protected Sub AddQuery(name As String, required As Boolean)
            RequestParameters(name) = New Parameter With {
                .Name = name, .IsRequired = required, .ParameterType = "query"}
        End Sub
    End Class

    Public Class LiveChatMessagesResource
        Private ReadOnly _service As IClientService

        Public Sub New(service As IClientService)
            _service = service
        End Sub

        Public Function List(liveChatId As String, part As String) As ListRequest
            Return New ListRequest(_service, liveChatId, part)
        End Function

        Public Function Insert(body As LiveChatMessage, part As String) As InsertRequest
            Return New InsertRequest(_service, body, part)
        End Function

        Public Class ListRequest
            Inherits YouTubeRequest(Of LiveChatMessageListResponse)

            Public Sub New(service As IClientService, liveChatId As String, part As String)
                MyBase.New(service, part, "GET", "liveChat/messages")
                Me.LiveChatId = liveChatId
            End Sub

            <RequestParameter("liveChatId", RequestParameterType.Query)>
            Public Overridable Property LiveChatId As String

            <RequestParameter("pageToken", RequestParameterType.Query)>
            Public Overridable Property PageToken As String

            ''' <summary>
            ''' Only liveChatId and pageToken are registered; the library's request also takes
            ''' maxResults, hl and profileImageSize, which cannot be sent here.
            ''' </summary>
            Protected Overrides Sub InitParameters()
                MyBase.InitParameters()
                AddQuery("liveChatId", True)
                AddQuery("pageToken", False)
            End Sub
        End Class

        Public Class InsertRequest
            Inherits YouTubeRequest(Of LiveChatMessage)

            Private ReadOnly _body As LiveChatMessage

            Public Sub New(service As IClientService, body As LiveChatMessage, part As String)
                MyBase.New(service, part, "POST", "liveChat/messages")
                _body = body
            End Sub

            Protected Overrides Function GetBody() As Object
                Return _body
            End Function
        End Class
    End Class

    Public Class SearchResource
        Private ReadOnly _service As IClientService

        Public Sub New(service As IClientService)
            _service = service
        End Sub

        Public Function List(part As String) As ListRequest
            Return New ListRequest(_service, part)
        End Function

        Public Class ListRequest
            Inherits YouTubeRequest(Of SearchListResponse)

            Public Sub New(service As IClientService, part As String)
                MyBase.New(service, part, "GET", "search")
            End Sub

            Public Enum EventTypeEnum
                <StringValue("completed")> Completed
                <StringValue("live")> Live
                <StringValue("upcoming")> Upcoming
            End Enum

            <RequestParameter("forMine", RequestParameterType.Query)>
            Public Overridable Property ForMine As Boolean?

            <RequestParameter("eventType", RequestParameterType.Query)>
            Public Overridable Property EventType As EventTypeEnum?

            <RequestParameter("type", RequestParameterType.Query)>
            Public Overridable Property Type As String

            <RequestParameter("maxResults", RequestParameterType.Query)>
            Public Overridable Property MaxResults As Long?

            ''' <summary>
            ''' Of search.list's many filters, such as q and channelId, only these four are
            ''' registered.
            ''' </summary>
            Protected Overrides Sub InitParameters()
                MyBase.InitParameters()
                AddQuery("forMine", False)
                AddQuery("eventType", False)
                AddQuery("type", False)
                AddQuery("maxResults", False)
            End Sub
        End Class
    End Class

    Public Class VideosResource
        Private ReadOnly _service As IClientService

        Public Sub New(service As IClientService)
            _service = service
        End Sub

        Public Function List(part As String) As ListRequest
            Return New ListRequest(_service, part)
        End Function

        Public Class ListRequest
            Inherits YouTubeRequest(Of VideoListResponse)

            Public Sub New(service As IClientService, part As String)
                MyBase.New(service, part, "GET", "videos")
            End Sub

            <RequestParameter("id", RequestParameterType.Query)>
            Public Overridable Property Id As String

            Protected Overrides Sub InitParameters()
                MyBase.InitParameters()
                AddQuery("id", False)
            End Sub
        End Class
    End Class

End Namespace

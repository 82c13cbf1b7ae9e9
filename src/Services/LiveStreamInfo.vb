Namespace Services

''' <summary>Holds the live stream identifiers resolved for the connected channel.</summary>
Public Class LiveStreamInfo
    Public Property VideoId As String
    ''' <summary>
    ''' StartPolling takes this id, not VideoId, to read chat.
    ''' </summary>
    Public Property LiveChatId As String
End Class

End Namespace

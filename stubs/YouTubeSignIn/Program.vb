' Stands in for Google's sign-in of the YouTube tab (Connect: GoogleWebAuthorizationBroker opens
' Google's consent page), which cannot be had here. It stores what that sign-in stores: a token
' under the key "user", through the program's own DpapiDataStore (youtube-token.dat in the
' program's data folder, protected by ProtectedData for this user), so that the tab restores it
' when it loads. The token is unexpired and has no refresh token: restoring it and using it sends
' nothing to Google. Run it under Mono with the program's XDG_DATA_HOME and XDG_CONFIG_HOME:
'   mono YouTubeSignIn.exe [access token] [hours valid, 24 unless given]
Imports Google.Apis.Auth.OAuth2.Responses
Imports Google.Apis.YouTube.v3
Imports WotStreamPlus.Services

Public Module YouTubeSignIn

    Sub Main(args As String())
        Dim accessToken = If(args.Length > 0, args(0), "standin-" & Guid.NewGuid().ToString("N"))
        Dim hours = If(args.Length > 1, Integer.Parse(args(1)), 24)
        StoreToken(accessToken, TimeSpan.FromHours(hours))
        Console.WriteLine($"YouTube token {accessToken} stored for {hours} h in {IO.Path.Combine(AppPaths.WritableDir, "youtube-token.dat")}")
    End Sub

    ''' <summary>Stores the token as the sign-in stores it: the scope the tab asks for, issued now.</summary>
    Public Sub StoreToken(accessToken As String, lifetime As TimeSpan)
        Dim token As New TokenResponse With {
            .AccessToken = accessToken, .TokenType = "Bearer", .Scope = YouTubeService.Scope.YoutubeForceSsl,
            .ExpiresInSeconds = CLng(lifetime.TotalSeconds), .IssuedUtc = Date.UtcNow}
        Call New DpapiDataStore().StoreAsync("user", token).Wait()
    End Sub

End Module

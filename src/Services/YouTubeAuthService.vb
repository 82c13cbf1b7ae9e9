' Keeps one in-memory Google user credential for the YouTube Data API and saves its tokens through
' DpapiDataStore. TryRestoreAsync reuses saved tokens at startup, ConnectAsync runs the browser
' authorization, and DisconnectAsync revokes and wipes them, while IsConnected and GetCredential
' only read the field these set. Both authorization calls pass the same scope, the user key "user"
' and the same store, so the tokens saved by ConnectAsync are the ones TryRestoreAsync finds.
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Util.Store
Imports Google.Apis.YouTube.v3

Namespace Services
''' <summary>
''' YouTube Data API 用 OAuth 認証ラッパー。
''' Google.Apis.Auth のループバックリダイレクト (OOB 流用) で
''' ブラウザを開き、認可コードを local 127.0.0.1 ポートで受け取る。
''' 資格情報は DPAPI(CurrentUser) で AppPaths.WritableDir 配下に暗号化保存。
''' </summary>
Public Class YouTubeAuthService

    Private _credential As UserCredential = Nothing
    Private ReadOnly _store As New DpapiDataStore()

    Public ReadOnly Property IsConnected As Boolean
        Get
            Return _credential IsNot Nothing
        End Get
    End Property

    Public Function GetCredential() As UserCredential
        Return _credential
    End Function

    ''' <summary>
    ''' 起動時の auto 接続。保存済みトークンがあれば、ブラウザを開かずに取り出す。
    ''' </summary>
    Public Async Function TryRestoreAsync() As Task(Of Boolean)
        ' These checks come first, so the broker is never called when there is no token file or no
        ' client ID.
        If Not _store.HasData Then Return False
        If String.IsNullOrEmpty(My.Settings.YouTubeClientId) Then Return False

        Dim ok As Boolean = False
        Try
            Dim secrets = New ClientSecrets With {
                .ClientId = My.Settings.YouTubeClientId,
                .ClientSecret = My.Settings.YouTubeClientSecret
            }
            _credential = Await GoogleWebAuthorizationBroker.AuthorizeAsync(
                secrets,
                {YouTubeService.Scope.YoutubeForceSsl},
                "user",
                Threading.CancellationToken.None,
                _store)
            ok = _credential IsNot Nothing
        Catch
            _credential = Nothing
        End Try
        ' A failed restore deletes the token file, so HasData is False on the next start and no
        ' silent retry happens until ConnectAsync saves new tokens.
        If Not ok Then
            Await _store.ClearAsync()
        End If
        Return ok
    End Function

    ''' <summary>
    ''' 新規 OAuth フロー。ブラウザを開いてユーザーにログインを促す。
    ''' </summary>
    ''' <param name="ct">キャンセル用</param>
    ''' <returns>成功したら True</returns>
    Public Async Function ConnectAsync(ct As Threading.CancellationToken) As Task(Of Boolean)
        If String.IsNullOrEmpty(My.Settings.YouTubeClientId) Then Return False
        Try
            Dim secrets = New ClientSecrets With {
                .ClientId = My.Settings.YouTubeClientId,
                .ClientSecret = My.Settings.YouTubeClientSecret
            }
            _credential = Await GoogleWebAuthorizationBroker.AuthorizeAsync(
                secrets,
                {YouTubeService.Scope.YoutubeForceSsl},
                "user",
                ct,
                _store)
            Return _credential IsNot Nothing
        Catch ex As OperationCanceledException
            Return False
        Catch
            _credential = Nothing
            Return False
        End Try
    End Function

    ''' <summary>接続解除 + 資格情報削除</summary>
    Public Async Function DisconnectAsync() As Task
        If _credential IsNot Nothing Then
            Try
                ' Revocation errors are ignored, so the local file and the field are cleared
                ' either way.
                Await _credential.RevokeTokenAsync(Threading.CancellationToken.None)
            Catch
            End Try
        End If
        ' This runs even when no credential is held in memory, so a token file left behind by a
        ' skipped restore is also removed.
        Await _store.ClearAsync()
        _credential = Nothing
    End Function
End Class
End Namespace

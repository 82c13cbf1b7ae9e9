' Stores the OAuth library's key/value data in one JSON file under AppPaths.WritableDir, where
' each value is its JSON, encrypted with DPAPI for the current Windows user and saved as Base64.
' Each store, get and delete reads and rewrites the whole file through ReadMap and WriteMap, so
' the file is the only shared state.
Imports System.Text.Json
Imports System.Text.Encoding
Imports System.Security.Cryptography
Imports Google.Apis.Util.Store

Namespace Services
''' <summary>
''' Google.Apis.Auth の IDataStore 実装。
''' 資格情報を AppPaths.WritableDir 配下の JSON ファイルに保存する。
''' JSON 内の各 value は DPAPI(CurrentUser)で暗号化されており、
''' plain text では復号できない。
''' </summary>
Friend Class DpapiDataStore
    Implements IDataStore

    ''' <summary>
    ''' Set once in the constructor, so every instance reads and writes the same file.
    ''' </summary>
    Private ReadOnly _filePath As String

    Public Sub New()
        _filePath = IO.Path.Combine(AppPaths.WritableDir, "youtube-token.dat")
    End Sub

    ''' <summary>保存済みトークンファイルが存在するか</summary>
    Public ReadOnly Property HasData As Boolean
        Get
            ' An empty map serializes as "{}", which is two bytes, so a file of length 2 or less
            ' counts as holding no data.
            Return IO.File.Exists(_filePath) AndAlso New IO.FileInfo(_filePath).Length > 2
        End Get
    End Property

    Public Function StoreAsync(Of T)(key As String, value As T) As Task Implements IDataStore.StoreAsync
        Dim json = JsonSerializer.Serialize(value)
        ' With CurrentUser scope, only the same Windows account can decrypt the value, and Base64
        ' below lets the bytes be kept as a JSON string.
        Dim cipher = ProtectedData.Protect(UTF8.GetBytes(json), Nothing, DataProtectionScope.CurrentUser)
        Dim map = ReadMap()
        map(key) = System.Convert.ToBase64String(cipher)
        WriteMap(map)
        Return Task.CompletedTask
    End Function

    Public Function GetAsync(Of T)(key As String) As Task(Of T) Implements IDataStore.GetAsync
        Dim map = ReadMap()
        ' A missing key returns Nothing, and so does any failure below, such as bad Base64,
        ' decryption under another account or malformed JSON.
        If Not map.ContainsKey(key) Then Return Task.FromResult(Of T)(Nothing)
        Try
            Dim cipher = System.Convert.FromBase64String(map(key))
            Dim plain = ProtectedData.Unprotect(cipher, Nothing, DataProtectionScope.CurrentUser)
            Dim json = UTF8.GetString(plain)
            Return Task.FromResult(JsonSerializer.Deserialize(Of T)(json))
        Catch
            Return Task.FromResult(Of T)(Nothing)
        End Try
    End Function

    Public Function DeleteAsync(Of T)(key As String) As Task Implements IDataStore.DeleteAsync
        Dim map = ReadMap()
        ' Removing a key that is absent does nothing, but the file is still rewritten.
        map.Remove(key)
        WriteMap(map)
        Return Task.CompletedTask
    End Function

    Public Function ClearAsync() As Task Implements IDataStore.ClearAsync
        If IO.File.Exists(_filePath) Then
            IO.File.Delete(_filePath)
        End If
        Return Task.CompletedTask
    End Function

    Private Function ReadMap() As Dictionary(Of String, String)
        If Not IO.File.Exists(_filePath) Then Return New Dictionary(Of String, String)
        Try
            Return JsonSerializer.Deserialize(Of Dictionary(Of String, String))(
                IO.File.ReadAllText(_filePath, UTF8))
        Catch
            Return New Dictionary(Of String, String)
        End Try
    End Function

    Private Sub WriteMap(map As Dictionary(Of String, String))
        IO.File.WriteAllText(_filePath, JsonSerializer.Serialize(map), UTF8)
    End Sub
End Class
End Namespace

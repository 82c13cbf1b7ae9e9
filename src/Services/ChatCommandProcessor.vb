' Handles chat messages that start with "!" as commands, either reporting a user's XP or spending
' XP to play a named sound. Results go out through two events instead of direct replies.
' ProcessMessage parses the command and hands it to a handler, which awaits WotService and raises
' ChatReplyRequested, SoundRequested or both. A case-insensitive dictionary of timestamps per
' channel enforces a 30-second cooldown on sounds.
Imports System.Collections.Concurrent

Namespace Services
Public Class ChatCommandProcessor

    Private ReadOnly _sounds As SoundLibrary
    Private ReadOnly _rateLimits As New ConcurrentDictionary(Of String, DateTime)(StringComparer.OrdinalIgnoreCase)
    Private Const RateLimitSeconds As Integer = 30

    Public Sub New(sounds As SoundLibrary)
        _sounds = sounds
    End Sub

    Public Event SoundRequested(filePath As String)
    Public Event ChatReplyRequested(text As String)

    Private Function IsRateLimited(channelId As String) As Boolean
        Dim last As DateTime
        If _rateLimits.TryGetValue(channelId, last) Then
            ' Only a use within the last 30 seconds blocks; for example, a sound 12 seconds ago
            ' gives 12 < 30, so the channel is blocked.
            Return (DateTime.UtcNow - last).TotalSeconds < RateLimitSeconds
        End If
        Return False
    End Function

    Private Sub SetRateLimit(channelId As String)
        _rateLimits(channelId) = DateTime.UtcNow
    End Sub

    Public Async Sub ProcessMessage(channelId As String, displayName As String, text As String)
        If String.IsNullOrWhiteSpace(text) OrElse Not text.StartsWith("!") Then Return

        ' At most two parts, so everything after the first space is the argument; "!sound big
        ' horn" asks for "big horn".
        Dim parts = text.Trim().Split({" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
        Select Case parts(0).ToLowerInvariant()
            Case "!xp"
                Await HandleXpCommand(channelId, displayName)
            Case "!sound"
                If parts.Length >= 2 Then
                    Await HandleSoundCommand(channelId, displayName, parts(1).Trim())
                End If
        End Select
    End Sub

    Private Async Function HandleXpCommand(channelId As String, displayName As String) As Task
        Try
            Dim xp = Await WotService.GetChatUserXpAsync(channelId)
            RaiseEvent ChatReplyRequested($"@{displayName} you have {xp} XP")
        Catch
        End Try
    End Function

    Private Async Function HandleSoundCommand(channelId As String, displayName As String, soundName As String) As Task
        ' The cooldown is checked before any XP is spent and set only after a successful spend, so
        ' unknown sounds or short balances never lock the channel.
        If IsRateLimited(channelId) Then Return
        Dim sound = _sounds.FindByName(soundName)
        If sound Is Nothing Then Return
        ' Exceptions are swallowed, so a failed call produces no reply or sound.
        Try
            Dim result = Await WotService.SpendChatXpAsync(channelId, sound.Cost)
            If result.Success Then
                SetRateLimit(channelId)
                RaiseEvent SoundRequested(sound.FilePath)
                RaiseEvent ChatReplyRequested($"@{displayName} playing: {sound.DisplayName} ({sound.Cost} XP spent — {result.NewBalance} remaining)")
            Else
                RaiseEvent ChatReplyRequested($"@{displayName} not enough XP ({result.NewBalance} available, {sound.Cost} needed)")
            End If
        Catch
        End Try
    End Function

End Class
End Namespace

' Collects the chat channel ids active since the last battle and awards each of them XP when a
' battle completes. Enable and Disable attach and detach the BattleCompleted handler, and
' RecordActivity adds ids under a lock only while enabled.
Namespace Services
Public Class ChatXpLedger

    Private ReadOnly _activeChatters As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _lock As New Object()
    Private _enabled As Boolean = False

    Public Sub Enable()
        If _enabled Then Return
        _enabled = True
        AddHandler AppEventBus.BattleCompleted, AddressOf OnBattleCompleted
    End Sub

    Public Sub Disable()
        If Not _enabled Then Return
        _enabled = False
        RemoveHandler AppEventBus.BattleCompleted, AddressOf OnBattleCompleted
        SyncLock _lock
            _activeChatters.Clear()
        End SyncLock
    End Sub

    Public Sub RecordActivity(channelId As String)
        If Not _enabled OrElse String.IsNullOrEmpty(channelId) Then Return
        SyncLock _lock
            _activeChatters.Add(channelId)
        End SyncLock
    End Sub

    Private Async Sub OnBattleCompleted(battleId As String)
        Dim chatters As String()
        SyncLock _lock
            ' Taking the snapshot and clearing under one lock makes activity recorded during the
            ' award call count toward the next battle.
            chatters = _activeChatters.ToArray()
            _activeChatters.Clear()
        End SyncLock

        If chatters.Length = 0 Then Return

        Dim xpAmount = My.Settings.ChatXpPerBattle
        Try
            If Not Await WotService.AwardChatXpAsync(chatters, xpAmount, battleId) Then
                ' Retries once after 5 seconds if the first award returns False; the second result
                ' is ignored.
                Await Task.Delay(5000)
                Await WotService.AwardChatXpAsync(chatters, xpAmount, battleId)
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace

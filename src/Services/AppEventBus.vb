Namespace Services

    ''' <summary>
    ''' Application-wide events shared between services and forms.
    ''' </summary>
    Public Module AppEventBus
        ''' <summary>
        ''' Raised from the polling timer's thread-pool callback, so form handlers must marshal to
        ''' the UI thread.
        ''' </summary>
        Public Event BattleCompleted(battleId As String)

        Friend Sub RaiseBattleCompleted(battleId As String)
            RaiseEvent BattleCompleted(battleId)
        End Sub
    End Module

End Namespace

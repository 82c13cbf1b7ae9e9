Namespace Services
''' <summary>
''' Processes battles against a vertical-climbing ladder (stairs).
''' Outcomes:
'''   Up   - damage &gt;= DamageGoal AND kills &gt;= FragsGoal  -> advance one stair
'''   Down - damage &lt; DamageGoal OR kills &lt; FragsGoal AND retries exhausted -> step back one stair
'''   Stay - damage/kills not met but retries remain         -> retry same stair (state unchanged)
''' </summary>
Public Class StairsProcessor
    Inherits BattlePollerBase

    ' -----------------------------------------------------------------------
    ' State
    ' -----------------------------------------------------------------------

    Private ReadOnly _stairs As IReadOnlyList(Of LadderStair)

    ''' <summary>Stack of stair indices (0-based) already completed. Count = current position.</summary>
    Private ReadOnly _stack As New Stack(Of Integer)()

    ' -----------------------------------------------------------------------
    ' Events
    ' -----------------------------------------------------------------------

    ''' <summary>Raised whenever the climbing state changes (stack mutation).</summary>
    Public Event StateChanged(currentStairNumber As Integer, passedStairNumbers As IReadOnlyList(Of Integer))

    ''' <summary>Raised once when the last stair is reached and passed.</summary>
    Public Event LadderCompleted()

    ''' <summary>Raised after each evaluation with the resulting outcome.</summary>
    Public Event BattleLogged(mapName As String, damage As Integer, kills As Integer, outcome As BattleOutcome, stairNumber As Integer)

    ' -----------------------------------------------------------------------
    ' Construction
    ' -----------------------------------------------------------------------

    Public Sub New(cfg As LadderConfig)
        ' MyBase.New must be the first statement, so the base poller is built before the stairs
        ' are checked.
        MyBase.New(ToPollerConfig(cfg))
        If cfg.Stairs Is Nothing OrElse cfg.Stairs.Count = 0 Then
            Throw New ArgumentException("Ladder must have at least one stair.", NameOf(cfg))
        End If
        ' The read-only wrapper shares the caller's list and stair objects, so RetriesUsed changes
        ' also show up in the config.
        _stairs = cfg.Stairs.AsReadOnly()
    End Sub

    Private Shared Function ToPollerConfig(cfg As LadderConfig) As BattleStatsConfig
        ' Nothing and an empty list both mean solo mode. Nothing is replaced with an empty list so
        ' the poller always gets a list.
        Dim squadMode As Boolean = cfg.SquadMembers IsNot Nothing AndAlso cfg.SquadMembers.Count > 0
        Return New BattleStatsConfig With {
            .WotInstallPath = cfg.WotInstallPath,
            .SquadMode = squadMode,
            .SquadMembers = If(cfg.SquadMembers, New List(Of String)()),
            .PollInterval = cfg.PollInterval,
            .MaxRetries = cfg.MaxRetries
        }
    End Function

    ' -----------------------------------------------------------------------
    ' Lifecycle
    ' -----------------------------------------------------------------------

    Public Overrides Sub Start()
        ' Reset state
        _stack.Clear()
        ' Retry counters live on the shared stair objects, so a restart has to clear them together
        ' with the stack.
        For Each s In _stairs
            s.RetriesUsed = 0
        Next
        MyBase.Start()
        ' Sends listeners the starting position: the stair at index 0, with no stairs passed.
        RaiseStateChanged()
    End Sub

    ' -----------------------------------------------------------------------
    ' Outcome evaluation
    ' -----------------------------------------------------------------------

    Protected Overrides Sub OnBattleProcessed(battle As BattleData)
        ' The stack count is the index of the stair being attempted. The values stored on the
        ' stack are not read here.
        Dim currentIdx As Integer = _stack.Count
        ' Once the ladder is completed, later battles are ignored with no log and no events until
        ' Start is called again.
        If currentIdx >= _stairs.Count Then Return

        Dim currentStair As LadderStair = _stairs(currentIdx)

        ' --- criteria check ---
        Dim damageOk As Boolean = battle.DamageDealt >= currentStair.DamageGoal
        ' A Nothing FragsGoal accepts any kill count, including zero.
        Dim fragsOk As Boolean = Not currentStair.FragsGoal.HasValue OrElse battle.Kills >= currentStair.FragsGoal.Value

        Dim outcome As BattleOutcome = BattleOutcome.Stay

        If damageOk AndAlso fragsOk Then
            ' PASSED — advance
            outcome = BattleOutcome.Up
            ' The pushed value always equals the count before the push, so the stack holds 0..n-1
            ' in order.
            _stack.Push(currentIdx) ' current stair is pushed so stored value equals passed-stair index
            currentStair.RetriesUsed = 0

            RaiseLog($"Stair {currentStair.Number} passed! Damage={battle.DamageDealt}/{currentStair.DamageGoal}, Kills={battle.Kills}/{If(currentStair.FragsGoal Is Nothing, "any", currentStair.FragsGoal.Value.ToString())}")

            ' This fires only on the battle that passes the last stair, because later battles
            ' return at the index check.
            If _stack.Count >= _stairs.Count Then
                RaiseLog("Ladder completed!")
                RaiseEvent LadderCompleted()
            End If
        Else
            ' FAILED
            Dim isFloorStair As Boolean = False
            ' Retries Nothing means unlimited retries, and 999 marks a floor stair. Neither one
            ' counts failures.
            Dim isUnlimited As Boolean = (currentStair.Retries Is Nothing)
            If currentStair.Retries IsNot Nothing Then
                isFloorStair = (currentStair.Retries.Value = 999)
            End If
            Dim hasRetriesLeft As Boolean
            If isFloorStair OrElse isUnlimited Then
                hasRetriesLeft = True
            ElseIf currentStair.Retries.Value = 0 Then
                'retries = 0 means no retries offered — step back on failure
                hasRetriesLeft = False
            Else
                ' With Retries = 3, the first three failures stay (RetriesUsed goes to 1, 2, then
                ' 3) and the fourth steps back.
                hasRetriesLeft = currentStair.RetriesUsed < currentStair.Retries.Value
            End If

            If hasRetriesLeft Then
                outcome = BattleOutcome.Stay
                If Not isFloorStair AndAlso Not isUnlimited Then currentStair.RetriesUsed += 1
                Dim retryLabel As String = If(isFloorStair, "floor stair", If(isUnlimited, "unlimited retries", $"retry {currentStair.RetriesUsed}/{currentStair.Retries.Value}"))
                RaiseLog($"Stair {currentStair.Number} failed ({retryLabel}). Damage={battle.DamageDealt}/{currentStair.DamageGoal}, Kills={battle.Kills}/{If(currentStair.FragsGoal Is Nothing, "any", currentStair.FragsGoal.Value.ToString())}")
            Else
                ' Retries exhausted — step back one stair
                currentStair.RetriesUsed = 0
                ' On the bottom stair with nothing passed, running out of retries keeps the player
                ' in place with a fresh counter.
                If _stack.Count > 0 Then
                    outcome = BattleOutcome.Down
                    _stack.Pop()
                    Dim newIdx = _stack.Count
                    ' The stair the player returns to starts with a fresh retry count.
                    _stairs(newIdx).RetriesUsed = 0
                    RaiseLog($"Stair {currentStair.Number} failed (retries exhausted). Going back to stair {_stairs(newIdx).Number}.")
                Else
                    ' Already at the first stair - cannot step back further
                    outcome = BattleOutcome.Stay
                    RaiseLog($"Stair {currentStair.Number} failed. Already at first stair, staying.")
                End If
            End If
        End If

        ' Reports the stair that was attempted, not the one that is now current.
        RaiseEvent BattleLogged(battle.Map, battle.DamageDealt, battle.Kills, outcome, currentStair.Number)
        RaiseStateChanged()
    End Sub

    Private Sub RaiseStateChanged()
        Dim currentIdx = _stack.Count
        ' -1 means every stair has been passed.
        Dim currentStairNumber = If(currentIdx < _stairs.Count, _stairs(currentIdx).Number, -1)
        ' A Stack enumerates top-first, so the most recently passed stair comes first (descending
        ' order).
        Dim passed As IReadOnlyList(Of Integer) = _stack.Select(Function(i) _stairs(i).Number).ToList().AsReadOnly()
        RaiseEvent StateChanged(currentStairNumber, passed)
    End Sub
End Class
End Namespace

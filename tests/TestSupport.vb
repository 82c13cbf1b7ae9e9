Imports System.Threading
Imports Newtonsoft.Json.Linq

' One test at a time: under Mono, two threads that first read the configuration files at once (the
' settings, and System.Net at the first HTTP request) can make either read fail.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Shared helpers: a game folder made for the run, battle_stats files, and UI pumping.</summary>
Friend Module TestSupport

    ''' <summary>A temporary game folder with an empty logs\battle_stats directory.</summary>
    Public Function NewGameFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "wotgame-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "logs", "battle_stats"))
        Return dir
    End Function

    ''' <summary>Writes a battle_stats file whose name carries a time minutesAhead from now, then a suffix unless told.</summary>
    Public Function WriteBattle(gameDir As String, minutesAhead As Integer, json As JObject, Optional suffixed As Boolean = True) As String
        Dim name = Date.Now.AddMinutes(minutesAhead).ToString("yyyyMMdd_HHmmss") & If(suffixed, "_" & Guid.NewGuid().ToString("N").Substring(0, 6), "") & ".json"
        Dim path = IO.Path.Combine(gameDir, "logs", "battle_stats", name)
        File.WriteAllText(path, json.ToString())
        Return path
    End Function

    ''' <summary>One vehicle's result entry as the game writes it.</summary>
    Public Function Vehicle(damage As Integer, radio As Integer, kills As Integer, team As Integer,
                            Optional credits As Integer = 0, Optional repair As Integer = 0,
                            Optional accountDbid As String = Nothing) As JObject
        Dim v As New JObject From {
            {"damageDealt", damage}, {"damageAssistedRadio", radio}, {"damageAssistedTrack", 0},
            {"damageAssistedStun", 0}, {"kills", kills}, {"team", team},
            {"credits", credits}, {"repair", repair}, {"autoLoadCost", New JArray(0, 0)}}
        If accountDbid IsNot Nothing Then v("accountDBID") = accountDbid
        Return v
    End Function

    ''' <summary>A solo battle: the player's vehicle in personal, the winner in common.</summary>
    Public Function SoloBattle(map As String, winnerTeam As Integer, vehicle As JObject, Optional extraResult As JObject = Nothing) As JObject
        Dim result As New JObject From {
            {"common", New JObject From {{"winnerTeam", winnerTeam}}},
            {"personal", New JObject From {{"avatar", New JObject()}, {"5001", vehicle}}}}
        If extraResult IsNot Nothing Then result.Merge(extraResult)
        Return New JObject From {{"map_name", map}, {"vehicle_name", "T-34"}, {"result", result}}
    End Function

    ''' <summary>A squad battle: players by account id with realName, and their vehicles.</summary>
    Public Function SquadBattle(map As String, winnerTeam As Integer, ParamArray members As (Name As String, Dbid As String, Veh As JObject)()) As JObject
        Dim players As New JObject()
        Dim vehicles As New JObject()
        Dim i = 0
        For Each m In members
            players(m.Dbid) = New JObject From {{"realName", m.Name}}
            m.Veh("accountDBID") = m.Dbid
            i += 1
            vehicles("veh" & i) = New JArray(m.Veh)
        Next
        Return New JObject From {{"map_name", map}, {"result", New JObject From {
            {"common", New JObject From {{"winnerTeam", winnerTeam}}},
            {"players", players}, {"vehicles", vehicles}}}}
    End Function

    ''' <summary>Runs the message loop until the condition holds or the timeout passes.</summary>
    Public Function PumpUntil(condition As Func(Of Boolean), Optional timeoutMs As Integer = 10000) As Boolean
        Dim deadline = Date.UtcNow.AddMilliseconds(timeoutMs)
        While Date.UtcNow < deadline
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        End While
        Return condition()
    End Function

    ''' <summary>A form's or control's designer field (its child controls are private), by name.</summary>
    Public Function Find(Of T)(owner As Object, name As String) As T
        Dim type = owner.GetType()
        While type IsNot Nothing
            Dim field = type.GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            If field IsNot Nothing Then Return CType(field.GetValue(owner), T)
            type = type.BaseType
        End While
        Throw New ArgumentException("No field " & name & " in " & owner.GetType().Name)
    End Function

    ''' <summary>Work for the one STA thread of the run: Mono binds its Windows Forms synchronization
    ''' context, to which every Await on a form returns, to the first thread that makes a control.</summary>
    Private ReadOnly UiWork As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly UiThread As Thread = StartUiThread()

    Private Function StartUiThread() As Thread
        Dim t As New Thread(Sub()
                                For Each work In UiWork.GetConsumingEnumerable()
                                    work()
                                Next
                            End Sub) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ''' <summary>Runs a test body on the STA thread, as Windows Forms needs, and rethrows its failure.</summary>
    Public Sub RunSta(body As Action)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            UiWork.Add(Sub()
                           Try
                               body()
                           Catch ex As Exception
                               failure = ex
                           Finally
                               done.Set()
                           End Try
                       End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Settings back to their defaults, pointing the backend at a closed local port, and no files
    ''' (saved setups, widgets) left in the data folder by an earlier test.
    ''' </summary>
    Public Sub ResetSettings()
        For Each f In Directory.GetFiles(Services.AppPaths.WritableDir)
            File.Delete(f)
        Next
        My.Settings.Reset()
        My.Settings.ServerBaseUrl = "http://127.0.0.1:9"
    End Sub
End Module

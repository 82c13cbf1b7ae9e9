Imports System.Net
Imports System.Net.Sockets

''' <summary>The stubs/StandIns program run for a test, on free ports of 127.0.0.1, with its printed lines kept.</summary>
Friend NotInheritable Class StandInProcess
    Implements IDisposable

    Private ReadOnly _process As Process
    Private ReadOnly _ready As New Threading.ManualResetEventSlim()
    Public ReadOnly Lines As New Concurrent.ConcurrentQueue(Of String)

    ''' <summary>Starts the stand-ins with these arguments and waits until they print "ready".</summary>
    Public Sub New(ParamArray args As String())
        Dim dll = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "stubs", "StandIns", "bin", "Debug", "net10.0", "StandIns.dll"))
        Dim psi As New ProcessStartInfo("dotnet", """" & dll & """ " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        _process = Process.Start(psi)
        AddHandler _process.OutputDataReceived, Sub(s, e)
                                                    If e.Data Is Nothing Then Return
                                                    Lines.Enqueue(e.Data)
                                                    If e.Data = "ready" Then _ready.Set()
                                                End Sub
        AddHandler _process.ErrorDataReceived, Sub(s, e)
                                                   If e.Data IsNot Nothing Then Lines.Enqueue(e.Data)
                                               End Sub
        _process.BeginOutputReadLine()
        _process.BeginErrorReadLine()
        If Not _ready.Wait(30000) Then
            Dispose()
            Throw New InvalidOperationException("The stand-ins did not start: " & String.Join(Environment.NewLine, Lines))
        End If
    End Sub

    ''' <summary>A port on 127.0.0.1 that nothing listens on now.</summary>
    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not _process.HasExited Then _process.Kill()
            ' Waits for the output readers too, so that no file handle of theirs is closed later,
            ' when Mono may have given its number to another file.
            _process.WaitForExit()
        Catch
        End Try
        _process.Dispose()
    End Sub
End Class

' Starts the stand-ins named by its arguments, each on 127.0.0.1 only, and prints "ready" once all
' listen. Arguments are "--name value" pairs (see Options); a stand-in whose port is not given is
' not started. Every request and its effect is printed, so that a run can be read.
Module Program

    Sub Main(args As String())
        Dim opts = Options.Parse(args)
        ' Each stand-in adds its own start line here.
        BackendStandIn.Start(opts)
        If opts.GetPort("obs-port") > 0 Then ObsStandIn.Start(opts.GetPort("obs-port"), opts.GetValue("obs-password", ""), opts.GetValue("obs-media") = "true")
        YouTubeStandIn.Start(opts)
        Console.WriteLine("ready")
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module

''' <summary>"--name value" pairs from the command line; a "--flag" without a value counts as "true".</summary>
Public Class Options
    Private ReadOnly _values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Shared Function Parse(args As String()) As Options
        Dim o As New Options()
        Dim i = 0
        While i < args.Length
            Dim name = args(i).TrimStart("-"c)
            If i + 1 < args.Length AndAlso Not args(i + 1).StartsWith("--") Then
                o._values(name) = args(i + 1)
                i += 2
            Else
                o._values(name) = "true"
                i += 1
            End If
        End While
        Return o
    End Function

    Public Function GetValue(name As String, Optional fallback As String = Nothing) As String
        Dim v As String = Nothing
        Return If(_values.TryGetValue(name, v), v, fallback)
    End Function

    Public Function GetPort(name As String) As Integer
        Return Integer.Parse(GetValue(name, "0"))
    End Function
End Class

''' <summary>What the HTTP stand-ins share: their accept loop and the writing of an answer.</summary>
Public Module HttpStandIn
    ''' <summary>Hands each request to the stand-in's handler on a thread of its own.</summary>
    Public Async Function Serve(listener As System.Net.HttpListener, handle As Action(Of System.Net.HttpListenerContext)) As Task
        While True
            Dim ctx = Await listener.GetContextAsync()
            Dim unused = Task.Run(Sub() handle(ctx))
        End While
    End Function

    Public Sub Respond(ctx As System.Net.HttpListenerContext, status As Integer, body As String, contentType As String)
        Dim bytes = Text.Encoding.UTF8.GetBytes(body)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub
End Module

Imports System.Diagnostics
Imports System.Net.Sockets

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts a built server of this solution under Mono, as the README does, and ends it on Dispose.
Public Class ServerRun
    Implements IDisposable

    Private ReadOnly process As Process

    Public Sub New(exe As String)
        Dim info As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        process = Process.Start(info)
        Assert.Equal("Waiting for connections", process.StandardOutput.ReadLine())
    End Sub

    ' Connects to port 8080 and returns all that the server sends before it closes the connection.
    Public Function Receive() As MemoryStream
        Dim received As New MemoryStream()
        Using client As New TcpClient("localhost", 8080)
            client.GetStream().CopyTo(received)
        End Using
        received.Position = 0
        Return received
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        process.Kill()
        process.WaitForExit()
        process.Dispose()
    End Sub
End Class

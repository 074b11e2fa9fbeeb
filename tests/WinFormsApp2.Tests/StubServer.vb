' Runs stubs/serve.sh, the replacement for the download server, on a free loopback port while the tests run.
Public Class StubServer
    Implements IDisposable

    ''' <summary>
    ''' The path climbs five levels from the test output folder to reach stubs.
    ''' </summary>
    Public Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs"))
    Public ReadOnly BaseUrl As String
    Private ReadOnly server As Process

    Public Sub New()
        ' Port 0 lets the system choose a free port. The listener is stopped so that serve.sh can
        ' bind it.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        BaseUrl = $"http://127.0.0.1:{port}/downloads/game/"
        server = Process.Start(New ProcessStartInfo("bash", $"""{Stubs}/serve.sh"" {port}") With {.UseShellExecute = False})
        Using client As New WebClient()
            ' This allows 600 tries of 200 ms, about two minutes. A WebException means the server
            ' is not answering yet.
            For attempt = 1 To 600
                Try
                    client.DownloadData(BaseUrl & "installer_zipped_files.zip")
                    Return
                Catch ex As WebException
                    Threading.Thread.Sleep(200)
                End Try
            Next
        End Using
        Throw New TimeoutException("stubs/serve.sh did not answer")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill ends the bash process started above.
        server.Kill()
    End Sub

End Class

Imports System.Diagnostics
Imports System.Net

''' <summary>
''' Starts the vendor-server stand-in (stubs/VendorServer) on a free loopback port and points this
''' process's web requests at it through the http_proxy setting; puts stubs/ first on PATH, for the
''' script-host stand-ins.
''' </summary>
Friend Class StandIns
    Implements IDisposable

    Friend ReadOnly Reports As String = Path.GetTempFileName()
    Private ReadOnly server As Process

    Friend Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim info As New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VendorServer.exe"), port & " " & Reports)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        server = Process.Start(info)
        server.StandardOutput.ReadLine()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port & "/")
        WebRequest.DefaultWebProxy = WebRequest.GetSystemWebProxy()
        Dim stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs"))
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(stubs) Then Environment.SetEnvironmentVariable("PATH", stubs & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
    End Sub
End Class

Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Serves the update server stand-in (stubs/UpdateServer/serve.sh) on a free port of 127.0.0.1,
''' with the installer stand-in under the installer names that its index lists.
''' </summary>
Public Class UpdateServerStandIn
    Implements IDisposable

    Private ReadOnly Server As Process
    Public ReadOnly Url As String
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "c4000-test-www")

    Public Sub New()
        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port As Integer = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()
        Url = "http://127.0.0.1:" & Port
        Dim Here As String = AppDomain.CurrentDomain.BaseDirectory
        Dim Serve As String = Path.GetFullPath(Path.Combine(Here, "..", "..", "..", "..", "stubs", "UpdateServer", "serve.sh"))
        Server = Process.Start(New ProcessStartInfo("bash", String.Format("""{0}"" ""{1}"" {2} ""{3}""", Serve, Folder, Port, Path.Combine(Here, "C4000Installer.exe"))) With {.UseShellExecute = False})
        ' Waits for the port to listen (serve.sh lays out the files first). An HTTP probe here hung
        ' for good now and then under Mono (likely the request after a refused one), so TCP it is.
        DeviceStandIn.WaitFor(Function()
                                  Try
                                      Using Client As New TcpClient()
                                          Client.Connect(IPAddress.Loopback, Port)
                                          Return True
                                      End Using
                                  Catch ex As SocketException
                                      Return False
                                  End Try
                              End Function, 10000)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
    End Sub
End Class

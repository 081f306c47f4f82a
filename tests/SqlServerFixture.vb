Imports System.Diagnostics
Imports System.Net.Sockets

''' <summary>The SQL Server stand-in, started on a free loopback port with the sample databases in a folder of its own.</summary>
Public Class SqlServerFixture
    Implements IDisposable

    Public Const Login As String = "sa"
    Public Const Password As String = "Secret#1"
    Public ReadOnly Port As Integer
    Public ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath(), "sqldata-" & Guid.NewGuid.ToString("N"))
    Private Server As Process

    Public Sub New()
        Dim probe As New TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "SqlServer"))
        Server = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {
            """" & Path.Combine(stubs, "bin", "Debug", "net48", "SqlServer.exe") & """", Port, """" & DataFolder & """", Login, """" & Password & """",
            """" & Path.Combine(stubs, "sample.sql") & """"})) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Server.StandardOutput.ReadLine()
    End Sub

    ''' <summary>Points the settings at the stand-in, as a successful connection test leaves them.</summary>
    Public Sub UseIt(Optional ByVal pw As String = Password)
        SetSysValue("SQL_Server", "127.0.0.1," & Port)
        SetSysValue("SQL_Login", Login)
        SetSysValue("SQL_Password", Encrypt(pw))
        SetSysValue("SQL_ConnType", 1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Server.HasExited Then Server.Kill()
    End Sub
End Class

' Starts the SQL Server stand-in on a free local port for the tests and ends it by its PID;
' makes stubs/host the working folder, where the FSA form finds the java stand-in.
Public Class SqlServerFixture
    Implements IDisposable

    Public Const User As String = "sa"
    Public Const Parola As String = "Parola1"
    Public ReadOnly Server As String
    Private ReadOnly serverProcess As Process

    Public Sub New()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(root, "stubs", "host"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Dim dll As String = Directory.GetFiles(Path.Combine(root, "stubs", "SqlServer", "bin"), "SqlServer.dll", SearchOption.AllDirectories) _
            .OrderByDescending(Function(f) File.GetLastWriteTimeUtc(f)).First()
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        serverProcess = Process.Start(New ProcessStartInfo("dotnet", $"""{dll}"" --port {port} --user {User} --password {Parola}") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        serverProcess.StandardOutput.ReadLine() ' the stand-in says when it listens
        Server = "127.0.0.1," & port
        Environment.CurrentDirectory = Path.Combine(root, "stubs", "host")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        serverProcess.Kill()
        serverProcess.WaitForExit()
    End Sub
End Class

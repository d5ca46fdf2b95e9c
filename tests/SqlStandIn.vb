Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports AdminReport

' The application layer keeps its paths and settings in shared state, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the SQL Server stand-in once per test run and points the application layer at it: a
''' fresh data folder whose ServerSettings.xml is written by 007's own code (server 127.0.0.1,
''' SQL authentication, the password in the credential store).
''' </summary>
Public Module SqlStandIn

    Public Const Login As String = "reports"
    Private _dataFolder As String
    Private _server As Process
    Public Port As Integer

    Public Function EnsureStarted() As String
        If _dataFolder IsNot Nothing Then
            AppCommon.AppDataPath = _dataFolder
            WriteSettings()
            Return _dataFolder
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))
        Dim folder As String = Path.Combine(Path.GetTempPath(), "reports-" & Guid.NewGuid().ToString("N"))
        Dim start As New ProcessStartInfo("dotnet", String.Format("""{0}"" {1} ""{2}""", Path.Combine(root, "stubs", "SqlServer", "bin", "SqlServerStandIn.dll"), Port, Path.Combine(folder, "sql")))
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        _server = Process.Start(start)
        ' .ci/run stops the stand-ins whose ids it finds in this file, should a test run end without stopping them.
        If Environment.GetEnvironmentVariable("SQL_STANDIN_PIDS") IsNot Nothing Then File.AppendAllText(Environment.GetEnvironmentVariable("SQL_STANDIN_PIDS"), _server.Id & vbLf)
        _server.StandardOutput.ReadLine()
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf StopServer
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf StopServer

        AppCommon.AppDataPath = folder
        Directory.CreateDirectory(Path.Combine(folder, "ARKSPSettings"))
        WriteSettings()
        _dataFolder = folder
        Return folder
    End Function

    ''' <summary>The server settings and the login's password, as the program saves them.</summary>
    Private Sub WriteSettings()
        AppCommon.WriteServerSettingsToXml("", Nothing, 1, "127.0.0.1," & Port, "SQL Authentication", Login, "secret")
    End Sub

    Private Sub StopServer(ByVal sender As Object, ByVal e As EventArgs)
        If Not _server.HasExited Then _server.Kill()
    End Sub

End Module

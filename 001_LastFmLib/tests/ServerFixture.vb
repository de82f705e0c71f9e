Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports LastFmLib.API20

''' <summary>
''' Starts the Last.fm stand-in (stubs/LastFmServer) on a free port for the tests of the collection
''' "LastFmServer", and points Settings.BaseHost and Settings20.AuthData at it. The server's exe is
''' found through LASTFM_SERVER_EXE or under stubs/LastFmServer/bin above the test assembly.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    ''' <summary>The application seeded in stubs/LastFmServer/seed.xml.</summary>
    Public Shared ReadOnly SeedAuth As New Types.AuthData("0a1b2c3d4e5f60718293a4b5c6d7e8f9", "f93e95f97e0b7ac9193d927d06fb33f4")

    ''' <summary>
    ''' The server process started by the constructor; Dispose kills it if it is still running and
    ''' then releases it.
    ''' </summary>
    Private m_server As Process

    ''' <summary>
    ''' The order matters: the exe is resolved and a port chosen before the process starts, and the
    ''' shared settings are changed only once the server has reported it is listening. On a timeout
    ''' the constructor throws before either setting is touched.
    ''' </summary>
    Public Sub New()
        Dim strExe As String = Environment.GetEnvironmentVariable("LASTFM_SERVER_EXE")
        If String.IsNullOrEmpty(strExe) Then strExe = FindServerExe()

        ' Binding to port 0 makes the OS pick a free loopback port. The listener is stopped
        ' straight away so the server can bind that same port, which it receives as its
        ' command-line argument.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim iPort As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()

        ' The exe runs under mono. Its path is wrapped in quotes so a path with spaces stays one
        ' argument, and the port follows it.
        Dim psi As New ProcessStartInfo("mono", """" & strExe & """ " & iPort)
        psi.UseShellExecute = False
        ' Standard output has to be redirected for BeginOutputReadLine and the OutputDataReceived
        ' handler to receive the server's lines.
        psi.RedirectStandardOutput = True
        Dim ready As New ManualResetEvent(False)
        m_server = New Process With {.StartInfo = psi}
        ' Readiness is the first output line starting with "Listening". A null Data marks the end
        ' of the stream and is skipped.
        AddHandler m_server.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing AndAlso e.Data.StartsWith("Listening") Then ready.Set()
        m_server.Start()
        m_server.BeginOutputReadLine()
        ' The wait lasts at most 30 seconds (30000 ms).
        If Not ready.WaitOne(30000) Then Throw New TimeoutException("The Last.fm stand-in did not start: " & strExe)

        General.Settings.BaseHost = New Uri("http://127.0.0.1:" & iPort & "/")
        Settings20.AuthData = SeedAuth
    End Sub

    ''' <summary>
    ''' Walks up from the test assembly's directory until an ancestor contains
    ''' stubs/LastFmServer/bin, and throws once it passes the root. Of every LastFmServer.exe in any
    ''' subfolder there, the one most recently written wins, so a fresh build in any configuration
    ''' is used.
    ''' </summary>
    Private Shared Function FindServerExe() As String
        Dim dir As DirectoryInfo = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until dir Is Nothing OrElse Directory.Exists(Path.Combine(dir.FullName, "stubs", "LastFmServer", "bin"))
            dir = dir.Parent
        Loop
        If dir Is Nothing Then Throw New FileNotFoundException("LastFmServer.exe not built; set LASTFM_SERVER_EXE")
        Return Directory.GetFiles(Path.Combine(dir.FullName, "stubs", "LastFmServer", "bin"), "LastFmServer.exe", SearchOption.AllDirectories).OrderByDescending(Function(f) File.GetLastWriteTime(f)).First
    End Function

    ''' <summary>
    ''' Runs once, after the last test of the collection.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_server.HasExited Then m_server.Kill()
        m_server.Dispose()
    End Sub

End Class

''' <summary>
''' xUnit creates one ServerFixture for all tests of this collection and disposes it after the last
''' one. Those tests do not run in parallel with each other, so the shared settings hold steady for
''' each of them.
''' </summary>
<CollectionDefinition("LastFmServer")>
Public Class ServerCollection
    Implements ICollectionFixture(Of ServerFixture)
End Class

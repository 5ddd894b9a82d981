' The update and portal stand-in for the tests, as the start script serves it: python3's http.server on the
' port of App.config's settings, over a folder holding the engine build, its md5 and portal2/get.validtill.php.
Public Class UpdateServer
    Implements IDisposable

    ''' <summary>
    ''' Folder of the BridaDex assembly, where the engine and credentials files sit.
    ''' </summary>
    Public Shared ReadOnly AppDir As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Taken from the UpdateServer setting of the app's config, so the program and this server use
    ''' the same port.
    ''' </summary>
    Private ReadOnly port As Integer = New Uri(ConfigurationManager.AppSettings("UpdateServer")).Port
    Private python As Process

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Folder, "portal2"))
        File.WriteAllText(Path.Combine(Folder, "portal2", "get.validtill.php"), "unpaid")
        Dim engine As String = Path.Combine(AppDir, "WinZenTunConsole.exe")
        File.Copy(engine, Path.Combine(Folder, "WinZenTunConsole.exe"))
        Dim hash As Byte() = Security.Cryptography.MD5.Create().ComputeHash(File.ReadAllBytes(engine))
        ' Lower-case hex with dashes removed: bytes AB 01 give AB-01, then ab01.
        File.WriteAllText(Path.Combine(Folder, "WinZenTunConsole.exe.md5"), BitConverter.ToString(hash).Replace("-", "").ToLower())
        Start()
    End Sub

    Public Sub Start()
        ' UseShellExecute off starts python3 directly, so Kill ends this very process.
        python = Process.Start(New ProcessStartInfo("python3", $"-m http.server --bind 127.0.0.1 --directory ""{Folder}"" {port}") With {.UseShellExecute = False})
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        ' Polls by connecting until python3 accepts; after 20 seconds the When filter no longer
        ' catches, so the SocketException fails the caller.
        Do
            Try
                Using client As New Net.Sockets.TcpClient("127.0.0.1", port)
                End Using
                Exit Do
            Catch ex As Net.Sockets.SocketException When DateTime.Now < until
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    Public Sub [Stop]()
        python.Kill()
        ' Waiting makes sure the process has ended before Start or Dispose goes on.
        python.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
        Directory.Delete(Folder, True)
    End Sub

End Class

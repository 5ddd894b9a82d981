' Stand-in for the bonding engine WinZenTunConsole.exe with its driver and cloud. It speaks the protocol
' frmMain.vb reads on 127.0.0.1:29030, reports this machine's network interfaces that are not down as links,
' measures their traffic from the interfaces' byte counters, and lets in any non-empty user name and password.
Public Module Engine

    Public Const Version As Integer = 1

    Function Main(args As String()) As Integer
        If args.Length = 1 AndAlso args(0) = "version" Then Return Version
        If args.Length = 1 AndAlso args(0) = "kill" Then Return KillInstances()
        If args.Length = 1 AndAlso args(0) = "restore" Then Return 0
        If args.Length < 3 OrElse args(0) = "" OrElse args(1) = "" Then Return -3

        Dim listener As New TcpListener(IPAddress.Loopback, 29030)
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        Try
            listener.Start()
        Catch ex As SocketException
            Return -10
        End Try
        Using client As TcpClient = listener.AcceptTcpClient()
            listener.Stop()
            Return Serve(client.GetStream(), args(0), args(2))
        End Using
    End Function

    ' Ends every instance started with a user, also one that is still starting. Mono names such processes
    ' "mono", so they are found by their command line.
    Private Function KillInstances() As Integer
        For Each p As Process In Process.GetProcesses()
            Try
                Dim args As String() = File.ReadAllText("/proc/" & p.Id & "/cmdline").Split({ChrW(0)}, StringSplitOptions.RemoveEmptyEntries)
                Dim exe As Integer = Array.FindIndex(args, Function(a) a.EndsWith("WinZenTunConsole.exe"))
                If exe >= 0 AndAlso args.Length - exe > 3 Then p.Kill()
            Catch ex As SystemException ' it has ended meanwhile
            End Try
        Next
        Return 0
    End Function

    Private Function Serve(stream As NetworkStream, user As String, redundancy As String) As Integer
        Dim buffer(4095) As Byte
        Dim lastBytes As Dictionary(Of String, Long()) = Nothing
        Dim lastTime As DateTime
        Do
            Dim read As Integer = stream.Read(buffer, 0, buffer.Length)
            If read = 0 Then Return -20
            Dim request As String = Encoding.ASCII.GetString(buffer, 0, read)
            If request.Contains("|Exit|") Then Return -11
            For r As Integer = 1 To request.Split({"|Status|"}, StringSplitOptions.None).Length - 1
                Dim links = NetworkInterface.GetAllNetworkInterfaces().Where(Function(n) n.OperationalStatus <> OperationalStatus.Down).ToList()
                Dim bytes = links.ToDictionary(Function(n) n.Name, Function(n) New Long() {n.GetIPv4Statistics().BytesSent, n.GetIPv4Statistics().BytesReceived})
                Dim now As DateTime = DateTime.UtcNow
                Dim reply As String
                If lastBytes Is Nothing Then
                    reply = "0|Measuring links|"
                Else
                    Dim seconds As Double = Math.Max((now - lastTime).TotalSeconds, 0.001)
                    Dim kbps = Function(name As String, i As Integer) If(lastBytes.ContainsKey(name), CLng(Math.Max(0, bytes(name)(i) - lastBytes(name)(i)) * 8 / 1000 / seconds), 0L)
                    Dim linkFields As New StringBuilder()
                    For Each name As String In bytes.Keys
                        linkFields.Append(String.Join("|", name, 0, 0, 0, 1, kbps(name, 0), kbps(name, 1), 0, 0, 0, 0) & "|")
                    Next
                    reply = String.Join("|", 1, bytes.Count, bytes.Keys.Sum(Function(n) kbps(n, 0)), bytes.Keys.Sum(Function(n) kbps(n, 1)), redundancy, user, 0, 0) & "|" & linkFields.ToString()
                End If
                lastBytes = bytes
                lastTime = now
                Dim data As Byte() = Encoding.ASCII.GetBytes(reply)
                stream.Write(data, 0, data.Length)
            Next
        Loop
    End Function

End Module

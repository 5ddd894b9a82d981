Imports System.Reflection

' The jobs of the two forms, run as the program joins them: the real forms under Xvfb, clicked with
' PerformClick, with the engine stand-in beside BridaDex.exe and the update and portal stand-in on 127.0.0.1.
Public Class FormsTests
    Implements IClassFixture(Of UpdateServer), IDisposable

    ''' <summary>
    ''' One UpdateServer is shared by all tests of this class through IClassFixture; tests that stop
    ''' it or change its files put them back before they end.
    ''' </summary>
    Private ReadOnly server As UpdateServer
    Private ReadOnly engine As String = Path.Combine(UpdateServer.AppDir, "WinZenTunConsole.exe")
    Private ReadOnly credentials As String = Path.Combine(UpdateServer.AppDir, "bridadex.credentials")
    ''' <summary>
    ''' Set only by AnswerMessageBoxes; xUnit makes a new FormsTests for each test, so Dispose stops
    ''' the timer of the test that made it.
    ''' </summary>
    Private boxTimer As Timer

    Public Sub New(server As UpdateServer)
        Me.server = server
        ' Runs before each test, so a credentials file that an earlier test left never prefills
        ' the window; File.Delete does nothing when the file is missing.
        File.Delete(credentials)
    End Sub

    ''' <summary>
    ''' Pumps the message queue between checks, so the forms' timers and handlers run on this thread
    ''' while the test waits; after 30 seconds the failed assertion ends the test, and a condition
    ''' already true returns at once.
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(30)
        Do Until condition()
            Assert.True(DateTime.Now < until, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ' Closes each MessageBox from within its modal loop and keeps its text.
    Private Function AnswerMessageBoxes() As List(Of String)
        Dim texts As New List(Of String)
        ' A Windows Forms timer ticks from the message loop, and MessageBox.Show runs its own
        ' modal loop, so the tick fires while the box is open and can close it, letting the click
        ' that showed it return.
        boxTimer = New Timer With {.Interval = 100, .Enabled = True}
        AddHandler boxTimer.Tick, Sub()
                                   ' Boxes are found by the type name MessageBoxForm and the
                                   ' private field msgbox_text of the Windows Forms implementation
                                   ' in use; if either name differs, nothing is found or GetField
                                   ' gives Nothing. ToList copies the forms first, since closing
                                   ' one changes OpenForms.
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                       texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                       box.Close()
                                   Next
                               End Sub
        ' The list fills later, as boxes appear, so callers read it only after their click has
        ' returned.
        Return texts
    End Function

    Private Shared Function OpenMain() As frmMain
        Dim main As New frmMain()
        main.Show()
        Return main
    End Function

    Private Shared Sub EnterCredentials(main As frmMain)
        main.username.Text = "alice"
        main.password.Text = "pass word"
        main.Redundancy.Checked = True
    End Sub

    ' Clicks the button and waits until the engine's outcome has reset the window.
    Private Shared Sub ClickUntilReset(main As frmMain, button As Button)
        button.PerformClick()
        ' Returns once Start is enabled again; if it never went off, this returns at once.
        WaitFor(Function() main.btnStart.Enabled)
    End Sub

    Private Shared Function StartEngine() As frmMain
        Dim main As frmMain = OpenMain()
        EnterCredentials(main)
        main.btnStart.PerformClick()
        WaitFor(Function() main.ToolStripStatusLabel1.Text = "Connected to BridaDex Cloud")
        Return main
    End Function

    Private Shared Function ShownMain() As frmMain
        ' splash opens frmMain itself; Single fails if an earlier window was left open, which
        ' Dispose prevents.
        WaitFor(Function() Application.OpenForms.OfType(Of frmMain)().Any())
        Return Application.OpenForms.OfType(Of frmMain)().Single()
    End Function

    <Fact>
    Public Sub EncryptedTextComesBackOnlyWithItsKey()
        Using main As New frmMain()
            Dim secret As Byte() = main.Encrypt("alice:pass word", "first key")
            Assert.Equal("alice:pass word", main.Decrypt(secret, "first key"))
            ' ThrowsAny also accepts subclasses of CryptographicException, so any such failure of
            ' the wrong key passes.
            Assert.ThrowsAny(Of Security.Cryptography.CryptographicException)(Function() main.Decrypt(secret, "other key"))
        End Using
    End Sub

    <Fact>
    Public Sub StartOpensTheMainWindowWithTheEngineVersion()
        ' The fixture's copy and md5 come from this very engine, so a matching engine must stay
        ' byte for byte as it was.
        Dim engineBefore As Byte() = File.ReadAllBytes(engine)
        Dim splash As New splash()
        splash.Show()
        Dim main As frmMain = ShownMain()
        Assert.Equal("BridaDex Engine version " & WinZenTunConsole.Engine.Version, main.ToolStripStatusLabel1.Text)
        Assert.False(splash.Visible)
        Assert.Equal(engineBefore, File.ReadAllBytes(engine))
    End Sub

    <Fact>
    Public Sub AnEngineUnlikeTheServersIsReplacedByTheDownload()
        ' One appended space changes the file's md5, so splash must fetch the server's copy;
        ' disposing the window lets the second ShownMain find exactly one.
        File.AppendAllText(engine, " ")
        Dim splash As New splash()
        splash.Show()
        ShownMain().Dispose()
        Assert.Equal(File.ReadAllBytes(Path.Combine(server.Folder, "WinZenTunConsole.exe")), File.ReadAllBytes(engine))

        ' A missing engine is fetched the same way.
        File.Delete(engine)
        splash = New splash()
        splash.Show()
        Assert.Equal("BridaDex Engine version " & WinZenTunConsole.Engine.Version, ShownMain().ToolStripStatusLabel1.Text)
        Assert.Equal(File.ReadAllBytes(Path.Combine(server.Folder, "WinZenTunConsole.exe")), File.ReadAllBytes(engine))
    End Sub

    <Fact>
    Public Sub ADownloadUnlikeTheServersMd5IsNotInstalled()
        Dim md5File As String = Path.Combine(server.Folder, "WinZenTunConsole.exe.md5")
        Dim md5 As String = File.ReadAllText(md5File)
        ' The published md5 is replaced by 32 zeros, against which the downloaded file is then
        ' checked, so the check fails and the changed engine must stay as it is.
        File.WriteAllText(md5File, New String("0"c, 32))
        File.AppendAllText(engine, " ")
        Dim engineBefore As Byte() = File.ReadAllBytes(engine)
        Try
            Dim splash As New splash()
            splash.Show()
            ShownMain()
            Assert.Equal(engineBefore, File.ReadAllBytes(engine))
        Finally
            File.WriteAllText(md5File, md5)
            File.Copy(Path.Combine(server.Folder, "WinZenTunConsole.exe"), engine, True)
        End Try
    End Sub

    <Fact>
    Public Sub AnUnreachableServerIsToldBySplashAndSkippedByTheMainWindow()
        ' Stopping kills python3, so splash cannot reach the port; Finally starts it again on the
        ' same port for later tests.
        server.Stop()
        Try
            Dim splash As New splash()
            splash.Show()
            WaitFor(Function() splash.btnExit.Visible)
            Assert.Equal("Unable to connect to server. Are you connected to the Internet?", splash.Status.Text)
            Dim main As frmMain = OpenMain()
            ' Even without the server the main window runs its one-second timer and shows the
            ' Click Start row.
            Assert.True(main.OneSecondTimer.Enabled)
            Assert.Equal("Click Start", main.DataGridView1.Rows(0).Cells(0).Value)
        Finally
            server.Start()
        End Try
    End Sub

    <Fact>
    Public Sub StartShowsTheLinksTheGraphAndTheValidity()
        Dim main As frmMain = OpenMain()
        EnterCredentials(main)
        Dim shown As New HashSet(Of String)
        main.btnStart.PerformClick()
        WaitFor(Function()
                    shown.Add(main.ToolStripStatusLabel1.Text)
                    Return main.Chart1.Series(0).Points.Count >= 2
                End Function)
        Assert.Contains("Measuring links", shown)
        Assert.Equal("Connected to BridaDex Cloud", main.ToolStripStatusLabel1.Text)
        Dim rows As DataGridViewRowCollection = main.DataGridView1.Rows
        Assert.Equal("Total", rows(0).Cells(0).Value)
        ' One row per link plus the Total row first.
        Assert.Equal(CInt(main.lblCandidatesCount.Text) + 1, rows.Count)
        Assert.Contains("lo", rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
        Assert.Equal(CStr(rows(0).Cells(5).Value), main.lblUpkbps.Text)
        Dim axisMax As Double = main.Chart1.ChartAreas(0).AxisY.Maximum
        Assert.Equal(CStr(axisMax), main.lblMaxUp.Text)
        Assert.True(main.Chart1.Series(0).Points.All(Function(p) p.Y <= axisMax))
        Using graph As New Bitmap(main.Chart1.Width, main.Chart1.Height)
            ' DrawToBitmap runs the paint code; any pixel unlike BackColor shows a curve was
            ' drawn. Index i walks the pixels row by row: with a width of 200, i = 405 is x 5, y
            ' 2.
            main.Chart1.DrawToBitmap(graph, New Rectangle(Point.Empty, graph.Size))
            Assert.True(Enumerable.Range(0, graph.Width * graph.Height).Any(Function(i) graph.GetPixel(i Mod graph.Width, i \ graph.Width).ToArgb() <> main.Chart1.BackColor.ToArgb()))
        End Using
        ' unpaid is the text the fixture serves as portal2/get.validtill.php.
        Assert.Equal("Valid Till unpaid", main.lblValidTill.Text)
    End Sub

    <Fact>
    Public Sub AStatusSplitOverTwoReadsIsShownWhenWhole()
        Dim main As frmMain = OpenMain()
        ' Port 0 lets the system pick a free port, so this fake engine does not clash with one on
        ' 29030.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim client As New Net.Sockets.TcpClient()
        client.Connect(Net.IPAddress.Loopback, DirectCast(listener.LocalEndpoint, Net.IPEndPoint).Port)
        Using engineSide As Net.Sockets.TcpClient = listener.AcceptTcpClient()
            listener.Stop()
            ' The connected client is put into the window's private fields as if the engine were
            ' running, so the window reads what engineSide writes.
            GetType(frmMain).GetField("engineClient", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, client)
            GetType(frmMain).GetField("AppRunning", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, True)
            ' The split falls inside the link's up rate: joined, the reads give eth0 with 12 and
            ' 6, while reading the first part alone would give 1 and no down rate.
            For Each part As String In {"1|1|12|6|0|alice|0|0|eth0|0|0|0|1|1", "2|6|0|0|0|0|"}
                Dim data As Byte() = Text.Encoding.ASCII.GetBytes(part)
                engineSide.GetStream().Write(data, 0, data.Length)
                ' Waits until the bytes reach the client, then pumps until the window has read
                ' them all, so the second part is sent only after the first was read on its own.
                Threading.SpinWait.SpinUntil(Function() client.Available > 0, 5000)
                WaitFor(Function() client.Available = 0)
            Next
        End Using
        Dim link As DataGridViewRow = main.DataGridView1.Rows(1)
        Assert.Equal({"eth0", "1", "12", "6"}, {link.Cells(0).Value, link.Cells(1).Value, link.Cells(5).Value, link.Cells(6).Value})
    End Sub

    <Fact>
    Public Sub StartTellsWhyTheEngineDidNotRun()
        Dim main As frmMain = OpenMain()
        EnterCredentials(main)
        main.username.Text = ""
        Dim boxes As List(Of String) = AnswerMessageBoxes()
        ClickUntilReset(main, main.btnStart)
        Assert.Equal({"-3 Provide credentials for Bridadex"}, boxes)
        Assert.Equal("-3 Provide credentials for Bridadex", main.ToolStripStatusLabel1.Text)

        ' Moving the file away makes the start fail; Finally brings it back even when an assertion
        ' fails.
        File.Move(engine, engine & ".away")
        Try
            ClickUntilReset(main, main.btnStart)
            Assert.Equal("Bridadex Engine completed (-1)", main.ToolStripStatusLabel1.Text)
        Finally
            File.Move(engine & ".away", engine)
        End Try
    End Sub

    <Fact>
    Public Sub StopEndsTheEngineAndResetsTheWindow()
        Dim main As frmMain = StartEngine()
        ClickUntilReset(main, main.btnStop)
        Assert.Equal("-11 Stopped from user interface", main.ToolStripStatusLabel1.Text)
        Assert.True(main.username.Enabled AndAlso main.password.Enabled AndAlso main.Redundancy.Enabled AndAlso main.btnRestore.Enabled)
        Assert.False(main.btnStop.Enabled)
        Assert.Equal({"Click Start"}, main.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value))
    End Sub

    <Fact>
    Public Sub ForceStopEndsTheRunningEngine()
        Dim main As frmMain = StartEngine()
        ClickUntilReset(main, main.btnForceStop)
        ' Only the start is checked, as the exit code depends on how the killed process ended.
        Assert.StartsWith("Bridadex Engine completed", main.ToolStripStatusLabel1.Text)
        Assert.Equal("Click Start", main.DataGridView1.Rows(0).Cells(0).Value)
    End Sub

    <Fact>
    Public Sub RestoreRunsTheEngineRestore()
        Dim main As frmMain = OpenMain()
        Dim boxes As List(Of String) = AnswerMessageBoxes()
        main.btnRestore.PerformClick()
        Assert.Equal({"Restore completed"}, boxes)
    End Sub

    <Fact>
    Public Sub RememberMeKeepsTheCredentialsForTheNextWindow()
        Dim main As frmMain = OpenMain()
        EnterCredentials(main)
        main.chkboxRememberMe.Checked = True
        ' The file is written during the click and must not hold the password as plain text.
        main.btnStart.PerformClick()
        Assert.DoesNotContain("pass word", File.ReadAllText(credentials))
        Dim nextMain As frmMain = OpenMain()
        Assert.Equal({"alice", "pass word", True, True}, New Object() {nextMain.username.Text, nextMain.password.Text, nextMain.Redundancy.Checked, nextMain.chkboxRememberMe.Checked})
        ' Unchecking and starting again must remove the file.
        nextMain.chkboxRememberMe.Checked = False
        nextMain.btnStart.PerformClick()
        Assert.False(File.Exists(credentials))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        boxTimer?.Dispose()
        ' Force-stopping each main window ends its engine, so port 29030 is free for the next
        ' test; ToList is needed since disposing a form removes it from OpenForms.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf form Is frmMain Then DirectCast(form, frmMain).btnForceStop.PerformClick()
            form.Dispose()
        Next
    End Sub

End Class

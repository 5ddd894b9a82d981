Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Net.WebRequest
Imports System.IO
Imports System.Security.Cryptography

Public Class frmMain

    ''' <summary>
    ''' Worker thread created by StartApp to run thread_function, so the engine process can block
    ''' without freezing the form.
    ''' </summary>
    Private myThread As Threading.Thread

    ''' <summary>
    ''' Flags shared between the worker thread and the UI timers: thread_function sets and clears
    ''' AppRunning, and sets AppCompleted when the engine exits. OneSecondTimer_Tick reads
    ''' AppCompleted, clears it and calls AppFinished on the UI thread.
    ''' </summary>
    Private AppRunning As Boolean
    Private AppCompleted As Boolean
    ''' <summary>
    ''' Build-time default only: frmMain_Load replaces it with the engine executable in the
    ''' application directory before anything launches or hashes it.
    ''' </summary>
    Private app_name = "c:\d\WinZenTun\WinZenTunConsole\x64\Release\WinZenTunConsole.exe"

    ''' <summary>
    ''' AppFinished is declared as the handler for this event. Within this class, AppFinished also
    ''' runs when the one-second timer finds AppCompleted set.
    ''' </summary>
    Event Finished()

    ''' <summary>
    ''' Held as Object and compared late-bound with integer codes in AppFinished. It is set to -1
    ''' when the engine could not be launched.
    ''' </summary>
    Private ProcessExitCode As Object

    ''' <summary>
    ''' Loopback connection to the engine's status port. AppFinished closes it and creates a new one
    ''' after every run, so the next run connects fresh.
    ''' </summary>
    Private engineClient As New TcpClient()
    ''' <summary>
    ''' Buffer for a status reply that arrived over several reads. ms50Timer_Tick appends to it and
    ''' empties it once the reply is complete.
    ''' </summary>
    Private engine_reply As String = ""
    Private candidates_count As Integer
    Private total_upload_bandwidth As Integer
    Private total_download_bandwidth As Integer
    Private o_upload_redundancy As Integer
    Private o_username As String
    Private count As Integer
    Private AppLaunchTime As DateTime
    Private Now As DateTime
    Private ValidTill_Updated As Boolean

    ''' <summary>
    ''' Lowercase hex MD5 of the engine file as it was before the update check, set by
    ''' Check4Updates.
    ''' </summary>
    Private app_md5 As String

    ''' <summary>
    ''' Runs the engine executable with the single argument "kill" and waits for it to exit. Errors
    ''' are only logged. It is called before each launch, on force stop, on form closing and before
    ''' an engine update replaces the file.
    ''' </summary>
    Private Sub kill_previous_instance()

        Dim Process = New Process
        Try
            Process.StartInfo.CreateNoWindow = True
            Process.StartInfo.FileName = app_name
            Process.StartInfo.Arguments = "kill"
            Process.StartInfo.UseShellExecute = False
            Process.StartInfo.WorkingDirectory = My.Application.Info.DirectoryPath()

            Console.WriteLine("starting application '" + app_name + "' " + Process.StartInfo.Arguments)
            Console.WriteLine("working directory = " + Process.StartInfo.WorkingDirectory)

            Process.Start()
            ' WaitForExit blocks the calling thread; every caller except thread_function is on the
            ' UI thread, so the form waits until the helper ends.
            Process.WaitForExit()
            Process.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Quotes one argument by the Windows command-line parsing rules so it reaches the engine
    ''' unchanged. A non-empty value without space, tab or quote is returned as is. Otherwise
    ''' backslashes are counted: a run followed by a quote is doubled plus one, a run before any
    ''' other character is kept, and a trailing run is doubled so the closing quote stays a
    ''' delimiter. Example: a"b\ becomes "a\"b\\". An empty value becomes two quotes, so it still
    ''' counts as an argument.
    ''' </summary>
    Private Function QuoteArgument(value As String) As String
        If value.Length > 0 AndAlso value.IndexOfAny({" "c, ControlChars.Tab, """"c}) < 0 Then Return value
        Dim sb As New StringBuilder("""")
        Dim slashes As Integer = 0
        For Each ch As Char In value
            If ch = "\"c Then
                slashes += 1
                Continue For
            End If
            sb.Append("\"c, If(ch = """"c, slashes * 2 + 1, slashes))
            sb.Append(ch)
            slashes = 0
        Next
        sb.Append("\"c, slashes * 2)
        Return sb.Append(""""c).ToString()
    End Function

    ''' <summary>
    ''' Worker body: launches the engine with username, password and redundancy flag, then blocks
    ''' for the whole session while status flows over TCP to the timers.
    ''' </summary>
    Private Sub thread_function()
        Dim Process As Process
        AppRunning = True
        Dim redundancyFlag As String = "0"

        If Redundancy.Checked Then
            redundancyFlag = "1"
        End If

        ' Ensures no engine from an earlier run is still alive before the new one starts.
        kill_previous_instance()


        Process = New Process
        Try
            Process.StartInfo.CreateNoWindow = True
            Process.StartInfo.FileName = app_name
            ' Argument order is username, password, then "1" or "0" for redundancy, each
            ' credential quoted separately.
            Process.StartInfo.Arguments = QuoteArgument(username.Text) + " " + QuoteArgument(password.Text) + " " + redundancyFlag
            Process.StartInfo.WorkingDirectory = My.Application.Info.DirectoryPath()
            Process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Console.WriteLine("starting application '" + app_name + "'")
            Console.WriteLine("working directory = " + Process.StartInfo.WorkingDirectory)

            Process.Start()
            Process.WaitForExit()
            ProcessExitCode = Process.ExitCode
            ' Unix exit codes are 0 to 255, so values above 127 are mapped back to negatives. For
            ' example, 251 becomes -5, which matches the negative codes AppFinished checks.
            If Environment.OSVersion.Platform = PlatformID.Unix AndAlso ProcessExitCode > 127 Then ProcessExitCode -= 256

            ' Cleared so the next run's first full status fetches the validity date again.
            ValidTill_Updated = False
            Process.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ProcessExitCode = -1
        End Try
        ' AppRunning is cleared before AppCompleted is set, so the timers stop polling the engine
        ' before AppFinished resets the connection.
        AppRunning = False
        AppCompleted = True


    End Sub

    ''' <summary>
    ''' Runs on the UI thread after each engine exit. It drops the connection, turns the exit code
    ''' into a status text and, for most codes, a dialog, then returns the grid and controls to the
    ''' idle state. Codes not listed only appear in the generic status text.
    ''' </summary>
    Private Sub AppFinished() Handles Me.Finished
        ' A closed TcpClient cannot connect again, so a new instance is created for the next run.
        engineClient.Close()
        engineClient = New TcpClient()
        ' Discards any partial reply so it cannot prefix the next run's first message.
        engine_reply = ""
        ToolStripStatusLabel1.Text = "Bridadex Engine completed (" + ProcessExitCode.ToString() + ")"
        If (ProcessExitCode = -5) Then
            MessageBox.Show("Invalid Username/Password", "BridaDex")
            ToolStripStatusLabel1.Text = "-5 Invalid Credentials!"
        End If
        If (ProcessExitCode = -171) Then
            MessageBox.Show("-171 Driver Installed. start again.", "BridaDex")
            ToolStripStatusLabel1.Text = "-171 Driver Installed. start again."
        End If
        If (ProcessExitCode = -10) Then
            MessageBox.Show("-10 Already Running", "BridaDex")
            ToolStripStatusLabel1.Text = "-10 Already Running"
        End If
        If (ProcessExitCode = -3) Then
            MessageBox.Show("-3 Provide credentials for Bridadex", "BridaDex")
            ToolStripStatusLabel1.Text = "-3 Provide credentials for Bridadex"
        End If
        If (ProcessExitCode = -20) Then
            MessageBox.Show("-20 Disconnected. Bonding destroyed.", "BridaDex")
            ToolStripStatusLabel1.Text = "-20 Disconnected. Bonding destroyed."
        End If
        If (ProcessExitCode = -21) Then
            MessageBox.Show("-21 Security Check: Remote Instance ID Changed.", "BridaDex")
            ToolStripStatusLabel1.Text = "-21 Security Check: Remote Instance ID Changed."
        End If

        ' Stop was requested from the form, so only the status text changes and no dialog is
        ' shown.
        If (ProcessExitCode = -11) Then
            ToolStripStatusLabel1.Text = "-11 Stopped from user interface"
        End If
        If (ProcessExitCode = -14) Then
            MessageBox.Show("-14 Unable to connect to BridaDex root", "BridaDex")
            ToolStripStatusLabel1.Text = "-14 Unable to connect to BridaDex root"
        End If
        If (ProcessExitCode = -77) Then
            MessageBox.Show("BridaDex Adapter installed! Start again.", "BridaDex")
            ToolStripStatusLabel1.Text = "77: Installed loopback adapter."
        End If
        ' Removes row 0 once for each row counted at loop start, emptying the grid.
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            DataGridView1.Rows.RemoveAt(0)
        Next

        ' Row 0 must exist because ms50Timer_Tick writes the totals straight into it.
        DataGridView1.Rows.Add("Click Start")
        ' Re-enables the inputs that StartApp disabled for the run.
        btnStart.Enabled = True
        btnRestore.Enabled = True
        username.Enabled = True
        password.Enabled = True
        Redundancy.Enabled = True
        btnStop.Enabled = False
        lblCandidatesCount.Text = ".."
        lblUpkbps.Text = ".."
        lblMaxUp.Text = ".."


    End Sub

    ''' <summary>
    ''' While the engine runs, each tick either tries to connect to the status port or sends one
    ''' "|Status|" request. ms50Timer_Tick reads the replies. Each tick also hands a finished run to
    ''' AppFinished.
    ''' </summary>
    Private Sub OneSecondTimer_Tick(sender As Object, e As EventArgs) Handles OneSecondTimer.Tick
        If AppRunning Then

            If Not engineClient.Connected Then
                Try

                    ' The connect is synchronous and fails while the engine is still starting. The
                    ' exception is logged and the next tick retries.
                    engineClient.Connect("127.0.0.1", 29030)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
                ToolStripStatusLabel1.Text = "Connecting to BridaDex Engine"
            Else

                Dim stream As NetworkStream
                stream = engineClient.GetStream()
                If stream.CanWrite Then

                    Dim serverMessage As Byte() = Encoding.ASCII.GetBytes("|Status|")
                    Try
                        stream.Write(serverMessage, 0, serverMessage.Length)
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                    End Try
                End If
            End If

        End If
        ' Cleared before AppFinished runs, so each completed run is handled exactly once.
        If AppCompleted Then
            AppCompleted = False
            AppFinished()
        End If


    End Sub

    ''' <summary>
    ''' Restores the saved credentials, resolves the engine path, runs the update check, strips the
    ''' chart down to a bare plot and starts the polling timer.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        AppRunning = False
        AppCompleted = False

        ' File layout, written by btnStart_Click: username line, password line as DPAPI
        ' CurrentUser-protected bytes in Base64, then "1" or "0" for redundancy.
        Dim file_name As String = My.Application.Info.DirectoryPath() + "\bridadex.credentials"

        If File.Exists(file_name) Then
            Dim sr As StreamReader = My.Computer.FileSystem.OpenTextFileReader(file_name)
            username.Text = sr.ReadLine
            Dim saved_password As String = sr.ReadLine
            Try
                ' If Base64 decoding or unprotecting fails, the raw second line is used as the
                ' password.
                password.Text = Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(saved_password), Nothing, DataProtectionScope.CurrentUser))
            Catch ex As Exception ' saved in plain text by an earlier version
                password.Text = saved_password
            End Try
            ' Any third line other than "1", including a missing one, leaves redundancy off.
            If sr.ReadLine = "1" Then
                Redundancy.Checked = True
            Else
                Redundancy.Checked = False
            End If

            sr.Close()

            chkboxRememberMe.Checked = True

        End If

        ' Must come before Check4Updates, which hashes, replaces and runs the file at this path.
        app_name = My.Application.Info.DirectoryPath() + "\WinZenTunConsole.exe"

        Try
            ' Network or file errors from the update check are only logged, and loading continues
            ' with whatever engine is present.
            Check4Updates()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try


        ' Axes start at 0 and every grid, label, tick and axis line is turned off, leaving a plain
        ' trend of upload bandwidth.
        Chart1.ChartAreas(0).AxisX.Interval = 1 'assuming that interval is 1

        Chart1.ChartAreas(0).AxisX.Minimum = 0

        Chart1.ChartAreas(0).AxisY.Interval = 1 'assuming that interval is 1

        Chart1.ChartAreas(0).AxisY.Minimum = 0


        Chart1.Series(0).IsVisibleInLegend = False
        Chart1.ChartAreas(0).AxisX.MajorGrid.Enabled = False
        Chart1.ChartAreas(0).AxisX.MinorGrid.Enabled = False
        Chart1.ChartAreas(0).AxisY.MajorGrid.Enabled = False
        Chart1.ChartAreas(0).AxisY.MinorGrid.Enabled = False
        Chart1.ChartAreas(0).AxisX.LabelStyle.Enabled = False
        Chart1.ChartAreas(0).AxisY.LabelStyle.Enabled = False
        Chart1.ChartAreas(0).AxisX.MajorTickMark.Enabled = False
        Chart1.ChartAreas(0).AxisY.MajorTickMark.Enabled = False
        Chart1.ChartAreas(0).AxisX.MinorTickMark.Enabled = False
        Chart1.ChartAreas(0).AxisY.MinorTickMark.Enabled = False

        Chart1.Series(0).IsValueShownAsLabel = False
        Chart1.ChartAreas(0).AxisX.LineWidth = 0
        Chart1.ChartAreas(0).AxisY.LineWidth = 0

        For i As Integer = 0 To 59
        Next


        ' The 999 ms interval sets how often a status request is sent and how soon a finished run
        ' is noticed.
        OneSecondTimer.Interval = 999
        OneSecondTimer.Enabled = True
        ' Placeholder row 0, later overwritten with the totals.
        DataGridView1.Rows.Add("Click Start")

    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick


    End Sub


    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub username_TextChanged(sender As Object, e As EventArgs) Handles username.TextChanged

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub

    Private Sub password_TextChanged(sender As Object, e As EventArgs) _
        Handles password.TextChanged

    End Sub

    ''' <summary>
    ''' Starts the worker only if the flag shows no run. It disables credential and redundancy
    ''' inputs for the run's duration; AppFinished re-enables them.
    ''' </summary>
    Private Sub StartApp()

        If Not AppRunning Then
            myThread = New System.Threading.Thread(AddressOf thread_function)
            myThread.Start()
            AppLaunchTime = DateTime.Now()
            btnStart.Enabled = False
            btnRestore.Enabled = False
            username.Enabled = False
            password.Enabled = False
            Redundancy.Enabled = False
            btnStop.Enabled = True
            btnForceStop.Enabled = True
            ToolStripStatusLabel1.Text = "Starting Bridadex Engine"
        Else
            ToolStripStatusLabel1.Text = "BridaDex already running"
        End If

    End Sub

    ''' <summary>
    ''' Saves or deletes the credentials file before starting. Deleting first and then opening in
    ''' append mode leaves only the three new lines.
    ''' </summary>
    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click

        Dim file_name As String

        If (chkboxRememberMe.Checked) Then
            file_name = My.Application.Info.DirectoryPath() + "\bridadex.credentials"
            If File.Exists(file_name) Then
                My.Computer.FileSystem.DeleteFile(
                        file_name, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                        Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
            End If

            Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(file_name, True)
            sw.WriteLine(username.Text)
            ' DPAPI CurrentUser protection means only the same Windows user can unprotect it.
            ' Base64 keeps it on one text line.
            sw.WriteLine(Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(password.Text), Nothing, DataProtectionScope.CurrentUser)))
            If Redundancy.Checked Then
                sw.WriteLine("1")
            Else
                sw.WriteLine("0")
            End If
            sw.Close()
            Console.WriteLine(file_name + " successfully written")
        Else
            file_name = My.Application.Info.DirectoryPath() + "\bridadex.credentials"
            If File.Exists(file_name) Then
                My.Computer.FileSystem.DeleteFile(
                        file_name, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                        Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
            End If

        End If

        StartApp()

    End Sub

    ''' <summary>
    ''' Downloads an image over HTTP. It returns Nothing for a blank URL, or after showing a dialog
    ''' when any step fails.
    ''' </summary>
    Private Function GetImageFromURL(url As String) As Image
        Dim img As Image = Nothing
        Try

            ' Check if the url supplied was valid. 
            If String.IsNullOrWhiteSpace(url) Then
                Return Nothing
            End If

            Dim req As WebRequest = HttpWebRequest.Create(url.Trim)

            'You can always add if statements to see if the response you get is an image response. For example: check if content length > 0, etc
            Using resp As WebResponse = req.GetResponse
                Using respStream As Stream = resp.GetResponseStream
                    ' Copying into a new Bitmap detaches the image from the response stream that
                    ' the Using blocks close.
                    img = New Bitmap(Image.FromStream(respStream))
                End Using
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("An error occurred:{0}{0}{1}", vbNewLine, ex.Message), "Exception Thrown",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return img
    End Function


    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs)
        ' Opens the page in the default browser with the current username in the query.
        Process.Start("http://www.uplink-service.example/forgot_password.php?username=" + username.Text)

    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs)
        Process.Start("http://www.uplink-service.example/register.html")
    End Sub

    ''' <summary>
    ''' Runs the engine with "restore" on the UI thread and waits for it. The completion dialog
    ''' appears whatever the exit code.
    ''' </summary>
    Private Sub btnRestore_Click(sender As Object, e As EventArgs) Handles btnRestore.Click
        Dim Process = New Process
        Process.StartInfo.CreateNoWindow = True
        Process.StartInfo.FileName = app_name
        Process.StartInfo.Arguments = "restore"
        Process.StartInfo.UseShellExecute = False
        Process.StartInfo.WorkingDirectory = My.Application.Info.DirectoryPath()
        Process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        Process.StartInfo.RedirectStandardInput = True
        Process.StartInfo.RedirectStandardOutput = True
        Console.WriteLine("starting application '" + app_name + "' " + Process.StartInfo.Arguments)
        Console.WriteLine("working directory = " + Process.StartInfo.WorkingDirectory)

        Process.Start()
        Process.WaitForExit()
        Process.Close()
        MessageBox.Show("Restore completed", "BridaDex")
    End Sub

    ''' <summary>
    ''' Reads whatever the engine has sent, appends it to engine_reply and splits it on "|". Field 0
    ''' is the type. "0" carries a text status in field 1. "1" carries candidate count, total
    ''' upload, total download, redundancy and username in fields 1 to 5, then 11 fields for each
    ''' candidate starting at field 8.
    ''' </summary>
    Private Sub ms50Timer_Tick(sender As Object, e As EventArgs) Handles ms50Timer.Tick


        If AppRunning Then
            If engineClient.Connected Then

                Dim stream As NetworkStream
                stream = engineClient.GetStream
                If stream.CanRead And stream.DataAvailable Then
                    ' A VB array bound is the upper index, so this holds ReceiveBufferSize plus
                    ' one bytes; the read fills at most ReceiveBufferSize of them.
                    Dim bytes(engineClient.ReceiveBufferSize) As Byte
                    Dim read As Integer = stream.Read(bytes, 0, engineClient.ReceiveBufferSize)
                    engine_reply += Encoding.ASCII.GetString(bytes, 0, read)
                    Dim items() As String = Split(engine_reply, "|")
                    Dim items_count As Integer = items.Length
                    ' A status split over reads waits for its rest: 8 fields, then 11 for each candidate.
                    If items(0) = "1" AndAlso (items_count < 3 OrElse IsNumeric(items(1)) AndAlso items_count <= 8 + CInt(items(1)) * 11) Then Exit Sub
                    ' Every reply that got this far, complete or of unknown type, empties the
                    ' buffer.
                    engine_reply = ""

                    If items(0) = "0" And items_count > 1 Then
                        Console.WriteLine("'" + items(1) + "'")
                        ToolStripStatusLabel1.Text = items(1)

                    End If
                    If items(0) = "1" And items_count > 8 Then
                        ' The validity date is requested only on the first full status of each
                        ' run.
                        If Not ValidTill_Updated Then
                            ValidTill_Updated = True
                            update_validtill()
                        End If
                        ToolStripStatusLabel1.Text = "Connected to BridaDex Cloud"

                        candidates_count = CInt(items(1))
                        total_upload_bandwidth = CInt(items(2))
                        total_download_bandwidth = CInt(items(3))
                        o_upload_redundancy = CInt(items(4))
                        o_username = items(5)

                        ' Drops the oldest point once there are more than 30, so at most 31 points
                        ' are kept.
                        If Chart1.Series(0).Points.Count > 30 Then
                            Chart1.Series(0).Points.RemoveAt(0)
                        End If

                        Chart1.Series(0).Points.AddXY(count, total_upload_bandwidth)
                        Chart1.ChartAreas(0).RecalculateAxesScale()
                        ' Shows the recalculated Y-axis maximum as the peak-upload figure.
                        lblMaxUp.Text = Chart1.ChartAreas(0).AxisY.Maximum


                        ' Row 0 holds the totals; candidate i goes to row i + 1.
                        With DataGridView1
                            .Rows(0).Cells(0).Value = "Total"
                            .Rows(0).Cells(1).Value = candidates_count
                            .Rows(0).Cells(5).Value = total_upload_bandwidth
                            .Rows(0).Cells(6).Value = total_download_bandwidth
                            lblCandidatesCount.Text = candidates_count
                            lblUpkbps.Text = total_upload_bandwidth
                            For i As Integer = 0 To candidates_count - 1
                                ' Adds rows until row i + 1 exists.
                                If .Rows.Count() < i + 2 Then

                                    DataGridView1.Rows.Add("Click Start")
                                End If

                                ' Field offsets inside a candidate's block map to columns
                                ' 0,4,7,2,3,5,6. For example, candidate 1 starts at item 19, so
                                ' its column 1 comes from item 23.
                                .Rows(i + 1).Cells(0).Value = items(8 + (i * 11))
                                .Rows(i + 1).Cells(1).Value = items(8 + (i * 11) + 4)
                                .Rows(i + 1).Cells(2).Value = items(8 + (i * 11) + 7)
                                .Rows(i + 1).Cells(3).Value = items(8 + (i * 11) + 2)
                                .Rows(i + 1).Cells(4).Value = items(8 + (i * 11) + 3)
                                .Rows(i + 1).Cells(5).Value = items(8 + (i * 11) + 5)
                                .Rows(i + 1).Cells(6).Value = items(8 + (i * 11) + 6)

                            Next
                            ' Trims rows left from a run with more candidates. With 4 rows and n =
                            ' 1, the loop runs for i = 1 and 2, removing row 2 twice and leaving
                            ' rows 0 and 1.
                            For i As Integer = candidates_count To .Rows.Count() - 2
                                Console.WriteLine("should remove a line")
                                DataGridView1.Rows.RemoveAt(candidates_count + 1)

                            Next
                        End With
                    End If

                End If
            Else
                Console.WriteLine("tcpclient is disconnected!!??")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Kills the engine, then End terminates the whole process, including the worker thread blocked
    ''' in WaitForExit.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) _
        Handles MyBase.FormClosing
        kill_previous_instance()
        End

    End Sub

    ''' <summary>
    ''' Asks the engine to exit over the status connection. Its exit then returns through
    ''' thread_function and AppFinished. Without a live connection nothing is sent.
    ''' </summary>
    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        If AppRunning And engineClient.Connected Then
            Dim stream As NetworkStream
            stream = engineClient.GetStream()
            If stream.CanWrite Then

                Dim serverMessage As Byte() = Encoding.ASCII.GetBytes("|Exit|")
                stream.Write(serverMessage, 0, serverMessage.Length)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the kill helper. The worker's wait then ends and the normal completion path runs.
    ''' </summary>
    Private Sub btnForceStop_Click(sender As Object, e As EventArgs) _
        Handles btnForceStop.Click

        kill_previous_instance()

    End Sub

    Private Sub lblBilling_Click(sender As Object, e As EventArgs)
        Process.Start("http://www.uplink-service.example/billing.php?username=" + username.Text)
    End Sub


    Private Sub lblSupport_Click(sender As Object, e As EventArgs)
        Process.Start("http://www.uplink-service.example/support.php?username=" + username.Text)

    End Sub

    ''' <summary>
    ''' Asks the portal server, configured as PortalServer, for the account's validity using escaped
    ''' credentials in the query. The body is shown after "Valid Till". It runs on the UI thread, so
    ''' the 2-second timeout bounds the pause, and failures leave the label unchanged.
    ''' </summary>
    Private Sub update_validtill()
        Try
            Dim _validtill As WebRequest =
                    HttpWebRequest.Create(ConfigurationManager.AppSettings("PortalServer") + "/portal2/get.validtill.php?username=" +
                                          Uri.EscapeDataString(username.Text) + "&password=" + Uri.EscapeDataString(password.Text))
            _validtill.Timeout = 2000
            Dim s As StreamReader
            Dim t As WebResponse = _validtill.GetResponse()
            s = New StreamReader(t.GetResponseStream())
            lblValidTill.Text = "Valid Till " + s.ReadToEnd()
            t.Close()
        Catch ex As Exception
            Console.WriteLine("")
        End Try
    End Sub

    Private Sub Label8_Click(sender As Object, e As EventArgs)
        Process.Start("http://www.uplink-service.example/refer.a.friend.php?username=" + username.Text)
    End Sub


    ''' <summary>
    ''' Encrypts UTF-16 text with Rijndael using the key and IV from getAlgorithm. Only ciphertext
    ''' is returned, because Decrypt derives the same IV from the same secret.
    ''' </summary>
    Public Function Encrypt(plainText As String,
                                      secretKey As String) As Byte()

        Using mem As New MemoryStream
            Dim alg As RijndaelManaged = getAlgorithm(secretKey)

            Using crypto As New CryptoStream(mem,
                                             alg.CreateEncryptor(),
                                             CryptoStreamMode.Write)

                Dim data() As Byte = Encoding.Unicode.GetBytes(plainText)
                crypto.Write(data, 0, data.Length)
                ' Writes the padded final block before the memory stream is read.
                crypto.FlushFinalBlock()
                Return mem.ToArray
            End Using

        End Using

    End Function

    ''' <summary>
    ''' Decrypts bytes made by Encrypt with the same secret. The buffer is as long as the
    ''' ciphertext, because PKCS7 padding makes plaintext shorter than ciphertext.
    ''' </summary>
    Public Function Decrypt(encryptedBytes() As Byte,
                                       secretKey As String) As String

        Dim result As String = Nothing

        Using mem As New MemoryStream(encryptedBytes)
            Dim alg As RijndaelManaged = getAlgorithm(secretKey)

            Using crypto As New CryptoStream(mem,
                                             alg.CreateDecryptor(),
                                             CryptoStreamMode.Read)

                ' The bound reduces to mem.Length - 1, giving a buffer of mem.Length bytes.
                Dim data(((mem.Length - 1) +
                                        1) - 1) As Byte
                Dim read As Integer = crypto.Read(data, 0,
                                                  mem.Length)
                result = Encoding.Unicode.GetString(data,
                                                    0, read)
                Return result
            End Using

        End Using

    End Function

    ''' <summary>
    ''' Derives key material from the secret with Rfc2898DeriveBytes and a fixed salt. The first 16
    ''' bytes (128-bit block / 8) become the IV and the next 32 (256-bit key / 8) the key, so
    ''' changing this order changes both.
    ''' </summary>
    Private Function getAlgorithm(secretKey As String) As RijndaelManaged
        Dim hash As New Rfc2898DeriveBytes(secretKey,
                                           Encoding.Unicode.GetBytes("put your salt here"))
        Dim alg As New RijndaelManaged

        alg.KeySize = 256
        alg.IV = hash.GetBytes((alg.BlockSize / 8))
        alg.Key = hash.GetBytes((alg.KeySize / 8))
        alg.Padding = PaddingMode.PKCS7

        Return alg
    End Function


    ''' <summary>
    ''' Returns the lowercase hex MD5 of a file, or "Not Found" when it cannot be opened or read.
    ''' That value never equals a hex digest, so a missing engine always counts as changed.
    ''' </summary>
    Function _md5(file_name As String)
        Dim result = "Not Found"
        Dim hash() As Byte
        Dim md5Hash = MD5.Create()
        Try
            Dim stream = File.OpenRead(file_name)
            stream.Position = 0
            hash = md5Hash.ComputeHash(stream)
            result = PrintByteArray(hash)
            stream.Close()

        Catch ex As Exception
            Return result
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Two hex digits per byte, lowercased at the end: {10, 255} gives "0aff".
    ''' </summary>
    Function PrintByteArray(array() As Byte)
        Dim hexValue As String = ""
        For i As Integer = 0 To array.Length - 1
            hexValue += array(i).ToString("X2")
        Next
        Return hexValue.ToLower()
    End Function

    ''' <summary>
    ''' Downloads the published MD5 of the engine and compares it with the local file's digest. On a
    ''' difference it downloads the engine to a .temp file, installs it only if its digest matches,
    ''' and then runs the engine with "version". Exceptions propagate to frmMain_Load, which then
    ''' skips the version query.
    ''' </summary>
    Private Sub Check4Updates()

        Dim url_md5 = ConfigurationManager.AppSettings("PortalServer") + "/WinZenTunConsole.exe.md5"
        Dim file_md5 As String = My.Application.Info.DirectoryPath() + "\WinZenTunConsole.exe.md5"
        Dim url_newversion = ConfigurationManager.AppSettings("PortalServer") + "/WinZenTunConsole.exe"
        Dim file_newversion_temp As String = My.Application.Info.DirectoryPath() + "\WinZenTunConsole.exe.temp"
        app_md5 = _md5(app_name)
        Dim web_client As Net.WebClient = New Net.WebClient()
        web_client.DownloadFile(url_md5, file_md5)
        Dim web_md5 As String = System.IO.File.ReadAllText(file_md5)
        web_md5 = Trim(web_md5)
        ' Trimming and removing CR/LF stops a trailing newline in the published file from causing
        ' a mismatch.
        web_md5 = web_md5.Replace(vbCr, "").Replace(vbLf, "")

        Console.WriteLine("'" + web_md5 + "'")
        If Not web_md5.Equals(app_md5) Then
            Console.WriteLine("should download file")
            web_client.DownloadFile(url_newversion, file_newversion_temp)
            'Check MD5 to make sure downloaded file is good
            If _md5(file_newversion_temp).Equals(web_md5) Then
                Console.WriteLine("should replace file")

                'Then upgrade
                Try
                    ' Stops any running engine so the file can be deleted; a failed delete is
                    ' ignored here.
                    kill_previous_instance()
                    My.Computer.FileSystem.DeleteFile(
                        app_name, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                        Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                Catch ex As Exception

                End Try

                ' RenameFile takes only the new name and keeps the directory. It throws if the old
                ' engine file is still there, ending the update with an error.
                My.Computer.FileSystem.RenameFile(file_newversion_temp, "WinZenTunConsole.exe")
                Console.WriteLine(file_newversion_temp)
                ToolStripStatusLabel1.Text = "Engine upgraded successfully"
            End If
        End If

        Dim Process = New Process
        Process.StartInfo.CreateNoWindow = True
        Process.StartInfo.FileName = app_name
        Process.StartInfo.Arguments = "version"
        Process.StartInfo.UseShellExecute = False
        Process.StartInfo.WorkingDirectory = My.Application.Info.DirectoryPath()
        Process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        Process.StartInfo.RedirectStandardInput = True
        Process.StartInfo.RedirectStandardOutput = True
        Console.WriteLine("starting application '" + app_name + "' " + Process.StartInfo.Arguments)
        Console.WriteLine("working directory = " + Process.StartInfo.WorkingDirectory)

        Process.Start()
        Process.WaitForExit()
        ' The engine reports its version through its exit code.
        Dim ExitCode As Integer = Process.ExitCode
        Process.Close()
        ToolStripStatusLabel1.Text = "BridaDex Engine version " + ExitCode.ToString

    End Sub

End Class

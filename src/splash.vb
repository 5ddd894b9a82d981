Imports System.Net
Imports System.IO
Imports System.Security.Cryptography

Public Class splash

    Dim app_md5 As String
    ''' <summary>
    ''' Replaced in splash_Load with the executable beside the running application, so this initial
    ''' path is used only if Check4Updates runs before the form loads.
    ''' </summary>
    Dim app_name = "c:\d\WinZenTun\WinZenTunConsole\x64\Release\WinZenTunConsole.exe"

    Private Sub splash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        app_name = My.Application.Info.DirectoryPath & "\WinZenTunConsole.exe"
    End Sub

    Private Sub Check4Updates()
        ' The server URL comes from the UpdateServer app setting; the .md5 file there holds the
        ' expected hash of the current engine executable.
        Dim versionChecker As String = ConfigurationManager.AppSettings("UpdateServer") & "/WinZenTunConsole.exe.md5"
        Dim versionCheckFile As String = My.Application.Info.DirectoryPath & "\WinZenTunConsole.exe.md5"
        Dim newVersionURL As String = ConfigurationManager.AppSettings("UpdateServer") & "/WinZenTunConsole.exe"
        Dim NewFileName As String = My.Application.Info.DirectoryPath & "\WinZenTunConsole.exe.temp"
        Dim engineProcess = New Process()
        engineProcess.StartInfo.CreateNoWindow = True
        engineProcess.StartInfo.FileName = app_name
        engineProcess.StartInfo.Arguments = "version"
        engineProcess.StartInfo.UseShellExecute = False
        engineProcess.StartInfo.WorkingDirectory = My.Application.Info.DirectoryPath
        engineProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        engineProcess.StartInfo.RedirectStandardInput = True
        engineProcess.StartInfo.RedirectStandardOutput = True
        Console.WriteLine("starting application '" + app_name + "' " + engineProcess.StartInfo.Arguments)
        Console.WriteLine("working directory = " & engineProcess.StartInfo.WorkingDirectory)
        ' The engine reports its version through its process exit code rather than its output, so
        ' appVersion stays 0 if the start fails.
        Dim appVersion As Integer
        Try
            engineProcess.Start()
            engineProcess.WaitForExit()
            appVersion = engineProcess.ExitCode
            engineProcess.Close()
            Status.Text = "BridaDex Engine version " & appVersion.ToString()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        ' If the executable cannot be read, this yields "Not Found", which never equals a
        ' published hash, so the download path below is taken.
        app_md5 = _md5(app_name)

        Dim downloader = New WebClient()
        Try
            downloader.DownloadFile(versionChecker, versionCheckFile)
        Catch ex As Exception
            Status.Text = "Unable to connect to server. Are you connected to the Internet?"
            btnExit.Visible = True
            Return
        End Try

        Dim cver As String = File.ReadAllText(versionCheckFile)
        ' Trim and removing CR/LF leave only the hash text, because String.Equals is
        ' case-sensitive and exact, so the server file must hold lowercase hex to match _md5.
        cver = Trim(cver)
        cver = cver.Replace(vbCr, "").Replace(vbLf, "")
        Console.WriteLine("'" & cver & "'")
        If Not cver.Equals(app_md5) Then
            Console.WriteLine("should download file")
            Try
                downloader.DownloadFile(newVersionURL, NewFileName)
            Catch ex As Exception
                Status.Text = "Cannot connect to remote server"
                btnExit.Visible = True
                Return
            End Try
            ' The executable is replaced only when the downloaded file's hash matches the
            ' published one; otherwise the temp file stays and the old engine remains.
            If _md5(NewFileName).Equals(cver) Then
                Console.WriteLine("should replace file")
                Try
                    ' The same Process object is restarted with "kill" before deleting, and any
                    ' failure in stopping or deleting is silently ignored.
                    engineProcess.StartInfo.Arguments = "kill"
                    engineProcess.Start()
                    engineProcess.WaitForExit()
                    My.Computer.FileSystem.DeleteFile(app_name,
                                                      Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                                                      Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                Catch ex As Exception
                End Try
                ' RenameFile takes only the new name, so the temp file becomes
                ' WinZenTunConsole.exe in the same directory.
                My.Computer.FileSystem.RenameFile(NewFileName, "WinZenTunConsole.exe")
                ' Running "version" again gives the upgraded engine's version for the main form's
                ' status label.
                engineProcess.StartInfo.Arguments = "version"
                engineProcess.Start()
                engineProcess.WaitForExit()
                appVersion = engineProcess.ExitCode
                Console.WriteLine(NewFileName)
                Status.Text =
                    "Engine upgraded successfully. Checking for version and driver updates. This may take a few minutes."
            End If
        End If

        ' This message replaces the upgrade message set just above.
        Status.Text = "Checking for version and driver updates. This may take a few minutes."

        Dim frmMain As New frmMain()
        frmMain.Show()
        frmMain.ToolStripStatusLabel1.Text = "BridaDex Engine version " & appVersion.ToString()

        ' The splash is hidden, not closed, so the application keeps running while frmMain is
        ' open.
        Me.Hide()


    End Sub

    ''' <summary>
    ''' Returns the file's MD5 as lowercase hex, or "Not Found" if opening or hashing throws.
    ''' </summary>
    Function _md5(file_name As String)
        Dim rtn As String = "Not Found"
        Dim hasher As MD5 = MD5.Create()
        Try
            Dim stream As FileStream = File.OpenRead(file_name)
            stream.Position = 0
            Dim hash As Byte() = hasher.ComputeHash(stream)
            rtn = PrintByteArray(hash)
            stream.Close()
        Catch ex As Exception
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' The timer is disabled first so the update check runs only once.
    ''' </summary>
    Private Sub check4_Tick(sender As Object, e As EventArgs) Handles check4.Tick
        check4.Enabled = False
        Check4Updates()
    End Sub

    ''' <summary>
    ''' Each byte becomes two uppercase hex digits, lowered at the end; bytes {&amp;HAB, &amp;H01}
    ''' give "ab01".
    ''' </summary>
    Function PrintByteArray(array As Byte()) As Object
        Dim outStr As String = ""
        Dim i As Integer
        For i = 0 To array.Length - 1
            outStr &= array(i).ToString("X2")
        Next i
        Return outStr.ToLower()
    End Function

    ''' <summary>
    ''' End terminates the whole application at once, without closing forms normally.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        End
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click

    End Sub
End Class

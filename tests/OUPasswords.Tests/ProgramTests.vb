''' <summary>The program's own executable, started and worked as a user does.</summary>
Public Class ProgramTests

    ''' <summary>
    ''' The main window's caption, which WaitWindow searches for by exact title.
    ''' </summary>
    Private Const Title As String = "OU Password Expiry Checker"

    <Fact>
    Public Sub UnattendedRunMailsWritesTheEventLogAndExits()
        Using main As frmMain = OpenMain()
            FillValid(main, False, "example", "Company")
            ' Saves a valid setup with the Company OU ticked, for the separate /RUN process to
            ' read.
            Answering(Sub() Find(Of Button)(main, "btnSave").PerformClick())
        End Using
        ' A new random path for Mono's local event log, so the entries read below come only from
        ' this run.
        Dim eventlog As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim mails As List(Of Mail) = Mailed(Sub()
                                                Using program As New Program("/RUN", eventlog)
                                                    ' The run must end by itself within 60 seconds;
                                                    ' Dispose kills it only if it is still running.
                                                    Assert.True(program.Process.WaitForExit(60000))
                                                End Using
                                            End Sub)
        Assert.Equal(3, mails.Count)
        ' Entry files are named by number and sorted numerically, so 10 comes after 9 rather than
        ' after 1.
        Dim entries As String = String.Join(vbLf, IO.Directory.GetFiles(IO.Path.Combine(eventlog, "Application")) _
            .OrderBy(Function(f) CInt(IO.Path.GetFileNameWithoutExtension(f))).Select(Function(f) IO.File.ReadAllText(f)))
        ' The log must show the start, an error for the user erin who has no address, and a
        ' completion count matching the three mails.
        Assert.Matches("(?s)Execution run started\..*Error processing user LDAP://CN=erin,.*: Email address not available\..*Execution run completed\. Emails sent: 3\.", entries)
    End Sub

    <Fact>
    Public Sub ScheduleLeavesADailyRunTaskForTheProgramAndOpensItTheSecondTime()
        Dim folder As String = Environment.GetEnvironmentVariable("SCHEDULED_TASKS_DIR")
        ' Deleting the folder makes the first run create the task and the second run open the
        ' existing one.
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        ' File > Schedule... in two runs of the program: each time the task's properties are
        ' shown, and no error.
        For i As Integer = 1 To 2
            Using program As New Program("")
                Xdotool("windowfocus " & WaitWindow(Title) & " key alt+f h")
                ' The caption comes from DisplayPropertySheet: the task name followed by "
                ' Properties".
                WaitWindow("OUPasswords Properties")
            End Using
        Next
        Dim exe As String = GetType(frmMain).Assembly.Location
        Assert.Equal({"ApplicationName=" & exe, "Parameters=/RUN", "WorkingDirectory=" & IO.Path.GetDirectoryName(exe),
                      "Comment=Finds AD accounts with passwords about to expire and sends notification emails.",
                      "MaxRunTime=02:30:00", "Priority=Normal", "Trigger=Daily 03:00"},
                     IO.File.ReadAllLines(Assert.Single(IO.Directory.GetFiles(folder))))
    End Sub

    <Fact>
    Public Sub ExitSavesTheWindowPosition()
        ' Clears the saved settings so the values read afterwards come only from this exit.
        Registry.LocalMachine.DeleteSubKeyTree(KeyPath, False)
        Using program As New Program("")
            Dim main As String = WaitWindow(Title)
            Xdotool("windowmove " & main & " 30 40")
            ' Gives the window manager time to move the window before Exit is chosen.
            Threading.Thread.Sleep(500)
            Xdotool("windowfocus " & main & " key alt+f x")
            Assert.True(program.Process.WaitForExit(10000))
        End Using
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath)
        Assert.Equal({30, 40}, {key.GetValue("Geometry.Left"), key.GetValue("Geometry.Top")})
    End Sub

    <Fact>
    Public Sub ViewSchedulerShowsTheScheduledTasksFolder()
        Using main As frmMain = OpenMain()
            MenuItem(main, "mnuFileViewScheduler").PerformClick()
            ' WaitWindow throws a TimeoutException if no such window appears within its 100 polls;
            ' the window is then closed through xdotool.
            Xdotool("windowkill " & WaitWindow("Scheduled Tasks"))
        End Using
    End Sub

End Class

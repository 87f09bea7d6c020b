<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives the program's real windows as a user does, and reads what it leaves behind.</summary>
Public Module Harness

    Public Const KeyPath As String = "Software\Cybetor's Place\OU Passwords"

    ''' <summary>The main window as the program opens it, on no saved settings unless keep.</summary>
    Public Function OpenMain(Optional ByVal keep As Boolean = False) As frmMain
        If Not keep Then Registry.LocalMachine.DeleteSubKeyTree(KeyPath, False)
        Dim main As New frmMain
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    Public Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Public Function MenuItem(ByVal form As Form, ByVal name As String) As ToolStripMenuItem
        Return form.MainMenuStrip.Items.Cast(Of ToolStripMenuItem)().SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)()).Single(Function(item) item.Name = name)
    End Function

    Public Function Node(ByVal form As Form, ParamArray ByVal names() As String) As TreeNode
        Dim nodes As TreeNodeCollection = Find(Of TreeView)(form, "tvAD").Nodes
        Dim found As TreeNode = Nothing
        For Each name As String In names
            found = nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = name)
            nodes = found.Nodes
        Next
        Return found
    End Function

    ''' <summary>The program's own executable, started with mono as a user starts it, and ended
    ''' when disposed if it is still running.</summary>
    Public Class Program
        Implements IDisposable
        Public ReadOnly Process As Process

        Public Sub New(ByVal args As String, Optional ByVal eventlog As String = Nothing)
            ' Lets the X server hear that this process's own closed windows are gone.
            Application.DoEvents()
            Dim info As New ProcessStartInfo("mono", """" & GetType(frmMain).Assembly.Location & """ " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
            If eventlog IsNot Nothing Then info.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & eventlog
            Process = Process.Start(info)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Process.HasExited Then Process.Kill()
            Process.Dispose()
        End Sub
    End Class

    Public Function Xdotool(ByVal args As String) As String
        Dim info As New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using tool As Process = Process.Start(info)
            Dim output As String = tool.StandardOutput.ReadToEnd()
            tool.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>The X window of that title, once there is one and it is ready.</summary>
    Public Function WaitWindow(ByVal title As String) As String
        For i As Integer = 1 To 100
            Dim found As String = Xdotool("search --onlyvisible --name ""^" & title & "$""")
            If found <> "" Then
                ' Give the window a moment to be placed and drawn.
                Threading.Thread.Sleep(1000)
                Return found.Split(CChar(vbLf))(0)
            End If
            Threading.Thread.Sleep(100)
        Next
        Throw New TimeoutException("No window " & title)
    End Function

    ''' <summary>Runs action; each modal window that opens meanwhile is answered: a message box is
    ''' closed and its text kept, any other window goes to answer.</summary>
    Public Function Answering(ByVal action As Action, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(w) w.Modal AndAlso w.Visible).ToList()
                                           If f.GetType().Name = "MessageBoxForm" Then
                                               texts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                               f.Close()
                                           Else
                                               answer(f)
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>Sets the form up with valid settings for a run: the OU at path ticked, all three
    ''' notices as plain text (or HTML), the user notified, the local SMTP server.</summary>
    Public Sub FillValid(ByVal main As frmMain, ByVal html As Boolean, ParamArray ByVal path() As String)
        For i As Integer = 1 To path.Length - 1
            Node(main, path.Take(i).ToArray()).Expand()
        Next
        Node(main, path).Checked = True
        For Each notice As String In {"First", "Second", "Exp"}
            Find(Of RadioButton)(main, "rb" & notice & If(html, "HTML", "Text")).Checked = True
        Next
        Find(Of TextBox)(main, "txtAdminEmail").Text = "admin@example.com"
        Find(Of TextBox)(main, "txtSMTPServer").Text = "127.0.0.1"
        Find(Of TextBox)(main, "txtSMTPPort").Text = Environment.GetEnvironmentVariable("SMTP_PORT")
    End Sub

    ''' <summary>The messages that the SMTP server printed while action ran, one a message.</summary>
    Public Function Mailed(ByVal action As Action) As List(Of Mail)
        Dim log As String = Environment.GetEnvironmentVariable("SMTP_LOG")
        Dim start As Long = New IO.FileInfo(log).Length
        action()
        Threading.Thread.Sleep(500)
        Using reader As New IO.StreamReader(New IO.FileStream(log, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
            reader.BaseStream.Seek(start, IO.SeekOrigin.Begin)
            Return reader.ReadToEnd().Split({"---------- MESSAGE FOLLOWS ----------"}, StringSplitOptions.None).Skip(1) _
                .Select(Function(printed) New Mail(printed)).ToList()
        End Using
    End Function

    Public Class Mail
        Public ReadOnly Headers As New Dictionary(Of String, String)
        Public ReadOnly Body As String

        Public Sub New(ByVal printed As String)
            Dim parts() As String = printed.Trim().Split({vbLf & vbLf}, 2, StringSplitOptions.None)
            For Each line As String In parts(0).Split(CChar(vbLf))
                Dim kv() As String = line.Split({": "}, 2, StringSplitOptions.None)
                If kv.Length = 2 Then Headers(kv(0)) = kv(1)
            Next
            Body = parts(1).Replace("------------ END MESSAGE ------------", "").Trim()
            If Header("Content-Transfer-Encoding") = "base64" Then Body = Text.Encoding.UTF8.GetString(Convert.FromBase64String(Body))
        End Sub

        Public Function Header(ByVal name As String) As String
            Return If(Headers.ContainsKey(name), Headers(name), "")
        End Function
    End Class

End Module

' A Windows Forms tool that lets an operator pick directory OUs, containers and groups from a
' lazily loaded tree, and stores its e-mail notification settings under one HKLM registry key. The
' form side only edits that key: LoadSettings, the tree handlers, ValidateInput and SaveSettings.
' The shared Run method reads the same key on its own, so a '/run' start needs no form. Run gets
' the domain's maximum password age from GetExpiryDays and searches each saved OU for accounts
' whose password was set early enough. For each account it picks one of three message templates
' and sends it over SMTP. Settings must be saved before Run sees them, which is why the Run button
' saves first.
Imports System.DirectoryServices
Imports Microsoft.Win32

Public Class frmMain

    ''' <summary>
    ''' Domain root entry found through rootDSE at load. ValidateInput uses its Path when the whole
    ''' domain is selected, and EnsureVisible uses it to walk saved paths back into the tree.
    ''' </summary>
    Dim AdRoot As DirectoryEntry
    ''' <summary>
    ''' Re-entrancy guard for tvAD_AfterCheck. It is True while the handler itself changes
    ''' ancestors' Checked, so those nested events skip both the downward cascade and further parent
    ''' updates.
    ''' </summary>
    Dim updatingParents As Boolean
    ''' <summary>
    ''' Message templates being edited on the form. LoadSettings fills them from the registry or a
    ''' built-in default, the text buttons replace them, and SaveSettings writes them back as UTF-8
    ''' bytes. Run never reads these fields, only the registry.
    ''' </summary>
    Dim NotifyFirstText As String
    Dim NotifySecondText As String
    Dim NotifyExpText As String

    ''' <summary>
    ''' Indexes into the tree's image list, in declared order starting at 0. Open is passed as the
    ''' selected-image index for every OU, container and group node.
    ''' </summary>
    Private Enum AdImages
        AdRoot
        Ou
        Container
        Group
        Open
    End Enum

    ''' <summary>
    ''' Loads a node's child OUs, containers and groups on demand. Each unloaded node carries a
    ''' single placeholder child with no Tag, so the tree shows an expand sign. If the first child
    ''' already has a Tag, the children were loaded before and nothing happens. Otherwise the
    ''' placeholder is removed and real children are added, each with its own placeholder.
    ''' </summary>
    Private Sub AddChildren(ByVal pnode As TreeNode)
        Dim entry As DirectoryEntry
        Dim ou As TreeNode
        Dim nodes As IEnumerator = pnode.Nodes.GetEnumerator()
        nodes.MoveNext()
        ou = CType(nodes.Current, TreeNode)
        If Not ou Is Nothing Then
            If Not ou.Tag Is Nothing Then Exit Sub
            pnode.Nodes.Remove(ou)
        End If
        Cursor.Current = Cursors.WaitCursor
        tvAD.BeginUpdate()
        Try
            ' pnode.Tag holds the node's DirectoryEntry, so the children come straight from the
            ' directory on the first expand.
            For Each entry In pnode.Tag.Children
                ' Only non-empty entries of these three classes are shown. The MoveNext test asks
                ' the directory for a first child, which is one more query per candidate.
                If (entry.SchemaClassName = "organizationalUnit" Or entry.SchemaClassName = "container" _
                    Or entry.SchemaClassName = "group") _
                    AndAlso entry.Children.GetEnumerator.MoveNext Then
                    'don't list EMPTY contailner
                    Dim icon As AdImages = IIf(entry.SchemaClassName = "organizationalUnit", AdImages.Ou, _
                        IIf(entry.SchemaClassName = "container", AdImages.Container, AdImages.Group))
                    ' Mid from position 4 drops the three-character naming prefix, so 'OU=Sales'
                    ' shows as 'Sales' and 'CN=Users' as 'Users'.
                    ou = New TreeNode(Mid(entry.Name, 4), icon, AdImages.Open)
                    ou.Tag = entry
                    ' New children take the parent's tick, so expanding a ticked node shows its
                    ' children ticked as well.
                    ou.Checked = pnode.Checked
                    pnode.Nodes.Add(ou)
                    ' Placeholder child with empty text and no Tag. tvAD_AfterCheck skips it by
                    ' its empty text, and FindOUsToSave by its missing Tag.
                    ou.Nodes.Add(New TreeNode)
                End If
            Next
        Catch ex As Exception
            ' Nodes added before a failure stay in the tree, and the placeholder is already gone.
            MsgBox("Error retrieving list of OU's from the AD:" & vbCrLf & ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
        ' EndUpdate and the cursor reset come after the Try, so they also run when the listing
        ' failed.
        tvAD.EndUpdate()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fires before a node opens, which is when its children are first loaded. EnsureVisible relies
    ''' on this by calling Expand.
    ''' </summary>
    Private Sub tvAD_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvAD.BeforeExpand
        AddChildren(e.Node)
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A '/run' argument, in any letter case, does a silent pass that reports to the event log
        ' and then ends the process, so the form is never shown. ScheduleTask registers the
        ' program with '/RUN'.
        If LCase(Command()) = "/run" Then
            Run(False)
            End
        End If

        Try
            Dim RootDSE As New DirectoryEntry("LDAP://rootDSE")
            Dim ldapRoot As String = "LDAP://" & RootDSE.Properties("defaultNamingContext").Value
            AdRoot = New DirectoryEntry(ldapRoot)
            ' When the root cannot be reached the tree stays empty. ValidateInput and SelectOUs
            ' both check for an empty tree.
            If DirectoryEntry.Exists(AdRoot.Path) Then
                ' The root node gets no placeholder. AddChildren is called directly and the node
                ' is expanded, so the first level is visible at start.
                Dim top As New TreeNode(Mid(AdRoot.Name, 4), AdImages.AdRoot, AdImages.AdRoot)
                top.Tag = AdRoot
                tvAD.Nodes.Add(top)
                AddChildren(top)
                top.Expand()
            End If

        Catch ex As Exception
            MsgBox("Error loading AD information:" & vbCrLf & ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try

        ' Settings are loaded after the tree so SelectOUs can find and tick the saved OUs. True
        ' also restores the saved window position.
        LoadSettings(True)

    End Sub

    ''' <summary>
    ''' Shared so it can run without a form, both from the '/run' start and from the Run button.
    ''' When showmsg is True, results go to message boxes with a wait cursor; when False, they go to
    ''' the Application event log. Every setting is read from the registry here, not from the form.
    ''' </summary>
    Public Shared Sub Run(ByVal showmsg As Boolean)

        ' Empty-array defaults: a missing OUs value yields no OUs, and a missing text value has
        ' length 0, which selects the built-in template below.
        Dim ous(-1) As String
        Dim FirstText() As Byte = {}
        Dim SecondText() As Byte = {}
        Dim ExpText() As Byte = {}
        If showmsg Then Cursor.Current = Cursors.WaitCursor
        ' Entries are written to the Application log with the product name as their source.
        Dim evLog As New EventLog("Application", ".", System.Windows.Forms.Application.ProductName)
        Try

            Dim ou As String
            Dim NotifyFirstDays As Integer
            Dim NotifyFirstType As Integer
            Dim NotifySecondDays As Integer
            Dim NotifySecondType As Integer
            Dim NotifyExpType As Integer
            Dim ExpDays As Long
            Dim NotifyUser As Boolean
            Dim NotifyAdmin As Boolean
            Dim AdminEmail As String
            Dim UserName As String
            Dim FirstNotifyMsg As String
            Dim SecondNotifyMsg As String
            Dim ExpNotifyMsg As String
            Dim NotifyMsg As String
            Dim PasswordLastSet As DateTime
            Dim Subject As String
            Dim Result As SearchResultCollection
            Dim ExpirationDaysAgo As DateTime
            Dim SecondNoticeDay As DateTime
            Dim NotificationsSent As Integer = 0
            Dim NotifyType As Integer

            If Not showmsg Then evLog.WriteEntry("Execution run started.", EventLogEntryType.Information)
            ' Opened read-only, or created when missing, so the GetValue calls below fall back to
            ' their defaults instead of failing on a null key.
            Dim regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Cybetor's Place\OU Passwords", False)
            If regkey Is Nothing Then regkey = Registry.LocalMachine.CreateSubKey("Software\Cybetor's Place\OU Passwords", RegistryKeyPermissionCheck.ReadWriteSubTree)

            'Load all settings
            NotifyFirstDays = regkey.GetValue("Notify.First.Days", 3)
            NotifyFirstType = regkey.GetValue("Notify.First.Type", 0)
            NotifySecondDays = regkey.GetValue("Notify.Second.Days", 1)
            NotifySecondType = regkey.GetValue("Notify.Second.Type", 0)
            ' Type values: 0 turns the notice off, 1 sends plain text and 2 sends HTML (see
            ' IsBodyHtml below).
            NotifyExpType = regkey.GetValue("Notify.Exp.Type", 0)
            NotifyUser = CBool(regkey.GetValue("Email.User", True))
            NotifyAdmin = CBool(regkey.GetValue("Email.Admin", False))
            AdminEmail = CStr(regkey.GetValue("Email.AdminEmail", ""))
            Subject = CStr(regkey.GetValue("Email.Subject", ""))
            Dim SMTPServer As String = regkey.GetValue("SMTP.Server", "")
            ' SaveSettings stores the port as an integer. It becomes a string here and is
            ' converted again when passed to SmtpClient.
            Dim SMTPPort As String = regkey.GetValue("SMTP.Port", 25)
            ' SaveSettings stores OUs as a string array. With the value absent, the empty default
            ' comes back and the OU loop below does nothing.
            ous = regkey.GetValue("OUs", ous)
            If ous Is Nothing Then Exit Sub
            FirstText = regkey.GetValue("Notify.First.Text", FirstText)
            If FirstText.Length = 0 Then
                ' Templates are composite format strings. {0} receives the account name, {1} a day
                ' count and {2} the computed expiry date, as passed to String.Format further down.
                FirstNotifyMsg = "Dear {0}," & vbCrLf & vbCrLf & "Your password will expire in {1} days.  To change your password, log in to ZALTEMEX network either from one of ZALTEMEX offices or through SecureClient, press Ctrl+Alt+Del and select 'Change Password' options'." & vbCrLf & vbCrLf & "Sincerely," & vbCrLf & "UK IT"
            Else
                FirstNotifyMsg = System.Text.UTF8Encoding.UTF8.GetString(FirstText)
            End If
            SecondText = regkey.GetValue("Notify.Second.Text", SecondText)
            If SecondText.Length = 0 Then
                SecondNotifyMsg = "Dear {0}," & vbCrLf & vbCrLf & "Your password will expire in {1} day(s).  To change your password, log in to ZALTEMEX network either from one of ZALTEMEX offices or through SecureClient, press Ctrl+Alt+Del and select 'Change Password' options'." & vbCrLf & vbCrLf & "Sincerely," & vbCrLf & "UK IT"
            Else
                SecondNotifyMsg = System.Text.UTF8Encoding.UTF8.GetString(SecondText)
            End If
            ExpText = regkey.GetValue("Notify.Exp.Text", ExpText)
            If ExpText.Length = 0 Then
                ExpNotifyMsg = "Dear {0}," & vbCrLf & vbCrLf & "Your password has expired.  To change your password, log in to ZALTEMEX network either from one of ZALTEMEX offices or through SecureClient, press Ctrl+Alt+Del and select 'Change Password' options'." & vbCrLf & vbCrLf & "Sincerely," & vbCrLf & "UK IT"
            Else
                ExpNotifyMsg = System.Text.UTF8Encoding.UTF8.GetString(ExpText)
            End If

            regkey.Close()
            ' Maximum password age in whole days, or the fixed fallback when it cannot be read.
            ExpDays = GetExpiryDays()
            ' Passwords set at or before this moment have reached the maximum age. With ExpDays 42
            ' it is 42 days ago.
            ExpirationDaysAgo = DateTime.Now.AddDays(-ExpDays)
            ' With ExpDays 42 and NotifySecondDays 1, SecondNoticeDay is now minus 41 days. Passwords
            ' set at or before it and not yet expired get the second notice.
            SecondNoticeDay = ExpirationDaysAgo.AddDays(NotifySecondDays)

            Dim smtp As System.Net.Mail.SmtpClient
            Try
                ' A failure creating the client ends the whole run before any OU is searched.
                smtp = New System.Net.Mail.SmtpClient(SMTPServer, SMTPPort)
            Catch ex As Exception
                If showmsg Then
                    MsgBox("Error connecting to SMTP server:" & vbCrLf & ex.Message, MsgBoxStyle.Critical, Application.ProductName)
                Else
                    evLog.WriteEntry("Error connecting to SMTP server: " & ex.Message, EventLogEntryType.Error)
                End If
                Exit Sub
            End Try

            ' Each saved entry is an LDAP path of an OU, container, group or the domain root. The
            ' search below covers its whole subtree.
            For Each ou In ous

                Dim user As DirectoryEntry

                Try

                    ' Paths that no longer resolve are passed over without a report.
                    If DirectoryEntry.Exists(ou) Then

                        'This is a major inconvenience!
                        'If account is expired and user was already notified the first time
                        'it must be notified again with the second (expired) message.
                        'So we need to search for all friggin expired accounts.
                        'Never though I would use FileTime for the basis of my search instead
                        'of a convenient DateTime as numbers are much faster to search and
                        'AD engine fully supports FileTime attributes.

                        'Note: there is another reason due to which this is being done. If any
                        'status change has occurred on that account, for example, expired account
                        'was re-enabled and then disabled, moved, etc., user.Properties("pwdLastSet")
                        'property *ALWAYS* returns datetime 1/1/1970 but
                        'ds/dsq returns *ACTUAL* pwdLastSet value. For example, ds/dsq returns
                        'value of 8/27/2007 16:14:16 00 while user.Properties("pwdLastSet") is 1/1/1970.
                        '(Yes, it always uses 1/1/1970 GMT for my region - GMT -5.00).

                        'Actually, this can be (so far as reported) extended to OR/NOT - ed condition, i.e.,
                        'the account was previously disabled, then it was re-enabled and disabled.
                        'At that moment, the following condition does not work. But if status is changed
                        'after the condition checked, for example, account re-enabled, the value becomes
                        'currect.

                        Dim expiredat As DateTime = DateTime.Now.AddDays(-ExpDays + NotifyFirstDays)
                        ' expiredat is the latest password-set time that already needs some
                        ' notice. With ExpDays 42 and NotifyFirstDays 3 it is 39 days ago, so
                        ' passwords within 3 days of expiry and those already expired are both
                        ' matched. The seconds since 1970 become 100-nanosecond ticks plus a fixed
                        ' offset, so the value can be compared with pwdLastSet as an integer.
                        Dim filetime As Int64 = CLng((expiredat - New DateTime(1970, 1, 1)).TotalSeconds * 10000000 + 116444736000000000)


                        ' A fresh DirectoryEntry binds to the saved path for each OU.
                        Dim expired As New DirectorySearcher(New DirectoryEntry(ou))
                        ' Matches user accounts whose password was set no later than expiredat.
                        ' The bitwise matching rule on userAccountControl leaves out accounts with
                        ' the 2 bit or the 65536 bit set.
                        expired.Filter = "(&(objectCategory=person)(objectClass=user)" & _
                        "(!userAccountControl:1.2.840.113556.1.4.803:=2)" & _
                        "(!userAccountControl:1.2.840.113556.1.4.803:=65536)" & _
                        "(pwdLastSet<=" & filetime & "))"

                        expired.SearchScope = SearchScope.Subtree
                        Result = expired.FindAll

                        ' Indexes are used rather than For Each so the error handler can name the
                        ' same result by its position.
                        Dim lastind As Integer = Result.Count - 1
                        Dim i As Integer

                        For i = 0 To lastind

                            Try

                                user = Result.Item(i).GetDirectoryEntry

                                ' A base-scope search on the single account reads pwdLastSet, name
                                ' and mail from the directory search rather than from the entry's
                                ' properties (see the note above).
                                Dim search As New DirectorySearcher(user)
                                search.Filter = "(pwdLastSet=*)"
                                search.SearchScope = SearchScope.Base
                                search.PropertiesToLoad.Add("pwdLastSet")
                                search.PropertiesToLoad.Add("name")
                                search.PropertiesToLoad.Add("mail")

                                Dim searchResult As SearchResult = search.FindOne
                                If searchResult Is Nothing Then Exit Sub

                                ' A missing pwdLastSet or mail throws into the per-user handler
                                ' below, which reports the account and continues with the next
                                ' one.
                                If Not searchResult.Properties.Contains("pwdLastSet") Then
                                    Throw New Exception("Last password change date not available.")
                                End If
                                If Not searchResult.Properties.Contains("mail") Then
                                    Throw New Exception("Email address not available.")
                                End If

                                ' FromFileTime gives local time, matching the DateTime.Now used
                                ' for the thresholds above.
                                PasswordLastSet = DateTime.FromFileTime(CLng(searchResult.Properties("pwdLastSet").Item(0)))
                                UserName = CStr(searchResult.Properties("name").Item(0))
                                Dim UserEmail As String = CStr(searchResult.Properties("mail").Item(0))
                                ' Expiry is the set time plus the maximum age, and it fills {2} in
                                ' the templates.
                                Dim ExpiryDate As DateTime = PasswordLastSet.AddDays(ExpDays)

                                ' Tested oldest first: already expired, then inside the
                                ' second-notice window, else the first notice. With ExpDays 42,
                                ' NotifySecondDays 1 and NotifyFirstDays 3, a password set 43 days
                                ' ago gets the expired text with 0, one set 41.5 days ago gets the
                                ' second text with 1, and one set 40 days ago gets the first text
                                ' with 3. {1} is the configured day count, not the exact time
                                ' left.
                                If PasswordLastSet <= ExpirationDaysAgo Then
                                    NotifyMsg = String.Format(ExpNotifyMsg, UserName, 0, ExpiryDate)
                                    NotifyType = NotifyExpType
                                ElseIf PasswordLastSet <= SecondNoticeDay Then
                                    NotifyMsg = String.Format(SecondNotifyMsg, UserName, NotifySecondDays, ExpiryDate)
                                    NotifyType = NotifySecondType
                                Else
                                    NotifyMsg = String.Format(FirstNotifyMsg, UserName, NotifyFirstDays, ExpiryDate)
                                    NotifyType = NotifyFirstType
                                End If

                                ' A disabled notice type skips the account without sending or
                                ' counting it.
                                If NotifyType = 0 Then Continue For
                                Dim Mail As New System.Net.Mail.MailMessage()
                                ' The administrator address is the sender in every case.
                                ' Recipients are the user, the administrator or both, and
                                ' SaveSettings only stores settings that passed ValidateInput,
                                ' which requires at least one.
                                Mail.From = New System.Net.Mail.MailAddress(AdminEmail)
                                If NotifyUser Then Mail.To.Add(New System.Net.Mail.MailAddress(UserEmail))
                                If NotifyAdmin Then Mail.To.Add(New System.Net.Mail.MailAddress(AdminEmail))
                                Mail.Subject = Subject
                                Mail.Body = NotifyMsg
                                ' Type 2 sends the template as HTML; type 1 sends it as plain
                                ' text.
                                Mail.IsBodyHtml = NotifyType = 2
                                Mail.Priority = System.Net.Mail.MailPriority.High
                                Mail.BodyEncoding = System.Text.UTF8Encoding.UTF8
                                smtp.Send(Mail)

                                ' Counted only after Send returns, so a failed send does not add
                                ' to the total.
                                NotificationsSent = NotificationsSent + 1

                            Catch ex As Exception
                                If showmsg Then
                                    ' A user failure is reported and the loop goes on to the next
                                    ' account. The path in the message is read again from the
                                    ' result.
                                    MsgBox("Error processing user " + Result.Item(i).GetDirectoryEntry.Path & ":" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, Application.ProductName)
                                Else
                                    evLog.WriteEntry("Error processing user " + Result.Item(i).GetDirectoryEntry.Path & ": " & ex.Message, EventLogEntryType.Warning)
                                End If
                            End Try

                        Next

                    End If

                Catch ex As Exception
                    ' An OU failure, such as a failed search, is reported and the next saved OU is
                    ' tried.
                    If showmsg Then
                        MsgBox("Error searching OU " + ou & ":" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, Application.ProductName)
                    Else
                        evLog.WriteEntry("Error searching OU " + ou & ": " & ex.Message, EventLogEntryType.Warning)
                    End If
                End Try

            Next

            ' Summary of the run, with the number of messages handed to the SMTP server.
            If showmsg Then
                MsgBox("Execution run completed. Emails sent: " & NotificationsSent & ".", MsgBoxStyle.Information, Application.ProductName)
            Else
                evLog.WriteEntry("Execution run completed. Emails sent: " & NotificationsSent & ".", EventLogEntryType.Information)
            End If

        Catch ex As Exception
            ' Anything that escapes the inner handlers, such as a registry failure, ends the run
            ' with one error report.
            If showmsg Then MsgBox("Internal error occurred during processing:" & vbCrLf & ex.Message, MsgBoxStyle.Critical, Application.ProductName) Else evLog.WriteEntry("Internal error occurred during processing: " & ex.Message, EventLogEntryType.Error)
        End Try

        If showmsg Then Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Reads maxPwdAge from the domain root and converts it to days. The attribute is a negative
    ''' count of 100-nanosecond units, so it is negated, scaled to seconds and divided by 86400.
    ''' Storing the result in a ULong rounds it to whole days.
    ''' </summary>
    Public Shared Function GetExpiryDays() As ULong

        Dim path As String
        Dim ExpiryDays As ULong

        Try
            Dim RootDSE As New DirectoryEntry("LDAP://rootDSE")
            path = "LDAP://" & RootDSE.Properties("defaultNamingContext").Value
            Dim entry As New DirectoryEntry(path)
            If DirectoryEntry.Exists(entry.Path) Then
                Dim Search As New DirectorySearcher(entry)
                Search.Filter = "(maxPwdAge=*)"
                Search.SearchScope = SearchScope.Base
                Search.PropertiesToLoad.Add("maxPwdAge")

                Dim SearchResult As SearchResult = Search.FindOne
                If Not SearchResult Is Nothing Then
                    If SearchResult.Properties.Contains("maxPwdAge") Then
                        ' Example: -36288000000000 is negated and scaled to 3628800 seconds, which
                        ' divided by 86400 gives 42 days.
                        ExpiryDays = -((SearchResult.Properties("maxPwdAge").Item(0)) * 1.0E-07) / 86400
                        Return ExpiryDays
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        ' This fixed value is used whenever the domain root or maxPwdAge cannot be read. The
        ' caught exception is not reported.
        Return 46

    End Function

    ''' <summary>
    ''' Setting a child's Checked raises this handler again while updatingParents is still False,
    ''' so ticking or unticking cascades through the whole loaded subtree.
    ''' </summary>
    Private Sub tvAD_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAD.AfterCheck
        Dim node As TreeNode = e.Node, child As TreeNode
        Dim newparentstate As Boolean, nodeschecked As Boolean
        If Not updatingParents Then
            newparentstate = node.Checked
            For Each child In node.Nodes
                ' Placeholder children have empty text and are not ticked. Children not yet loaded
                ' pick up the tick from AddChildren when expanded.
                If child.Text <> "" Then child.Checked = newparentstate
            Next
        End If
        ' Events raised by the ancestor updates below stop here, because updatingParents is now
        ' True.
        If updatingParents Then Exit Sub
        updatingParents = True
        ' Unticking a node unticks every ancestor up to the root, because FindOUsToSave treats a
        ' ticked node as selecting its whole subtree.
        If Not newparentstate Then
            child = node.Parent
            Do While Not child Is Nothing
                child.Checked = False
                child = child.Parent
            Loop
        Else
            ' Ticking a node ticks its parent only when all of the parent's children are ticked.
            If Not node.Parent Is Nothing Then
                nodeschecked = True
                For Each child In node.Parent.Nodes
                    If Not child.Checked Then
                        nodeschecked = False
                        Exit For
                    End If
                Next
                ' Only the direct parent is ticked here. Its own handler exits early while
                ' updatingParents is True, so this does not climb further.
                If nodeschecked Then node.Parent.Checked = True
            End If
        End If
        updatingParents = False
    End Sub

    ''' <summary>
    ''' Copies the registry settings onto the form's controls and template fields, and ticks the
    ''' saved OUs in the tree. When geometry is True it also restores the window position. Absent
    ''' values fall back to built-in defaults.
    ''' </summary>
    Private Sub LoadSettings(ByVal geometry As Boolean)

        Dim ous(-1) As String
        Dim FirstText() As Byte = {}
        Dim SecondText() As Byte = {}
        Dim ExpText() As Byte = {}
        Dim val As Integer
        Dim regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Cybetor's Place\OU Passwords", False)
        If regkey Is Nothing Then regkey = Registry.LocalMachine.CreateSubKey("Software\Cybetor's Place\OU Passwords", RegistryKeyPermissionCheck.ReadWriteSubTree)

        val = regkey.GetValue("Notify.First.Days", 3)
        txtFirstDays.Text = "" & val
        val = regkey.GetValue("Notify.First.Type", 0)
        ' Type values outside 0 to 2 match no case and leave the radio buttons as they were.
        Select Case val
            Case 0
                rbFirstDisable.Checked = True
            Case 1
                rbFirstText.Checked = True
            Case 2
                rbFirstHTML.Checked = True
        End Select
        val = regkey.GetValue("Notify.Second.Days", 1)
        txtSecondDays.Text = "" & val
        val = regkey.GetValue("Notify.Second.Type", 0)
        Select Case val
            Case 0
                rbSecondDisable.Checked = True
            Case 1
                rbSecondText.Checked = True
            Case 2
                rbSecondHTML.Checked = True
        End Select

        val = regkey.GetValue("Notify.Exp.Type", 0)
        Select Case val
            Case 0
                rbExpDisable.Checked = True
            Case 1
                rbExpText.Checked = True
            Case 2
                rbExpHTML.Checked = True
        End Select

        chkNotifyUser.Checked = CBool(regkey.GetValue("Email.User", True))
        chkNotifyAdmin.Checked = CBool(regkey.GetValue("Email.Admin", False))
        txtAdminEmail.Text = CStr(regkey.GetValue("Email.AdminEmail", ""))
        txtSubject.Text = CStr(regkey.GetValue("Email.Subject", "Password Expiration Notification"))
        txtSMTPServer.Text = CStr(regkey.GetValue("SMTP.Server", ""))
        val = regkey.GetValue("SMTP.Port", 25)
        txtSMTPPort.Text = "" & val

        ' SelectOUs expands the tree to reach each saved OU, and ticking it cascades down through
        ' tvAD_AfterCheck.
        ous = regkey.GetValue("OUs", ous)
        If Not ous Is Nothing Then SelectOUs(ous)

        FirstText = regkey.GetValue("Notify.First.Text", FirstText)
        If FirstText.Length = 0 Then
            NotifyFirstText = "Dear {0}," & vbCrLf & vbCrLf & "Your password will expire in {1} day(s).  To change your password, log in to ZALTEMEX network either from one of ZALTEMEX offices or through SecureClient, press Ctrl+Alt+Del and select 'Change Password' options'." & vbCrLf & vbCrLf & "Sincerely," & vbCrLf & "UK IT"
        Else
            NotifyFirstText = System.Text.UTF8Encoding.UTF8.GetString(FirstText)
        End If
        SecondText = regkey.GetValue("Notify.Second.Text", SecondText)
        If SecondText.Length = 0 Then
            NotifySecondText = "Dear {0}," & vbCrLf & vbCrLf & "Your password will expire in {1} day(s).  To change your password, log in to ZALTEMEX network either from one of ZALTEMEX offices or through SecureClient, press Ctrl+Alt+Del and select 'Change Password' options'." & vbCrLf & vbCrLf & "Sincerely," & vbCrLf & "UK IT"
        Else
            NotifySecondText = System.Text.UTF8Encoding.UTF8.GetString(SecondText)
        End If
        ExpText = regkey.GetValue("Notify.Exp.Text", ExpText)
        If ExpText.Length = 0 Then
            NotifyExpText = "Dear {0}," & vbCrLf & vbCrLf & "Your password has expired.  To change your password, log in to ZALTEMEX network either from one of ZALTEMEX offices or through SecureClient, press Ctrl+Alt+Del and select 'Change Password' options'." & vbCrLf & vbCrLf & "Sincerely," & vbCrLf & "UK IT"
        Else
            NotifyExpText = System.Text.UTF8Encoding.UTF8.GetString(ExpText)
        End If

        If geometry Then
            ' Mono centres a CenterScreen form after Load, which would undo a saved position.
            If Not regkey.GetValue("Geometry.Left") Is Nothing Then Me.StartPosition = FormStartPosition.Manual
            ' Without a saved value the current position is kept.
            Me.Left = CInt(regkey.GetValue("Geometry.Left", Me.Left))
            Me.Top = CInt(regkey.GetValue("Geometry.Top", Me.Top))
        End If

        regkey.Close()

    End Sub


    ''' <summary>
    ''' Writes the form to the registry and reports whether it did. The window position is written
    ''' first in every case. With geometryonly True nothing else is saved, which is how closing the
    ''' form keeps the position without validating the rest. Otherwise ValidateInput must succeed,
    ''' or False comes back and only the position has been stored.
    ''' </summary>
    Private Function SaveSettings(ByVal geometryonly As Boolean) As Boolean
        Dim firstdays, seconddays As Integer
        Dim ous As ArrayList
        ' Opened writable, or created with read-write access when missing.
        Dim regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Cybetor's Place\OU Passwords", True)

        If regkey Is Nothing Then regkey = Registry.LocalMachine.CreateSubKey("Software\Cybetor's Place\OU Passwords", RegistryKeyPermissionCheck.ReadWriteSubTree)
        regkey.SetValue("Geometry.Left", Me.Left)
        regkey.SetValue("Geometry.Top", Me.Top)
        If geometryonly Then
            regkey.Close()
            Return True
        End If

        ' ValidateInput shows its own message and returns Nothing on the first failed check. On
        ' success it returns the selected OU paths.
        ous = ValidateInput(Validate)
        If ous Is Nothing Then
            regkey.Close()
            Return False
        Else
            ' Stored as a string array, so Run and LoadSettings get it back as an array of paths.
            regkey.SetValue("OUs", ous.ToArray(GetType(String)))
        End If

        ' Day counts are written only when they parse, so a disabled notice with a blank box keeps
        ' its previously saved count.
        If Integer.TryParse(txtFirstDays.Text, firstdays) Then regkey.SetValue("Notify.First.Days", firstdays)
        ' Radio buttons map to 0 for disabled, 1 for text, and anything else to 2 for HTML.
        regkey.SetValue("Notify.First.Type", IIf(rbFirstDisable.Checked, 0, IIf(rbFirstText.Checked, 1, 2)))

        If Integer.TryParse(txtSecondDays.Text, seconddays) Then regkey.SetValue("Notify.Second.Days", seconddays)
        regkey.SetValue("Notify.Second.Type", IIf(rbSecondDisable.Checked, 0, IIf(rbSecondText.Checked, 1, 2)))
        regkey.SetValue("Notify.Exp.Type", IIf(rbExpDisable.Checked, 0, IIf(rbExpText.Checked, 1, 2)))

        regkey.SetValue("SMTP.Server", Trim(txtSMTPServer.Text))
        ' ValidateInput has already checked this value, so the parse succeeds.
        regkey.SetValue("SMTP.Port", Integer.Parse(txtSMTPPort.Text))

        regkey.SetValue("Email.User", chkNotifyUser.Checked)
        regkey.SetValue("Email.Admin", chkNotifyAdmin.Checked)
        regkey.SetValue("Email.AdminEmail", Trim(txtAdminEmail.Text))
        regkey.SetValue("Email.Subject", Trim(txtSubject.Text))
        ' Templates are stored as UTF-8 byte arrays, matching the decoding in LoadSettings and
        ' Run.
        regkey.SetValue("Notify.First.Text", System.Text.UTF8Encoding.UTF8.GetBytes(NotifyFirstText))
        regkey.SetValue("Notify.Second.Text", System.Text.UTF8Encoding.UTF8.GetBytes(NotifySecondText))
        regkey.SetValue("Notify.Exp.Text", System.Text.UTF8Encoding.UTF8.GetBytes(NotifyExpText))
        regkey.Close()

        Return True

    End Function

    ''' <summary>
    ''' Checks the form and collects the OU paths to save. On the first failure it shows a message,
    ''' focuses the control at fault where it has one, and returns Nothing. The checks run in this
    ''' order: at least one OU, valid day counts for enabled notices, first before second, a
    ''' recipient, the admin address, the SMTP server, the port and the subject.
    ''' </summary>
    Private Function ValidateInput(ByVal enforce As Boolean) As ArrayList

        Dim ous As New ArrayList
        Dim ouselected As Integer = 0
        Dim firstdays, seconddays As Integer

        ' A ticked root stands for the whole domain, so only its path is saved and the tree below
        ' is not scanned.
        If tvAD.Nodes.Count > 0 Then
            If tvAD.Nodes.Item(0).Checked Then
                ous.Add(AdRoot.Path)
                ouselected = 1
            Else
                ouselected = FindOUsToSave(tvAD.Nodes.Item(0), ous)
            End If
        End If
        If ouselected = 0 Then
            MsgBox("Please select at least one OU or container to process.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Application.ProductName)
            tvAD.Focus()
            Return Nothing
        End If

        ' Day counts are only required when their notice is enabled.
        If Not rbFirstDisable.Checked Then
            Try
                Integer.Parse(txtFirstDays.Text)
            Catch ex As Exception
                MsgBox("Please enter a valid number of days before " + vbCrLf + "password expiration for the first notifications.", MsgBoxStyle.Critical, Application.ProductName)
                txtFirstDays.Focus()
                Return Nothing
            End Try
        End If
        If Not rbSecondDisable.Checked Then
            Try
                Integer.Parse(txtSecondDays.Text)
            Catch ex As Exception
                MsgBox("Please enter a valid number of days before " + vbCrLf + "password expiration for the second notifications.", MsgBoxStyle.Critical, Application.ProductName)
                txtSecondDays.Focus()
                Return Nothing
            End Try
        End If

        ' The first notice must come more days before expiry than the second, for example 3 and 1.
        ' Equal values are rejected. A disabled notice's box may hold no number, and is not compared.
        If Integer.TryParse(txtFirstDays.Text, firstdays) AndAlso Integer.TryParse(txtSecondDays.Text, seconddays) AndAlso firstdays <= seconddays Then
            MsgBox("First notification must be before the second notification.", MsgBoxStyle.Critical, Application.ProductName)
            Return Nothing
        End If
        ' Run sends to the user, the administrator or both, so at least one must be on.
        If Not (chkNotifyUser.Checked Or chkNotifyAdmin.Checked) Then
            MsgBox("At least one - user or administrator - notification must be active.", MsgBoxStyle.Critical, Application.ProductName)
            Return Nothing
        End If

        ' The admin address is needed even when only users are notified, because Run uses it as
        ' the sender.
        If Trim(txtAdminEmail.Text) = "" Then
            MsgBox("Please enter administrator's email address.", MsgBoxStyle.Critical, Application.ProductName)
            txtAdminEmail.Focus()
            Return Nothing
        End If
        If Trim(txtSMTPServer.Text) = "" Then
            MsgBox("Please enter SMTP server host name or IP address.", MsgBoxStyle.Critical, Application.ProductName)
            txtSMTPServer.Focus()
            Return Nothing
        End If
        Try
            Integer.Parse(txtSMTPPort.Text)
        Catch ex As Exception
            MsgBox("Please enter SMTP server port number.", MsgBoxStyle.Critical, Application.ProductName)
            txtSMTPPort.Focus()
            Return Nothing
        End Try

        If Trim(txtSubject.Text) = "" Then
            MsgBox("Please enter an email subject line.", MsgBoxStyle.Critical, Application.ProductName)
            txtSubject.Focus()
            Return Nothing
        End If


        Return ous

    End Function

    ''' <summary>
    ''' Collects the paths of the highest ticked nodes below parent and returns how many it added. A
    ''' ticked node is saved and its children are not visited, since Run searches each saved path's
    ''' whole subtree. An unticked node is searched for ticked descendants. Example: ticking Sales
    ''' along with its children East and West saves only Sales and returns 1.
    ''' </summary>
    Private Function FindOUsToSave(ByVal parent As TreeNode, ByVal ous As ArrayList) As Integer
        Dim cnode As TreeNode
        Dim nFind As Integer = 0

        For Each cnode In parent.Nodes
            ' Placeholder nodes have no Tag and no children, so they add nothing.
            If cnode.Checked And Not cnode.Tag Is Nothing Then
                ous.Add(cnode.Tag.path)
                nFind = nFind + 1
            Else
                nFind = nFind + FindOUsToSave(cnode, ous)
            End If
        Next

        Return nFind

    End Function

    ''' <summary>
    ''' Ticks the node of each saved path, loading and expanding the tree along the way. When a
    ''' path's node cannot be found, EnsureVisible returns Nothing, setting Checked then throws, and
    ''' the Catch moves on to the next path.
    ''' </summary>
    Private Sub SelectOUs(ByVal ous As Array)
        Dim ou As String
        Dim de As DirectoryEntry

        ' An empty tree means the domain root was not reached at load, so no path can be matched.
        If tvAD.Nodes.Count = 0 Then Exit Sub

        For Each ou In ous
            Try
                de = New DirectoryEntry(ou)
                If Not de Is Nothing Then
                    EnsureVisible(de).Checked = True
                End If
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Returns the tree node for a directory entry, expanding each ancestor from the root down. It
    ''' recurses up through Parent until it reaches AdRoot. On the way back, each Expand triggers
    ''' AddChildren so the next level exists, and the child is found by comparing paths as strings.
    ''' Returns Nothing when any level has no matching node, for example an empty container that
    ''' AddChildren does not list.
    ''' </summary>
    Private Function EnsureVisible(ByVal ou As DirectoryEntry) As TreeNode
        Dim pnode, node As TreeNode

        If ou.Path = AdRoot.Path Then Return tvAD.Nodes.Item(0)
        If ou.Parent.Path = AdRoot.Path Then pnode = tvAD.Nodes.Item(0) Else pnode = EnsureVisible(ou.Parent)
        If pnode Is Nothing Then Return Nothing
        pnode.Expand()

        For Each node In pnode.Nodes
            If node.Tag.path = ou.Path Then
                Return node
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' The result is not needed here, because ValidateInput has already shown why a save failed.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveSettings(False)
        Exit Sub
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        ' Close raises FormClosing, which saves the window position, before End stops the process.
        Me.Close()
        End
        Exit Sub
    End Sub

    Private Sub mnuFileResetChanges_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileResetChanges.Click
        ' Reloads from the registry, dropping unsaved edits. False keeps the window where it is.
        LoadSettings(False)
        Exit Sub

    End Sub

    Private Sub mnuFileSaveSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileSaveSettings.Click
        SaveSettings(False)
        Exit Sub
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only the position is saved on close; other unsaved edits are not kept.
        SaveSettings(True)
    End Sub

    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        ' Run reads the registry, so the form is saved first, and an invalid form stops the run.
        If SaveSettings(False) Then Run(True)
    End Sub

    Private Sub btnSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSchedule.Click
        ScheduleTask()
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Dim about As New frmAbout
        about.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Registers this program with '/RUN' as a daily task named after the executable, then opens
    ''' the task's property sheet so the user can adjust it. If creating the task throws, an
    ''' existing task of the same name is opened instead.
    ''' </summary>
    Private Sub ScheduleTask()
        Try
            Dim schedsvc As New TaskScheduler.ScheduledTasks
            Dim mytask As TaskScheduler.Task

            Try
                mytask = schedsvc.CreateTask(System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath))
                mytask.ApplicationName = Application.ExecutablePath
                mytask.Parameters = "/RUN"
                mytask.WorkingDirectory = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
                mytask.Comment = "Finds AD accounts with passwords about to expire and sends notification emails."
                ' Limits each run to 2 hours 30 minutes.
                mytask.MaxRunTime = New System.TimeSpan(2, 30, 0)
                mytask.Priority = System.Diagnostics.ProcessPriorityClass.Normal
                mytask.Triggers.Add(New TaskScheduler.DailyTrigger(3, 0))
                mytask.Save()
            Catch ex As Exception
                mytask = schedsvc.OpenTask(System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath))
                ' Nothing is open when the task could not be made for another reason: that error is shown.
                If mytask Is Nothing Then
                    schedsvc.Dispose()
                    Throw
                End If
            End Try
            mytask.DisplayPropertySheet()
            schedsvc.Dispose()
        Catch ex As Exception
            MsgBox("Error occurred while communicating with the task scheduler:" + vbCrLf + ex.Message, MsgBoxStyle.Critical, Application.ProductName)
        End Try
    End Sub

    Private Sub mnuFileViewScheduler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileViewScheduler.Click
        System.Diagnostics.Process.Start("explorer.exe", "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}\::{21EC2020-3AEA-1069-A2DD-08002B30309D}\::{D6277990-4C6A-11CF-8D87-00AA0060F5BF}")
    End Sub

    Private Sub btnFirstText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirstText.Click
        ' Nothing from GetText leaves the template unchanged. An accepted edit only reaches the
        ' registry on the next successful save.
        Dim text As String = frmGetText.GetText(Me, NotifyFirstText, False)
        If Not text Is Nothing Then
            NotifyFirstText = text
        End If
    End Sub

    Private Sub btnSecondText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSecondText.Click
        Dim text As String = frmGetText.GetText(Me, NotifySecondText, False)
        If Not text Is Nothing Then
            NotifySecondText = text
        End If
    End Sub

    Private Sub btnExpText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpText.Click
        Dim text As String = frmGetText.GetText(Me, NotifyExpText, False)
        If Not text Is Nothing Then
            NotifyExpText = text
        End If
    End Sub

    Private Sub rbFirstDisable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFirstDisable.CheckedChanged
        ' A disabled notice has no text to edit, so its text button is turned off.
        btnFirstText.Enabled = Not rbFirstDisable.Checked
    End Sub

    Private Sub rbSecondDisable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSecondDisable.CheckedChanged
        btnSecondText.Enabled = Not rbSecondDisable.Checked
    End Sub

    Private Sub rbExpDisable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbExpDisable.CheckedChanged
        btnExpText.Enabled = Not rbExpDisable.Checked
    End Sub

    Private Sub mnuFileSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSchedule.Click
        ' Same action as the Schedule button.
        ScheduleTask()
    End Sub

End Class

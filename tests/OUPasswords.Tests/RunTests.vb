''' <summary>
''' Drives the password-notice tool's main form through its controls and checks what it mails and
''' what it stores. Each test opens a form, fills valid settings, changes some controls, then clicks
''' a button while the message boxes are answered. RunNow returns the captured mails and leaves the
''' box texts in the shared texts field for the test to read. The save test reads the stored
''' settings back from the registry under KeyPath.
''' </summary>
Public Class RunTests

    ''' <summary>
    ''' Each RunNow call overwrites this, so a test that runs twice sees only the latest run's
    ''' boxes.
    ''' </summary>
    Private texts As List(Of String)

    ''' <summary>Valid settings for the Company OU, then change, then Run Now; the messages that
    ''' the SMTP server got, and the message boxes' texts in texts.</summary>
    Private Function RunNow(Optional ByVal change As Action(Of frmMain) = Nothing) As List(Of Mail)
        Using main As frmMain = OpenMain()
            ' The change runs after FillValid, so it overrides the valid defaults.
            FillValid(main, False, "example", "Company")
            If change IsNot Nothing Then change(main)
            ' The click runs inside Answering so its message boxes are captured, and Answering
            ' runs inside Mailed so mail sent during the run is captured; texts is set before
            ' Mailed returns.
            Return Mailed(Sub() texts = Answering(Sub() Find(Of Button)(main, "btnRun").PerformClick()))
        End Using
    End Function

    Private Shared Function ToWhom(ByVal mails As List(Of Mail)) As String()
        Return mails.Select(Function(m) m.Header("To")).OrderBy(Function(t) t).ToArray()
    End Function

    <Fact>
    Public Sub RunNowMailsEachUserInTheWindowTheNoticeForTheAgeOfThePassword()
        Dim mails As List(Of Mail) = RunNow()
        ' erin has no email address, so she gets an error box instead of a mail and is not counted
        ' in the 3 sent.
        Assert.Equal({"bob@example.com", "carol@example.com", "dave@example.com"}, ToWhom(mails))
        Dim body = Function(user As String) mails.Single(Function(m) m.Header("To") = user & "@example.com").Body
        Assert.StartsWith("Dear bob," & vbCrLf & vbCrLf & "Your password will expire in 3 day(s).", body("bob"))
        Assert.StartsWith("Dear carol," & vbCrLf & vbCrLf & "Your password will expire in 1 day(s).", body("carol"))
        ' dave's password is already past expiry, so the expired wording replaces a day count.
        Assert.StartsWith("Dear dave," & vbCrLf & vbCrLf & "Your password has expired.", body("dave"))
        Assert.All(mails, Sub(m) Assert.Equal({"admin@example.com", "Password Expiration Notification", "text/plain; charset=utf-8"}, {m.Header("From"), m.Header("Subject"), m.Header("Content-Type")}))
        Assert.Equal({"Error processing user LDAP://CN=erin,OU=Support,OU=Company,DC=example,DC=com:" & vbCrLf & "Email address not available.",
                      "Execution run completed. Emails sent: 3."}, texts)
    End Sub

    <Fact>
    Public Sub EachNoticeIsSentAsItsTypeSaysOrNotAtAll()
        Dim mails As List(Of Mail) = RunNow(Sub(main)
                                                 Find(Of RadioButton)(main, "rbFirstHTML").Checked = True
                                                 Find(Of RadioButton)(main, "rbSecondDisable").Checked = True
                                             End Sub)
        ' bob's 3 days fall in the first-notice window, now HTML; carol's 1 day falls in the
        ' disabled second window, so she gets nothing; dave's expired notice stays plain text.
        Assert.Equal({"bob@example.com", "dave@example.com"}, ToWhom(mails))
        Assert.Equal("text/html; charset=utf-8", mails.Single(Function(m) m.Header("To") = "bob@example.com").Header("Content-Type"))
        Assert.Equal("text/plain; charset=utf-8", mails.Single(Function(m) m.Header("To") = "dave@example.com").Header("Content-Type"))
        Assert.Equal("Execution run completed. Emails sent: 2.", texts.Last())
    End Sub

    <Fact>
    Public Sub RecipientsFollowTheUserAndAdministratorTicks()
        Dim mails As List(Of Mail) = RunNow(Sub(main) Find(Of CheckBox)(main, "chkNotifyAdmin").Checked = True)
        ' Ticking the administrator adds the admin address to each user's own message rather than
        ' sending separate copies.
        Assert.Equal({"bob@example.com, admin@example.com", "carol@example.com, admin@example.com", "dave@example.com, admin@example.com"}, ToWhom(mails))
        mails = RunNow(Sub(main)
                           Find(Of CheckBox)(main, "chkNotifyAdmin").Checked = True
                           Find(Of CheckBox)(main, "chkNotifyUser").Checked = False
                       End Sub)
        ' With the user unticked, the admin still gets one notice per user, three in all.
        Assert.Equal({"admin@example.com", "admin@example.com", "admin@example.com"}, ToWhom(mails))
    End Sub

    <Fact>
    Public Sub AnEditedTemplateIsMailedWithNameDaysAndExpiryDateFilledIn()
        ' The template dialog opens from the click; its handler edits the text and confirms with
        ' OK before Answering returns.
        Dim mails As List(Of Mail) = RunNow(Sub(main) Answering(Sub() Find(Of Button)(main, "btnSecondText").PerformClick(),
                                                                 Sub(dialog)
                                                                     ' The placeholders take the user name, the days left
                                                                     ' and the expiry date, the last with a format
                                                                     ' string.
                                                                     Find(Of TextBox)(dialog, "txtText").Text = "Hi {0}: {1} left, expires {2:yyyy-MM-dd HH:mm}"
                                                                     Find(Of Button)(dialog, "btnOK").PerformClick()
                                                                 End Sub))
        Dim body As String = mails.Single(Function(m) m.Header("To") = "carol@example.com").Body
        Assert.StartsWith("Hi carol: 1 left, expires ", body)
        ' carol's password was set 41.5 days ago, and the domain's maxPwdAge is 42 days.
        Dim expires As DateTime = DateTime.Parse(body.Substring("Hi carol: 1 left, expires ".Length))
        ' 42 minus 41.5 leaves 0.5 days; formatting to the minute drops seconds, so the parsed
        ' time can fall slightly earlier, hence the lower bound.
        Assert.InRange(expires, DateTime.Now.AddDays(0.4), DateTime.Now.AddDays(0.5))
    End Sub

    <Fact>
    Public Sub SaveNamesEachBadFieldAndStoresNothingUntilAllAreValid()
        Using main As frmMain = OpenMain()
            Dim save = Function() Answering(Sub() Find(Of Button)(main, "btnSave").PerformClick())
            Assert.Equal({"Please select at least one OU or container to process."}, save())
            FillValid(main, False, "example", "Company")
            ' Each tuple is the box, a bad value and the one expected message; the good value is
            ' restored after each, so only one field is bad per save.
            For Each bad In {("txtFirstDays", "x", "Please enter a valid number of days before " & vbCrLf & "password expiration for the first notifications."),
                             ("txtSecondDays", "", "Please enter a valid number of days before " & vbCrLf & "password expiration for the second notifications."),
                             ("txtFirstDays", "1", "First notification must be before the second notification."),
                             ("txtAdminEmail", " ", "Please enter administrator's email address."),
                             ("txtSMTPServer", "", "Please enter SMTP server host name or IP address."),
                             ("txtSMTPPort", "port", "Please enter SMTP server port number."),
                             ("txtSubject", "", "Please enter an email subject line.")}
                Dim box As TextBox = Find(Of TextBox)(main, bad.Item1)
                Dim good As String = box.Text
                box.Text = bad.Item2
                ' Exactly one message means the checks stop at the first bad field.
                Assert.Equal({bad.Item3}, save())
                box.Text = good
            Next
            Find(Of CheckBox)(main, "chkNotifyUser").Checked = False
            Assert.Equal({"At least one - user or administrator - notification must be active."}, save())
            ' No failed save wrote the OUs value.
            Assert.Null(Registry.LocalMachine.OpenSubKey(KeyPath).GetValue("OUs"))
            Find(Of CheckBox)(main, "chkNotifyAdmin").Checked = True
            ' With the administrator ticked one notification is active again, so the save shows no
            ' box.
            Assert.Empty(save())
            Assert.Equal({"LDAP://OU=Company,DC=example,DC=com"}, Registry.LocalMachine.OpenSubKey(KeyPath).GetValue("OUs"))
            ' The days of a disabled notice are not asked for, so an empty box does not stop the save.
            Find(Of RadioButton)(main, "rbFirstDisable").Checked = True
            Find(Of TextBox)(main, "txtFirstDays").Text = ""
            Assert.Empty(save())
            ' A disabled notice type is stored as 0.
            Assert.Equal(0, Registry.LocalMachine.OpenSubKey(KeyPath).GetValue("Notify.First.Type"))
        End Using
    End Sub

End Class

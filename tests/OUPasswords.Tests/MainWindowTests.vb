''' <summary>
''' Drives the main window in the test process through the Harness helpers, and checks its tree of
''' directory containers, its ticks, its saved settings and its dialogs. Each test opens the window
''' with OpenMain, which deletes the saved registry key unless keep is passed. So a test that
''' reopens with keep:=True reads back what its own earlier Using block saved. Node only walks nodes
''' that are already in the tree and fails unless exactly one node matches, so a test expands a
''' level before it asks for nodes below it. Answering returns the text of each message box that
''' appeared, so an empty list means the action raised no message.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Sorts the texts so that the assertions do not depend on the order in which children arrive.
    ''' </summary>
    Private Shared Function Names(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsTheDomainWithItsIconsAndNoEmptyOU()
        Using main As frmMain = OpenMain()
            Assert.Equal("OU Password Expiry Checker", main.Text)
            ' The window icon is expected at 16 by 16 pixels.
            Assert.Equal(New Drawing.Size(16, 16), main.Icon.Size)
            Dim tree As TreeView = Find(Of TreeView)(main, "tvAD")
            ' The key order fixes the image index of each kind of node: 0 for the domain, 1 for an
            ' OU and 2 for a container, which the ImageIndex checks below rely on.
            Assert.Equal({"domain.bmp", "ou.bmp", "container.bmp", "group.bmp", "open.bmp"}, tree.ImageList.Images.Keys.Cast(Of String)())
            Dim root As TreeNode = Node(main, "example")
            Assert.True(root.IsExpanded)
            Assert.Equal(0, root.ImageIndex)
            Assert.Equal(1, Node(main, "example", "Company").ImageIndex)
            Assert.Equal(2, Node(main, "example", "Servers").ImageIndex)
            ' The root's children must not include the node named Empty.
            Assert.DoesNotContain("Empty", Names(root.Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub BrowseLoadsEachLevelOnce()
        Using main As frmMain = OpenMain()
            Dim company As TreeNode = Node(main, "example", "Company")
            ' Before it is expanded, Company holds one node whose text is empty; expanding it
            ' replaces that node with the real children.
            Assert.Equal({""}, Names(company.Nodes))
            company.Expand()
            Assert.Equal({"Sales", "Support"}, Names(company.Nodes))
            ' Collapsing and expanding again must not add the children twice, so the list stays at
            ' two names.
            company.Collapse()
            company.Expand()
            Assert.Equal({"Sales", "Support"}, Names(company.Nodes))
            ' Sales holds only users, so it has no children to list.
            Node(main, "example", "Company", "Sales").Expand()
            Assert.Empty(Node(main, "example", "Company", "Sales").Nodes)
        End Using
    End Sub

    <Fact>
    Public Sub TickCascadesToLoadedChildrenAndUpdatesAncestors()
        Using main As frmMain = OpenMain()
            Dim company As TreeNode = Node(main, "example", "Company")
            company.Expand()
            ' Ticking a parent ticks its loaded children; unticking one child unticks the parent
            ' while its sibling stays ticked.
            company.Checked = True
            Assert.True(Node(main, "example", "Company", "Sales").Checked)
            Assert.True(Node(main, "example", "Company", "Support").Checked)
            Node(main, "example", "Company", "Sales").Checked = False
            Assert.False(company.Checked)
            Assert.True(Node(main, "example", "Company", "Support").Checked)
            ' Ticking the last unticked child again ticks the parent too.
            Node(main, "example", "Company", "Sales").Checked = True
            Assert.True(company.Checked)
            ' A node loaded under a ticked parent comes ticked.
            Node(main, "example").Checked = True
            Node(main, "example", "Servers").Expand()
            Assert.True(Node(main, "example", "Users").Checked)
        End Using
    End Sub

    <Fact>
    Public Sub SavedSettingsAndTheNestedOUComeBackOnStart()
        Using main As frmMain = OpenMain()
            ' For the path example, Company, Sales, FillValid expands {example} and then {example,
            ' Company} before it ticks Sales, and html True selects the HTML option for all three
            ' notices.
            FillValid(main, True, "example", "Company", "Sales")
            Find(Of TextBox)(main, "txtFirstDays").Text = "5"
            Find(Of CheckBox)(main, "chkNotifyAdmin").Checked = True
            main.Left = 40
            ' The save must raise no message box; any message would make the returned list
            ' non-empty.
            Assert.Empty(Answering(Sub() MenuItem(main, "mnuFileSaveSettings").PerformClick()))
        End Using
        Using main As frmMain = OpenMain(keep:=True)
            ' Node finds Sales without any Expand here, so the window must load the nested levels
            ' down to a saved OU when it starts.
            Assert.True(Node(main, "example", "Company", "Sales").Checked)
            Assert.False(Node(main, "example", "Company", "Support").Checked)
            Assert.Equal("5", Find(Of TextBox)(main, "txtFirstDays").Text)
            Assert.True(Find(Of RadioButton)(main, "rbSecondHTML").Checked)
            Assert.True(Find(Of CheckBox)(main, "chkNotifyAdmin").Checked)
            Assert.Equal("admin@example.com", Find(Of TextBox)(main, "txtAdminEmail").Text)
            ' The window position is restored along with the rest of the settings.
            Assert.Equal(40, main.Left)
        End Using
    End Sub

    <Fact>
    Public Sub ATickedDomainRootComesBackTickedOnStart()
        Using main As frmMain = OpenMain()
            FillValid(main, False, "example")
            ' Only the domain root itself is ticked, and the save goes through btnSave rather than
            ' the menu.
            Assert.Empty(Answering(Sub() Find(Of Button)(main, "btnSave").PerformClick()))
        End Using
        Using main As frmMain = OpenMain(keep:=True)
            Assert.True(Node(main, "example").Checked)
        End Using
    End Sub

    <Fact>
    Public Sub TemplateButtonEditsTheTextOnOKAndKeepsItOnCancel()
        Using main As frmMain = OpenMain()
            Dim button As Button = Find(Of Button)(main, "btnSecondText")
            ' The button stays disabled until the plain-text option for the second notice is
            ' chosen.
            Assert.False(button.Enabled)
            Find(Of RadioButton)(main, "rbSecondText").Checked = True
            Assert.True(button.Enabled)
            Dim shown As New List(Of String)
            ' Each call opens the template dialog, records the text it shows, types new text and
            ' then presses the named button.
            Dim edit = Sub(text As String, close As String)
                           Answering(Sub() button.PerformClick(),
                                     Sub(dialog)
                                         Dim box As TextBox = Find(Of TextBox)(dialog, "txtText")
                                         shown.Add(box.Text)
                                         box.Text = text
                                         Find(Of Button)(dialog, close).PerformClick()
                                     End Sub)
                       End Sub
            edit("Hello {0}", "btnOK")
            edit("Dropped", "btnCancel")
            edit("", "btnCancel")
            ' OK stores "Hello {0}"; both cancels, including the one with empty text, keep it. So
            ' shown holds the default text, then "Hello {0}" twice.
            Assert.StartsWith("Dear {0},", shown(0))
            Assert.Equal({"Hello {0}", "Hello {0}"}, shown.Skip(1))
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheProductVersionAndCompany()
        Using main As frmMain = OpenMain()
            Dim labels As New List(Of String)
            Answering(Sub() MenuItem(main, "mnuHelpAbout").PerformClick(),
                      Sub(about)
                          ' The labels are read while the dialog is open, before OK closes it.
                          labels.AddRange({"lblProduct", "lblVersion", "lblCompany"}.Select(Function(n) Find(Of Label)(about, n).Text))
                          Find(Of Button)(about, "btnOK").PerformClick()
                      End Sub)
            Assert.Equal({"OU Passwords", "Version 1.0.0.0", "Cybetor's Place"}, labels)
        End Using
    End Sub

    <Fact>
    Public Sub ResetChangesReloadsTheSavedSettingsWithoutMovingTheWindow()
        Using main As frmMain = OpenMain()
            FillValid(main, False, "example", "Company")
            Answering(Sub() Find(Of Button)(main, "btnSave").PerformClick())
            Find(Of TextBox)(main, "txtSubject").Text = "Changed"
            Find(Of RadioButton)(main, "rbExpDisable").Checked = True
            main.Left = 77
            ' Reset must bring back the saved subject and the plain-text expiry option that
            ' FillValid set, and leave the window where it was moved.
            MenuItem(main, "mnuFileResetChanges").PerformClick()
            Assert.Equal("Password Expiration Notification", Find(Of TextBox)(main, "txtSubject").Text)
            Assert.True(Find(Of RadioButton)(main, "rbExpText").Checked)
            Assert.Equal(77, main.Left)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowSavesItsPositionOnly()
        Using main As frmMain = OpenMain()
            main.Left = 55
            main.Top = 66
            main.Close()
        End Using
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath)
        ' Only the position may be written; OpenMain cleared the key and nothing was saved, so OUs
        ' must be absent.
        Assert.Equal({55, 66, Nothing}, {key.GetValue("Geometry.Left"), key.GetValue("Geometry.Top"), key.GetValue("OUs")})
    End Sub

End Class

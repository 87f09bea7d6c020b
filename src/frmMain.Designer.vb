<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel
        Me.AD_ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnRun = New System.Windows.Forms.Button
        Me.btnSchedule = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.btnExpText = New System.Windows.Forms.Button
        Me.rbExpHTML = New System.Windows.Forms.RadioButton
        Me.rbExpText = New System.Windows.Forms.RadioButton
        Me.rbExpDisable = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.txtSecondDays = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnSecondText = New System.Windows.Forms.Button
        Me.rbSecondHTML = New System.Windows.Forms.RadioButton
        Me.rbSecondText = New System.Windows.Forms.RadioButton
        Me.rbSecondDisable = New System.Windows.Forms.RadioButton
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.tvAD = New System.Windows.Forms.TreeView
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtFirstDays = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnFirstText = New System.Windows.Forms.Button
        Me.rbFirstHTML = New System.Windows.Forms.RadioButton
        Me.rbFirstText = New System.Windows.Forms.RadioButton
        Me.rbFirstDisable = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtSMTPPort = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtSMTPServer = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkNotifyAdmin = New System.Windows.Forms.CheckBox
        Me.chkNotifyUser = New System.Windows.Forms.CheckBox
        Me.txtAdminEmail = New System.Windows.Forms.TextBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileResetChanges = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSaveSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileViewScheduler = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSchedule = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolStripPanel.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'BottomToolStripPanel
        '
        Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
        Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'ContentPanel
        '
        Me.ContentPanel.AutoScroll = True
        Me.ContentPanel.Size = New System.Drawing.Size(800, 375)
        '
        'AD_ImageList
        '
        Me.AD_ImageList.ImageStream = CType(resources.GetObject("AD_ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AD_ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.AD_ImageList.Images.SetKeyName(0, "domain.bmp")
        Me.AD_ImageList.Images.SetKeyName(1, "ou.bmp")
        Me.AD_ImageList.Images.SetKeyName(2, "container.bmp")
        Me.AD_ImageList.Images.SetKeyName(3, "group.bmp")
        Me.AD_ImageList.Images.SetKeyName(4, "open.bmp")
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(698, 340)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(75, 23)
        Me.btnRun.TabIndex = 8
        Me.btnRun.Text = "&Run Now"
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'btnSchedule
        '
        Me.btnSchedule.Location = New System.Drawing.Point(616, 341)
        Me.btnSchedule.Name = "btnSchedule"
        Me.btnSchedule.Size = New System.Drawing.Size(75, 23)
        Me.btnSchedule.TabIndex = 7
        Me.btnSchedule.Text = "Sch&edule"
        Me.btnSchedule.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(534, 341)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "Sa&ve"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnExpText)
        Me.GroupBox6.Controls.Add(Me.rbExpHTML)
        Me.GroupBox6.Controls.Add(Me.rbExpText)
        Me.GroupBox6.Controls.Add(Me.rbExpDisable)
        Me.GroupBox6.Location = New System.Drawing.Point(320, 279)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(185, 86)
        Me.GroupBox6.TabIndex = 3
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "&Expired Notification"
        '
        'btnExpText
        '
        Me.btnExpText.Location = New System.Drawing.Point(130, 61)
        Me.btnExpText.Name = "btnExpText"
        Me.btnExpText.Size = New System.Drawing.Size(30, 21)
        Me.btnExpText.TabIndex = 4
        Me.btnExpText.Text = "..."
        Me.btnExpText.UseVisualStyleBackColor = True
        '
        'rbExpHTML
        '
        Me.rbExpHTML.AutoSize = True
        Me.rbExpHTML.Location = New System.Drawing.Point(10, 61)
        Me.rbExpHTML.Name = "rbExpHTML"
        Me.rbExpHTML.Size = New System.Drawing.Size(83, 17)
        Me.rbExpHTML.TabIndex = 3
        Me.rbExpHTML.TabStop = True
        Me.rbExpHTML.Text = "HTML Email"
        Me.rbExpHTML.UseVisualStyleBackColor = True
        '
        'rbExpText
        '
        Me.rbExpText.AutoSize = True
        Me.rbExpText.Location = New System.Drawing.Point(10, 38)
        Me.rbExpText.Name = "rbExpText"
        Me.rbExpText.Size = New System.Drawing.Size(100, 17)
        Me.rbExpText.TabIndex = 1
        Me.rbExpText.TabStop = True
        Me.rbExpText.Text = "Plain Text Email"
        Me.rbExpText.UseVisualStyleBackColor = True
        '
        'rbExpDisable
        '
        Me.rbExpDisable.AutoSize = True
        Me.rbExpDisable.Location = New System.Drawing.Point(10, 17)
        Me.rbExpDisable.Name = "rbExpDisable"
        Me.rbExpDisable.Size = New System.Drawing.Size(116, 17)
        Me.rbExpDisable.TabIndex = 0
        Me.rbExpDisable.TabStop = True
        Me.rbExpDisable.Text = "Disable Notification"
        Me.rbExpDisable.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtSecondDays)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.btnSecondText)
        Me.GroupBox4.Controls.Add(Me.rbSecondHTML)
        Me.GroupBox4.Controls.Add(Me.rbSecondText)
        Me.GroupBox4.Controls.Add(Me.rbSecondDisable)
        Me.GroupBox4.Location = New System.Drawing.Point(320, 155)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(185, 114)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "&Second Notification"
        '
        'txtSecondDays
        '
        Me.txtSecondDays.Location = New System.Drawing.Point(130, 13)
        Me.txtSecondDays.Name = "txtSecondDays"
        Me.txtSecondDays.Size = New System.Drawing.Size(40, 20)
        Me.txtSecondDays.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(117, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Days Before Expiration:"
        '
        'btnSecondText
        '
        Me.btnSecondText.Location = New System.Drawing.Point(130, 78)
        Me.btnSecondText.Name = "btnSecondText"
        Me.btnSecondText.Size = New System.Drawing.Size(30, 21)
        Me.btnSecondText.TabIndex = 6
        Me.btnSecondText.Text = "..."
        Me.btnSecondText.UseVisualStyleBackColor = True
        '
        'rbSecondHTML
        '
        Me.rbSecondHTML.AutoSize = True
        Me.rbSecondHTML.Location = New System.Drawing.Point(10, 82)
        Me.rbSecondHTML.Name = "rbSecondHTML"
        Me.rbSecondHTML.Size = New System.Drawing.Size(83, 17)
        Me.rbSecondHTML.TabIndex = 5
        Me.rbSecondHTML.TabStop = True
        Me.rbSecondHTML.Text = "HTML Email"
        Me.rbSecondHTML.UseVisualStyleBackColor = True
        '
        'rbSecondText
        '
        Me.rbSecondText.AutoSize = True
        Me.rbSecondText.Location = New System.Drawing.Point(10, 59)
        Me.rbSecondText.Name = "rbSecondText"
        Me.rbSecondText.Size = New System.Drawing.Size(100, 17)
        Me.rbSecondText.TabIndex = 3
        Me.rbSecondText.TabStop = True
        Me.rbSecondText.Text = "Plain Text Email"
        Me.rbSecondText.UseVisualStyleBackColor = True
        '
        'rbSecondDisable
        '
        Me.rbSecondDisable.AutoSize = True
        Me.rbSecondDisable.Location = New System.Drawing.Point(10, 38)
        Me.rbSecondDisable.Name = "rbSecondDisable"
        Me.rbSecondDisable.Size = New System.Drawing.Size(116, 17)
        Me.rbSecondDisable.TabIndex = 2
        Me.rbSecondDisable.TabStop = True
        Me.rbSecondDisable.Text = "Disable Notification"
        Me.rbSecondDisable.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tvAD)
        Me.GroupBox5.Location = New System.Drawing.Point(11, 32)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(284, 333)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Select &OU's to Process"
        '
        'tvAD
        '
        Me.tvAD.CheckBoxes = True
        Me.tvAD.ImageIndex = 0
        Me.tvAD.ImageList = Me.AD_ImageList
        Me.tvAD.Location = New System.Drawing.Point(15, 19)
        Me.tvAD.Name = "tvAD"
        Me.tvAD.SelectedImageIndex = 0
        Me.tvAD.Size = New System.Drawing.Size(255, 306)
        Me.tvAD.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtFirstDays)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.btnFirstText)
        Me.GroupBox3.Controls.Add(Me.rbFirstHTML)
        Me.GroupBox3.Controls.Add(Me.rbFirstText)
        Me.GroupBox3.Controls.Add(Me.rbFirstDisable)
        Me.GroupBox3.Location = New System.Drawing.Point(320, 32)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(185, 115)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "First &Notification"
        '
        'txtFirstDays
        '
        Me.txtFirstDays.Location = New System.Drawing.Point(130, 17)
        Me.txtFirstDays.Name = "txtFirstDays"
        Me.txtFirstDays.Size = New System.Drawing.Size(40, 20)
        Me.txtFirstDays.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(117, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Days Before Expiration:"
        '
        'btnFirstText
        '
        Me.btnFirstText.Location = New System.Drawing.Point(130, 76)
        Me.btnFirstText.Name = "btnFirstText"
        Me.btnFirstText.Size = New System.Drawing.Size(30, 23)
        Me.btnFirstText.TabIndex = 5
        Me.btnFirstText.Text = "..."
        Me.btnFirstText.UseVisualStyleBackColor = True
        '
        'rbFirstHTML
        '
        Me.rbFirstHTML.AutoSize = True
        Me.rbFirstHTML.Location = New System.Drawing.Point(10, 82)
        Me.rbFirstHTML.Name = "rbFirstHTML"
        Me.rbFirstHTML.Size = New System.Drawing.Size(83, 17)
        Me.rbFirstHTML.TabIndex = 5
        Me.rbFirstHTML.TabStop = True
        Me.rbFirstHTML.Text = "HTML Email"
        Me.rbFirstHTML.UseVisualStyleBackColor = True
        '
        'rbFirstText
        '
        Me.rbFirstText.AutoSize = True
        Me.rbFirstText.Location = New System.Drawing.Point(10, 59)
        Me.rbFirstText.Name = "rbFirstText"
        Me.rbFirstText.Size = New System.Drawing.Size(100, 17)
        Me.rbFirstText.TabIndex = 3
        Me.rbFirstText.TabStop = True
        Me.rbFirstText.Text = "Plain Text Email"
        Me.rbFirstText.UseVisualStyleBackColor = True
        '
        'rbFirstDisable
        '
        Me.rbFirstDisable.AutoSize = True
        Me.rbFirstDisable.Location = New System.Drawing.Point(10, 38)
        Me.rbFirstDisable.Name = "rbFirstDisable"
        Me.rbFirstDisable.Size = New System.Drawing.Size(116, 17)
        Me.rbFirstDisable.TabIndex = 2
        Me.rbFirstDisable.TabStop = True
        Me.rbFirstDisable.Text = "Disable Notification"
        Me.rbFirstDisable.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtSMTPPort)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtSMTPServer)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(534, 32)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(239, 115)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "E&mail Settings"
        '
        'txtSMTPPort
        '
        Me.txtSMTPPort.Location = New System.Drawing.Point(16, 77)
        Me.txtSMTPPort.Name = "txtSMTPPort"
        Me.txtSMTPPort.Size = New System.Drawing.Size(59, 20)
        Me.txtSMTPPort.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "SMTP Port:"
        '
        'txtSMTPServer
        '
        Me.txtSMTPServer.Location = New System.Drawing.Point(16, 34)
        Me.txtSMTPServer.Name = "txtSMTPServer"
        Me.txtSMTPServer.Size = New System.Drawing.Size(211, 20)
        Me.txtSMTPServer.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "SMTP Server:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtSubject)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.chkNotifyAdmin)
        Me.GroupBox1.Controls.Add(Me.chkNotifyUser)
        Me.GroupBox1.Controls.Add(Me.txtAdminEmail)
        Me.GroupBox1.Location = New System.Drawing.Point(534, 155)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(239, 158)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Notifi&cation Settings"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Email Subject:"
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(16, 124)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(211, 20)
        Me.txtSubject.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(139, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Administrator Email Address:"
        '
        'chkNotifyAdmin
        '
        Me.chkNotifyAdmin.AutoSize = True
        Me.chkNotifyAdmin.Location = New System.Drawing.Point(16, 43)
        Me.chkNotifyAdmin.Name = "chkNotifyAdmin"
        Me.chkNotifyAdmin.Size = New System.Drawing.Size(117, 17)
        Me.chkNotifyAdmin.TabIndex = 1
        Me.chkNotifyAdmin.Text = "Notify Administrator"
        Me.chkNotifyAdmin.UseVisualStyleBackColor = True
        '
        'chkNotifyUser
        '
        Me.chkNotifyUser.AutoSize = True
        Me.chkNotifyUser.Location = New System.Drawing.Point(16, 19)
        Me.chkNotifyUser.Name = "chkNotifyUser"
        Me.chkNotifyUser.Size = New System.Drawing.Size(79, 17)
        Me.chkNotifyUser.TabIndex = 0
        Me.chkNotifyUser.Text = "Notify User"
        Me.chkNotifyUser.UseVisualStyleBackColor = True
        '
        'txtAdminEmail
        '
        Me.txtAdminEmail.Location = New System.Drawing.Point(16, 83)
        Me.txtAdminEmail.Name = "txtAdminEmail"
        Me.txtAdminEmail.Size = New System.Drawing.Size(211, 20)
        Me.txtAdminEmail.TabIndex = 3
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(786, 24)
        Me.MenuStrip1.Stretch = False
        Me.MenuStrip1.TabIndex = 9
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileResetChanges, Me.mnuFileSaveSettings, Me.toolStripSeparator, Me.mnuFileSchedule, Me.mnuFileViewScheduler, Me.toolStripSeparator2, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileResetChanges
        '
        Me.mnuFileResetChanges.Name = "mnuFileResetChanges"
        Me.mnuFileResetChanges.ShortcutKeyDisplayString = ""
        Me.mnuFileResetChanges.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuFileResetChanges.Size = New System.Drawing.Size(197, 22)
        Me.mnuFileResetChanges.Text = "&Reset Changes"
        '
        'mnuFileSaveSettings
        '
        Me.mnuFileSaveSettings.Name = "mnuFileSaveSettings"
        Me.mnuFileSaveSettings.ShortcutKeyDisplayString = ""
        Me.mnuFileSaveSettings.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSaveSettings.Size = New System.Drawing.Size(197, 22)
        Me.mnuFileSaveSettings.Text = "&Save Settings"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(194, 6)
        '
        'mnuFileViewScheduler
        '
        Me.mnuFileViewScheduler.Name = "mnuFileViewScheduler"
        Me.mnuFileViewScheduler.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.mnuFileViewScheduler.Size = New System.Drawing.Size(197, 22)
        Me.mnuFileViewScheduler.Text = "&View Scheduler..."
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(194, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(197, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(112, 22)
        Me.mnuHelpAbout.Text = "&About..."
        '
        'mnuFileSchedule
        '
        Me.mnuFileSchedule.Name = "mnuFileSchedule"
        Me.mnuFileSchedule.Size = New System.Drawing.Size(197, 22)
        Me.mnuFileSchedule.Text = "Sc&hedule..."
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(786, 375)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.btnSchedule)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OU Password Expiry Checker"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ContentPanel As System.Windows.Forms.ToolStripContentPanel
    Friend WithEvents AD_ImageList As System.Windows.Forms.ImageList
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents btnSchedule As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents btnExpText As System.Windows.Forms.Button
    Friend WithEvents rbExpHTML As System.Windows.Forms.RadioButton
    Friend WithEvents rbExpText As System.Windows.Forms.RadioButton
    Friend WithEvents rbExpDisable As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSecondDays As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnSecondText As System.Windows.Forms.Button
    Friend WithEvents rbSecondHTML As System.Windows.Forms.RadioButton
    Friend WithEvents rbSecondText As System.Windows.Forms.RadioButton
    Friend WithEvents rbSecondDisable As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents tvAD As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtFirstDays As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnFirstText As System.Windows.Forms.Button
    Friend WithEvents rbFirstHTML As System.Windows.Forms.RadioButton
    Friend WithEvents rbFirstText As System.Windows.Forms.RadioButton
    Friend WithEvents rbFirstDisable As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSMTPPort As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSMTPServer As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkNotifyAdmin As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotifyUser As System.Windows.Forms.CheckBox
    Friend WithEvents txtAdminEmail As System.Windows.Forms.TextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileResetChanges As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileViewScheduler As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents mnuFileSchedule As System.Windows.Forms.ToolStripMenuItem
End Class

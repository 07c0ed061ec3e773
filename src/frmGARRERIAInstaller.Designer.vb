<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGARRERIAInstaller
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGARRERIAInstaller))
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cmbApplications = New System.Windows.Forms.ComboBox()
        Me.cmdRunApplication = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.UserTipsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TipsForTheIxveVikToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GARRERIAHomePageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModeratorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadConfigurationInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UseIEProxyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DisableAutomaticBrowsingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TestDownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestDownloadWithProxyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestDownloadWithUserProxyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReloadFileNamesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RequestStudentPasswordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupportRequestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectionLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdModerator = New System.Windows.Forms.RadioButton()
        Me.rdStudent = New System.Windows.Forms.RadioButton()
        Me.chkDownLoadAgain = New System.Windows.Forms.CheckBox()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton3 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolBtnStop = New System.Windows.Forms.ToolStripButton()
        Me.toolBtnRefresh = New System.Windows.Forms.ToolStripButton()
        Me.toolBtnRightArrow = New System.Windows.Forms.ToolStripButton()
        Me.toolBtnLeftArrow = New System.Windows.Forms.ToolStripButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.BackColor = System.Drawing.Color.Gray
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.White
        Me.lblStatus.Location = New System.Drawing.Point(8, 313)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(397, 43)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbApplications
        '
        Me.cmbApplications.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbApplications.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbApplications.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbApplications.FormattingEnabled = True
        Me.cmbApplications.Location = New System.Drawing.Point(12, 103)
        Me.cmbApplications.Name = "cmbApplications"
        Me.cmbApplications.Size = New System.Drawing.Size(359, 26)
        Me.cmbApplications.TabIndex = 4
        '
        'cmdRunApplication
        '
        Me.cmdRunApplication.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.cmdRunApplication.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdRunApplication.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRunApplication.ForeColor = System.Drawing.Color.White
        Me.cmdRunApplication.Location = New System.Drawing.Point(199, 148)
        Me.cmdRunApplication.Name = "cmdRunApplication"
        Me.cmdRunApplication.Size = New System.Drawing.Size(178, 61)
        Me.cmdRunApplication.TabIndex = 10
        Me.cmdRunApplication.Text = "Run Selected Application"
        Me.ToolTip1.SetToolTip(Me.cmdRunApplication, "Select an application and click this button.  It will automatically check for upda" & _
        "tes before running.")
        Me.cmdRunApplication.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(190, 285)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(169, 23)
        Me.ProgressBar1.TabIndex = 11
        '
        'lblFileName
        '
        Me.lblFileName.BackColor = System.Drawing.Color.Gray
        Me.lblFileName.ForeColor = System.Drawing.Color.White
        Me.lblFileName.Location = New System.Drawing.Point(8, 285)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(177, 23)
        Me.lblFileName.TabIndex = 12
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserTipsToolStripMenuItem, Me.ModeratorsToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1033, 24)
        Me.MenuStrip1.TabIndex = 16
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'UserTipsToolStripMenuItem
        '
        Me.UserTipsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TipsForTheIxveVikToolStripMenuItem, Me.GARRERIAHomePageToolStripMenuItem})
        Me.UserTipsToolStripMenuItem.Image = CType(resources.GetObject("UserTipsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.UserTipsToolStripMenuItem.Name = "UserTipsToolStripMenuItem"
        Me.UserTipsToolStripMenuItem.Size = New System.Drawing.Size(82, 20)
        Me.UserTipsToolStripMenuItem.Text = "&User Tips"
        '
        'TipsForTheIxveVikToolStripMenuItem
        '
        Me.TipsForTheIxveVikToolStripMenuItem.Name = "TipsForTheIxveVikToolStripMenuItem"
        Me.TipsForTheIxveVikToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.TipsForTheIxveVikToolStripMenuItem.Text = "&Tips for the GARRERIA System Manager"
        '
        'GARRERIAHomePageToolStripMenuItem
        '
        Me.GARRERIAHomePageToolStripMenuItem.Name = "GARRERIAHomePageToolStripMenuItem"
        Me.GARRERIAHomePageToolStripMenuItem.Size = New System.Drawing.Size(245, 22)
        Me.GARRERIAHomePageToolStripMenuItem.Text = "&System Manager Home Page"
        '
        'ModeratorsToolStripMenuItem
        '
        Me.ModeratorsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DownloadConfigurationInformationToolStripMenuItem})
        Me.ModeratorsToolStripMenuItem.Name = "ModeratorsToolStripMenuItem"
        Me.ModeratorsToolStripMenuItem.Size = New System.Drawing.Size(80, 20)
        Me.ModeratorsToolStripMenuItem.Text = "&Moderators"
        '
        'DownloadConfigurationInformationToolStripMenuItem
        '
        Me.DownloadConfigurationInformationToolStripMenuItem.Name = "DownloadConfigurationInformationToolStripMenuItem"
        Me.DownloadConfigurationInformationToolStripMenuItem.Size = New System.Drawing.Size(330, 22)
        Me.DownloadConfigurationInformationToolStripMenuItem.Text = "&Download Moderator Configuration Information"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.CheckOnClick = True
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UseIEProxyToolStripMenuItem, Me.ToolStripSeparator1, Me.DisableAutomaticBrowsingToolStripMenuItem, Me.ToolStripSeparator2, Me.TestDownloadToolStripMenuItem, Me.TestDownloadWithProxyToolStripMenuItem, Me.TestDownloadWithUserProxyToolStripMenuItem, Me.ToolStripSeparator5, Me.ReloadFileNamesToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'UseIEProxyToolStripMenuItem
        '
        Me.UseIEProxyToolStripMenuItem.Name = "UseIEProxyToolStripMenuItem"
        Me.UseIEProxyToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.UseIEProxyToolStripMenuItem.Text = "Use IE Proxy"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(243, 6)
        '
        'DisableAutomaticBrowsingToolStripMenuItem
        '
        Me.DisableAutomaticBrowsingToolStripMenuItem.CheckOnClick = True
        Me.DisableAutomaticBrowsingToolStripMenuItem.Name = "DisableAutomaticBrowsingToolStripMenuItem"
        Me.DisableAutomaticBrowsingToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.DisableAutomaticBrowsingToolStripMenuItem.Text = "&Disable Automatic Browser Links"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(243, 6)
        '
        'TestDownloadToolStripMenuItem
        '
        Me.TestDownloadToolStripMenuItem.Name = "TestDownloadToolStripMenuItem"
        Me.TestDownloadToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.TestDownloadToolStripMenuItem.Text = "Test Download without proxy"
        '
        'TestDownloadWithProxyToolStripMenuItem
        '
        Me.TestDownloadWithProxyToolStripMenuItem.Name = "TestDownloadWithProxyToolStripMenuItem"
        Me.TestDownloadWithProxyToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.TestDownloadWithProxyToolStripMenuItem.Text = "Test Download with IE proxy"
        '
        'TestDownloadWithUserProxyToolStripMenuItem
        '
        Me.TestDownloadWithUserProxyToolStripMenuItem.Name = "TestDownloadWithUserProxyToolStripMenuItem"
        Me.TestDownloadWithUserProxyToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.TestDownloadWithUserProxyToolStripMenuItem.Text = "Test download with user proxy"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(243, 6)
        '
        'ReloadFileNamesToolStripMenuItem
        '
        Me.ReloadFileNamesToolStripMenuItem.Name = "ReloadFileNamesToolStripMenuItem"
        Me.ReloadFileNamesToolStripMenuItem.Size = New System.Drawing.Size(246, 22)
        Me.ReloadFileNamesToolStripMenuItem.Text = "Reload Applications"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RequestStudentPasswordToolStripMenuItem, Me.SupportRequestToolStripMenuItem, Me.ConnectionLogToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'RequestStudentPasswordToolStripMenuItem
        '
        Me.RequestStudentPasswordToolStripMenuItem.Name = "RequestStudentPasswordToolStripMenuItem"
        Me.RequestStudentPasswordToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.RequestStudentPasswordToolStripMenuItem.Text = "Request Student (Authentication) Code"
        '
        'SupportRequestToolStripMenuItem
        '
        Me.SupportRequestToolStripMenuItem.Name = "SupportRequestToolStripMenuItem"
        Me.SupportRequestToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.SupportRequestToolStripMenuItem.Text = "&Support Request"
        '
        'ConnectionLogToolStripMenuItem
        '
        Me.ConnectionLogToolStripMenuItem.Name = "ConnectionLogToolStripMenuItem"
        Me.ConnectionLogToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.ConnectionLogToolStripMenuItem.Text = "Connection Log"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(3, 28)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(608, 527)
        Me.WebBrowser1.TabIndex = 17
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.rdModerator)
        Me.Panel1.Controls.Add(Me.rdStudent)
        Me.Panel1.Controls.Add(Me.chkDownLoadAgain)
        Me.Panel1.Controls.Add(Me.cmbApplications)
        Me.Panel1.Controls.Add(Me.cmdRunApplication)
        Me.Panel1.Location = New System.Drawing.Point(8, 54)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(397, 228)
        Me.Panel1.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(15, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(346, 40)
        Me.Label1.TabIndex = 15
        Me.Label1.Tag = "Student Applications"
        Me.Label1.Text = "Student Applications.  Select the application and click ""Run Selected Application" & _
    """"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rdModerator
        '
        Me.rdModerator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdModerator.AutoSize = True
        Me.rdModerator.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdModerator.ForeColor = System.Drawing.Color.White
        Me.rdModerator.Location = New System.Drawing.Point(193, 7)
        Me.rdModerator.Name = "rdModerator"
        Me.rdModerator.Size = New System.Drawing.Size(178, 22)
        Me.rdModerator.TabIndex = 14
        Me.rdModerator.TabStop = True
        Me.rdModerator.Text = "Moderator Applications"
        Me.ToolTip1.SetToolTip(Me.rdModerator, "Some applications are restricted.  You will be promted for a moderator password i" & _
        "f you select this.")
        Me.rdModerator.UseVisualStyleBackColor = True
        '
        'rdStudent
        '
        Me.rdStudent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rdStudent.AutoSize = True
        Me.rdStudent.Checked = True
        Me.rdStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdStudent.ForeColor = System.Drawing.Color.White
        Me.rdStudent.Location = New System.Drawing.Point(14, 7)
        Me.rdStudent.Name = "rdStudent"
        Me.rdStudent.Size = New System.Drawing.Size(159, 22)
        Me.rdStudent.TabIndex = 13
        Me.rdStudent.TabStop = True
        Me.rdStudent.Text = "Student Applications"
        Me.ToolTip1.SetToolTip(Me.rdStudent, "This is the default mode.  Some student applications require a student authentica" & _
        "tion code.")
        Me.rdStudent.UseVisualStyleBackColor = True
        '
        'chkDownLoadAgain
        '
        Me.chkDownLoadAgain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDownLoadAgain.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDownLoadAgain.ForeColor = System.Drawing.Color.White
        Me.chkDownLoadAgain.Location = New System.Drawing.Point(14, 149)
        Me.chkDownLoadAgain.Name = "chkDownLoadAgain"
        Me.chkDownLoadAgain.Size = New System.Drawing.Size(174, 61)
        Me.chkDownLoadAgain.TabIndex = 12
        Me.chkDownLoadAgain.Text = "Download again before running"
        Me.ToolTip1.SetToolTip(Me.chkDownLoadAgain, "Checking this will ensure that all the application files are downloaded, whether " & _
        "they need to be updated or not.")
        Me.chkDownLoadAgain.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(364, 285)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(41, 23)
        Me.btnStop.TabIndex = 19
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(34, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(353, 51)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "GARRERIA System Manager"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ForeColor = System.Drawing.Color.White
        Me.lblDescription.Location = New System.Drawing.Point(8, 361)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(397, 189)
        Me.lblDescription.TabIndex = 9
        Me.lblDescription.Text = "Please Wait ..."
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnStop)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ProgressBar1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDescription)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblFileName)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStatus)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStrip1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1033, 562)
        Me.SplitContainer1.SplitterDistance = 411
        Me.SplitContainer1.TabIndex = 21
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton3, Me.toolBtnStop, Me.toolBtnRefresh, Me.toolBtnRightArrow, Me.toolBtnLeftArrow})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(614, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripDropDownButton3
        '
        Me.ToolStripDropDownButton3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripDropDownButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ToolStripSeparator3, Me.ToolStripMenuItem1, Me.ToolStripSeparator4, Me.ToolStripMenuItem2})
        Me.ToolStripDropDownButton3.Image = CType(resources.GetObject("ToolStripDropDownButton3.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton3.Name = "ToolStripDropDownButton3"
        Me.ToolStripDropDownButton3.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton3.Text = "Help"
        Me.ToolStripDropDownButton3.ToolTipText = "GARRERIA Home Pages"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(227, 22)
        Me.ToolStripMenuItem3.Text = "System Manager Home Page"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(224, 6)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(227, 22)
        Me.ToolStripMenuItem1.Text = "GARRERIA Home Page"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(224, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(227, 22)
        Me.ToolStripMenuItem2.Text = "Help"
        '
        'toolBtnStop
        '
        Me.toolBtnStop.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolBtnStop.ForeColor = System.Drawing.Color.White
        Me.toolBtnStop.Image = CType(resources.GetObject("toolBtnStop.Image"), System.Drawing.Image)
        Me.toolBtnStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBtnStop.Name = "toolBtnStop"
        Me.toolBtnStop.Size = New System.Drawing.Size(51, 22)
        Me.toolBtnStop.Text = "Stop"
        '
        'toolBtnRefresh
        '
        Me.toolBtnRefresh.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolBtnRefresh.ForeColor = System.Drawing.Color.White
        Me.toolBtnRefresh.Image = CType(resources.GetObject("toolBtnRefresh.Image"), System.Drawing.Image)
        Me.toolBtnRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBtnRefresh.Name = "toolBtnRefresh"
        Me.toolBtnRefresh.Size = New System.Drawing.Size(66, 22)
        Me.toolBtnRefresh.Text = "Refresh"
        Me.toolBtnRefresh.ToolTipText = "Refresh"
        '
        'toolBtnRightArrow
        '
        Me.toolBtnRightArrow.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolBtnRightArrow.ForeColor = System.Drawing.Color.White
        Me.toolBtnRightArrow.Image = CType(resources.GetObject("toolBtnRightArrow.Image"), System.Drawing.Image)
        Me.toolBtnRightArrow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBtnRightArrow.Name = "toolBtnRightArrow"
        Me.toolBtnRightArrow.Size = New System.Drawing.Size(70, 22)
        Me.toolBtnRightArrow.Text = "Forward"
        '
        'toolBtnLeftArrow
        '
        Me.toolBtnLeftArrow.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolBtnLeftArrow.ForeColor = System.Drawing.Color.White
        Me.toolBtnLeftArrow.Image = CType(resources.GetObject("toolBtnLeftArrow.Image"), System.Drawing.Image)
        Me.toolBtnLeftArrow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolBtnLeftArrow.Name = "toolBtnLeftArrow"
        Me.toolBtnLeftArrow.Size = New System.Drawing.Size(52, 22)
        Me.toolBtnLeftArrow.Text = "Back"
        Me.toolBtnLeftArrow.ToolTipText = "Back"
        '
        'frmGARRERIAInstaller
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1033, 586)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmGARRERIAInstaller"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GARRERIA System Manager"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmbApplications As System.Windows.Forms.ComboBox
    Friend WithEvents cmdRunApplication As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents UserTipsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModeratorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownloadConfigurationInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TipsForTheIxveVikToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GARRERIAHomePageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupportRequestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisableAutomaticBrowsingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents RequestStudentPasswordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkDownLoadAgain As System.Windows.Forms.CheckBox
    Friend WithEvents TestDownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestDownloadWithProxyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestDownloadWithUserProxyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdModerator As System.Windows.Forms.RadioButton
    Friend WithEvents rdStudent As System.Windows.Forms.RadioButton
    Friend WithEvents UseIEProxyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ConnectionLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReloadFileNamesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton3 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolBtnStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolBtnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolBtnRightArrow As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolBtnLeftArrow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class

Option Strict Off
Option Explicit On
Partial Class frmTerminal
	Inherits System.Windows.Forms.Form
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTerminal))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._imgNotConnected_0 = New System.Windows.Forms.PictureBox()
        Me._imgConnected_0 = New System.Windows.Forms.PictureBox()
        Me._imgNotConnected_1 = New System.Windows.Forms.PictureBox()
        Me._imgConnected_1 = New System.Windows.Forms.PictureBox()
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenLog = New AxMSComDlg.AxCommonDialog()
        Me.imlToolbarIcons = New AxMSComctlLib.AxImageList()
        Me.tbrToolbar = New AxMSComctlLib.AxToolbar()
        Me._Frame1_0 = New System.Windows.Forms.Panel()
        Me.Text0 = New System.Windows.Forms.TextBox()
        Me._Frame1_1 = New System.Windows.Forms.Panel()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Frame1 = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.imgConnected = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.imgNotConnected = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuReceiveFile = New System.Windows.Forms.MenuItem()
        Me.mnuDisplayFile = New System.Windows.Forms.MenuItem()
        Me.M3 = New System.Windows.Forms.MenuItem()
        Me.mnuSendText = New System.Windows.Forms.MenuItem()
        Me.mnuEmbossFile = New System.Windows.Forms.MenuItem()
        Me.Bar1 = New System.Windows.Forms.MenuItem()
        Me.mnuChatMode = New System.Windows.Forms.MenuItem()
        Me.mnuUpgradeMB = New System.Windows.Forms.MenuItem()
        Me.Bar2 = New System.Windows.Forms.MenuItem()
        Me.mnuSaveScreen = New System.Windows.Forms.MenuItem()
        Me.mnuClearScreen = New System.Windows.Forms.MenuItem()
        Me.Bar3 = New System.Windows.Forms.MenuItem()
        Me.mnuFileExit = New System.Windows.Forms.MenuItem()
        Me.mnuMountBatten = New System.Windows.Forms.MenuItem()
        Me.mnuMBConnect = New System.Windows.Forms.MenuItem()
        Me.mnuMBDisconnect = New System.Windows.Forms.MenuItem()
        Me.mnuMimicConnect = New System.Windows.Forms.MenuItem()
        Me.mnuMimicDisconnect = New System.Windows.Forms.MenuItem()
        Me.mnuMBMemory = New System.Windows.Forms.MenuItem()
        Me.Bar4 = New System.Windows.Forms.MenuItem()
        Me.mnuPortSettings = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem()
        Me.mnuHelpTopics = New System.Windows.Forms.MenuItem()
        Me.txtTerm = New System.Windows.Forms.RichTextBox()
        Me.sbrStatus = New System.Windows.Forms.StatusBar()
        Me.Status = New System.Windows.Forms.StatusBarPanel()
        Me.Settings = New System.Windows.Forms.StatusBarPanel()
        Me.ConnectTime = New System.Windows.Forms.StatusBarPanel()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.AxMSCom = New AxMSCommLib.AxMSComm()
        CType(Me._imgNotConnected_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgConnected_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgNotConnected_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgConnected_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OpenLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imlToolbarIcons, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbrToolbar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbrToolbar.SuspendLayout()
        Me._Frame1_0.SuspendLayout()
        Me._Frame1_1.SuspendLayout()
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgConnected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgNotConnected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Status, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Settings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConnectTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxMSCom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_imgNotConnected_0
        '
        Me._imgNotConnected_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgNotConnected_0.Image = CType(resources.GetObject("_imgNotConnected_0.Image"), System.Drawing.Image)
        Me.imgNotConnected.SetIndex(Me._imgNotConnected_0, CType(0, Short))
        Me._imgNotConnected_0.Location = New System.Drawing.Point(0, 0)
        Me._imgNotConnected_0.Name = "_imgNotConnected_0"
        Me._imgNotConnected_0.Size = New System.Drawing.Size(20, 20)
        Me._imgNotConnected_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._imgNotConnected_0.TabIndex = 0
        Me._imgNotConnected_0.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgNotConnected_0, "Toggles Port")
        '
        '_imgConnected_0
        '
        Me._imgConnected_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgConnected_0.Image = CType(resources.GetObject("_imgConnected_0.Image"), System.Drawing.Image)
        Me.imgConnected.SetIndex(Me._imgConnected_0, CType(0, Short))
        Me._imgConnected_0.Location = New System.Drawing.Point(0, 0)
        Me._imgConnected_0.Name = "_imgConnected_0"
        Me._imgConnected_0.Size = New System.Drawing.Size(20, 20)
        Me._imgConnected_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._imgConnected_0.TabIndex = 1
        Me._imgConnected_0.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgConnected_0, "Toggles Port")
        '
        '_imgNotConnected_1
        '
        Me._imgNotConnected_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgNotConnected_1.Image = CType(resources.GetObject("_imgNotConnected_1.Image"), System.Drawing.Image)
        Me.imgNotConnected.SetIndex(Me._imgNotConnected_1, CType(1, Short))
        Me._imgNotConnected_1.Location = New System.Drawing.Point(0, 0)
        Me._imgNotConnected_1.Name = "_imgNotConnected_1"
        Me._imgNotConnected_1.Size = New System.Drawing.Size(20, 20)
        Me._imgNotConnected_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._imgNotConnected_1.TabIndex = 0
        Me._imgNotConnected_1.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgNotConnected_1, "Toggles Mimic")
        '
        '_imgConnected_1
        '
        Me._imgConnected_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgConnected_1.Image = CType(resources.GetObject("_imgConnected_1.Image"), System.Drawing.Image)
        Me.imgConnected.SetIndex(Me._imgConnected_1, CType(1, Short))
        Me._imgConnected_1.Location = New System.Drawing.Point(0, 0)
        Me._imgConnected_1.Name = "_imgConnected_1"
        Me._imgConnected_1.Size = New System.Drawing.Size(20, 20)
        Me._imgConnected_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._imgConnected_1.TabIndex = 1
        Me._imgConnected_1.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgConnected_1, "Toggles Mimic")
        '
        'Timer4
        '
        Me.Timer4.Interval = 5000
        '
        'Timer3
        '
        Me.Timer3.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Interval = 50
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'OpenLog
        '
        Me.OpenLog.Enabled = True
        Me.OpenLog.Location = New System.Drawing.Point(8, 105)
        Me.OpenLog.Name = "OpenLog"
        Me.OpenLog.OcxState = CType(resources.GetObject("OpenLog.OcxState"), System.Windows.Forms.AxHost.State)
        Me.OpenLog.Size = New System.Drawing.Size(40, 40)
        Me.OpenLog.TabIndex = 8
        '
        'imlToolbarIcons
        '
        Me.imlToolbarIcons.Enabled = True
        Me.imlToolbarIcons.Location = New System.Drawing.Point(10, 171)
        Me.imlToolbarIcons.Name = "imlToolbarIcons"
        Me.imlToolbarIcons.OcxState = CType(resources.GetObject("imlToolbarIcons.OcxState"), System.Windows.Forms.AxHost.State)
        Me.imlToolbarIcons.Size = New System.Drawing.Size(47, 47)
        Me.imlToolbarIcons.TabIndex = 9
        '
        'tbrToolbar
        '
        Me.tbrToolbar.Controls.Add(Me._Frame1_0)
        Me.tbrToolbar.Controls.Add(Me.Text0)
        Me.tbrToolbar.Controls.Add(Me._Frame1_1)
        Me.tbrToolbar.Controls.Add(Me.Text1)
        Me.tbrToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbrToolbar.Location = New System.Drawing.Point(0, 0)
        Me.tbrToolbar.Name = "tbrToolbar"
        Me.tbrToolbar.OcxState = CType(resources.GetObject("tbrToolbar.OcxState"), System.Windows.Forms.AxHost.State)
        Me.tbrToolbar.Size = New System.Drawing.Size(692, 24)
        Me.tbrToolbar.TabIndex = 1
        Me.tbrToolbar.Buttons.Add("OpenLogFile", "Recv").Enabled = False
        Me.tbrToolbar.Buttons.Add("DisplayFile", "Disp").Enabled = False
        Me.tbrToolbar.Buttons.Add("TransmitTextFile", "Send").Enabled = False
        Me.tbrToolbar.Buttons.Add("SaveFile", "Save").Enabled = False
        Me.tbrToolbar.Buttons.Add("sepBar3", "")
        Me.tbrToolbar.Buttons.Add("EmbossFile", "Emb").Enabled = False
        Me.tbrToolbar.Buttons.Add("Directory", "Dir").Enabled = False
        Me.tbrToolbar.Buttons.Add("sepBar4", "")
        Me.tbrToolbar.Buttons.Add("UpgradeMBSoftware", "Upgr").Enabled = False
        '
        '_Frame1_0
        '
        Me._Frame1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_0.Controls.Add(Me._imgNotConnected_0)
        Me._Frame1_0.Controls.Add(Me._imgConnected_0)
        Me._Frame1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Frame1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.SetIndex(Me._Frame1_0, CType(0, Short))
        Me._Frame1_0.Location = New System.Drawing.Point(600, 1)
        Me._Frame1_0.Name = "_Frame1_0"
        Me._Frame1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_0.Size = New System.Drawing.Size(25, 22)
        Me._Frame1_0.TabIndex = 5
        Me._Frame1_0.Text = "Frame1"
        '
        'Text0
        '
        Me.Text0.AcceptsReturn = True
        Me.Text0.BackColor = System.Drawing.SystemColors.Control
        Me.Text0.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text0.Enabled = False
        Me.Text0.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text0.Location = New System.Drawing.Point(420, 5)
        Me.Text0.MaxLength = 0
        Me.Text0.Name = "Text0"
        Me.Text0.ReadOnly = True
        Me.Text0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text0.Size = New System.Drawing.Size(176, 15)
        Me.Text0.TabIndex = 4
        Me.Text0.Text = "MB Disconnected"
        Me.Text0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_Frame1_1
        '
        Me._Frame1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_1.Controls.Add(Me._imgNotConnected_1)
        Me._Frame1_1.Controls.Add(Me._imgConnected_1)
        Me._Frame1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Frame1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.SetIndex(Me._Frame1_1, CType(1, Short))
        Me._Frame1_1.Location = New System.Drawing.Point(392, 1)
        Me._Frame1_1.Name = "_Frame1_1"
        Me._Frame1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_1.Size = New System.Drawing.Size(24, 22)
        Me._Frame1_1.TabIndex = 3
        Me._Frame1_1.Text = "Frame1"
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Control
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Enabled = False
        Me.Text1.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(195, 5)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(196, 15)
        Me.Text1.TabIndex = 2
        Me.Text1.Text = "Mimic Disconnected"
        Me.Text1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuMountBatten, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuReceiveFile, Me.mnuDisplayFile, Me.M3, Me.mnuSendText, Me.mnuEmbossFile, Me.Bar1, Me.mnuChatMode, Me.mnuUpgradeMB, Me.Bar2, Me.mnuSaveScreen, Me.mnuClearScreen, Me.Bar3, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuReceiveFile
        '
        Me.mnuReceiveFile.Enabled = False
        Me.mnuReceiveFile.Index = 0
        Me.mnuReceiveFile.Text = "&Receive and Save File from MB..."
        '
        'mnuDisplayFile
        '
        Me.mnuDisplayFile.Enabled = False
        Me.mnuDisplayFile.Index = 1
        Me.mnuDisplayFile.Text = "&Display File from MB..."
        '
        'M3
        '
        Me.M3.Index = 2
        Me.M3.Text = "-"
        '
        'mnuSendText
        '
        Me.mnuSendText.Enabled = False
        Me.mnuSendText.Index = 3
        Me.mnuSendText.Text = "&Send Text File to MB..."
        '
        'mnuEmbossFile
        '
        Me.mnuEmbossFile.Enabled = False
        Me.mnuEmbossFile.Index = 4
        Me.mnuEmbossFile.Text = "&Emboss File on MB..."
        '
        'Bar1
        '
        Me.Bar1.Index = 5
        Me.Bar1.Text = "-"
        '
        'mnuChatMode
        '
        Me.mnuChatMode.Enabled = False
        Me.mnuChatMode.Index = 6
        Me.mnuChatMode.Text = "Chat &Mode"
        '
        'mnuUpgradeMB
        '
        Me.mnuUpgradeMB.Enabled = False
        Me.mnuUpgradeMB.Index = 7
        Me.mnuUpgradeMB.Text = "&Upgrade MB Software..."
        '
        'Bar2
        '
        Me.Bar2.Index = 8
        Me.Bar2.Text = "-"
        '
        'mnuSaveScreen
        '
        Me.mnuSaveScreen.Enabled = False
        Me.mnuSaveScreen.Index = 9
        Me.mnuSaveScreen.Text = "S&ave Display to File..."
        '
        'mnuClearScreen
        '
        Me.mnuClearScreen.Enabled = False
        Me.mnuClearScreen.Index = 10
        Me.mnuClearScreen.Text = "&Clear Screen..."
        '
        'Bar3
        '
        Me.Bar3.Index = 11
        Me.Bar3.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 12
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuMountBatten
        '
        Me.mnuMountBatten.Index = 1
        Me.mnuMountBatten.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMBConnect, Me.mnuMBDisconnect, Me.mnuMimicConnect, Me.mnuMimicDisconnect, Me.mnuMBMemory, Me.Bar4, Me.mnuPortSettings})
        Me.mnuMountBatten.Text = "&Device"
        '
        'mnuMBConnect
        '
        Me.mnuMBConnect.Index = 0
        Me.mnuMBConnect.Text = "&MB Connect..."
        '
        'mnuMBDisconnect
        '
        Me.mnuMBDisconnect.Enabled = False
        Me.mnuMBDisconnect.Index = 1
        Me.mnuMBDisconnect.Text = "M&B Disconnect..."
        '
        'mnuMimicConnect
        '
        Me.mnuMimicConnect.Index = 2
        Me.mnuMimicConnect.Text = "Mimic C&onnect"
        '
        'mnuMimicDisconnect
        '
        Me.mnuMimicDisconnect.Enabled = False
        Me.mnuMimicDisconnect.Index = 3
        Me.mnuMimicDisconnect.Text = "Mimic Di&sconnect"
        '
        'mnuMBMemory
        '
        Me.mnuMBMemory.Enabled = False
        Me.mnuMBMemory.Index = 4
        Me.mnuMBMemory.Text = "MB M&emory Management"
        '
        'Bar4
        '
        Me.Bar4.Index = 5
        Me.Bar4.Text = "-"
        Me.Bar4.Visible = False
        '
        'mnuPortSettings
        '
        Me.mnuPortSettings.Index = 6
        Me.mnuPortSettings.Text = "Communication Port Settings"
        Me.mnuPortSettings.Visible = False
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 2
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpAbout, Me.mnuHelpTopics})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 0
        Me.mnuHelpAbout.Text = "&About..."
        '
        'mnuHelpTopics
        '
        Me.mnuHelpTopics.Index = 1
        Me.mnuHelpTopics.Text = "Help &Topics"
        '
        'txtTerm
        '
        Me.txtTerm.AutoSize = True
        Me.txtTerm.BackColor = System.Drawing.SystemColors.Window
        Me.txtTerm.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTerm.Location = New System.Drawing.Point(264, 329)
        Me.txtTerm.Name = "txtTerm"
        Me.txtTerm.Size = New System.Drawing.Size(168, 96)
        Me.txtTerm.TabIndex = 14
        Me.txtTerm.Text = ""
        '
        'sbrStatus
        '
        Me.sbrStatus.Location = New System.Drawing.Point(0, 510)
        Me.sbrStatus.Name = "sbrStatus"
        Me.sbrStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Status, Me.Settings, Me.ConnectTime})
        Me.sbrStatus.ShowPanels = True
        Me.sbrStatus.Size = New System.Drawing.Size(692, 24)
        Me.sbrStatus.TabIndex = 15
        Me.sbrStatus.Text = "StatusBar1"
        '
        'Status
        '
        Me.Status.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.Status.MinWidth = 13
        Me.Status.Name = "Status"
        Me.Status.Text = "Status"
        Me.Status.ToolTipText = "status"
        Me.Status.Width = 53
        '
        'Settings
        '
        Me.Settings.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.Settings.Name = "Settings"
        Me.Settings.Text = "Settings"
        Me.Settings.ToolTipText = "Communications Port Settings"
        Me.Settings.Width = 535
        '
        'ConnectTime
        '
        Me.ConnectTime.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.ConnectTime.MinWidth = 70
        Me.ConnectTime.Name = "ConnectTime"
        Me.ConnectTime.Text = "connecttime"
        Me.ConnectTime.ToolTipText = "Connect Time"
        Me.ConnectTime.Width = 87
        '
        'Picture1
        '
        Me.Picture1.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.InitialImage = CType(resources.GetObject("Picture1.InitialImage"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(0, 24)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(692, 119)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picture1.TabIndex = 16
        Me.Picture1.TabStop = False
        Me.Picture1.Visible = False
        '
        'AxMSCom
        '
        Me.AxMSCom.Enabled = True
        Me.AxMSCom.Location = New System.Drawing.Point(64, 291)
        Me.AxMSCom.Name = "AxMSCom"
        Me.AxMSCom.OcxState = CType(resources.GetObject("AxMSCom.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxMSCom.Size = New System.Drawing.Size(47, 47)
        Me.AxMSCom.TabIndex = 17
        '
        'frmTerminal
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 18)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(692, 534)
        Me.Controls.Add(Me.AxMSCom)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.sbrStatus)
        Me.Controls.Add(Me.txtTerm)
        Me.Controls.Add(Me.OpenLog)
        Me.Controls.Add(Me.imlToolbarIcons)
        Me.Controls.Add(Me.tbrToolbar)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(245, 171)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmTerminal"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MB_Comm V2.2"
        CType(Me._imgNotConnected_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgConnected_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgNotConnected_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgConnected_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OpenLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imlToolbarIcons, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbrToolbar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbrToolbar.ResumeLayout(False)
        Me.tbrToolbar.PerformLayout()
        Me._Frame1_0.ResumeLayout(False)
        Me._Frame1_1.ResumeLayout(False)
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgConnected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgNotConnected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Status, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Settings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConnectTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxMSCom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#Region "Upgrade Support "
    Public Shared Property DefInstance() As frmTerminal
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmTerminal()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal value As frmTerminal)
            m_vb6FormDefInstance = value
        End Set
    End Property
#End Region 
End Class

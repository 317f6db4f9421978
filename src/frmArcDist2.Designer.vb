<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmArcDist2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmArcDist2))
        Me.muArcDist2 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FTPSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableYearMonthDayQueueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.statArcDist2 = New System.Windows.Forms.StatusStrip()
        Me.tsRPM = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsSampler = New System.Windows.Forms.ToolStripStatusLabel()
        Me.fldArcDist2 = New LogicNP.FolderViewControl.FolderView()
        Me.flvArcDist2 = New LogicNP.FileViewControl.FileView(Me.components)
        Me.grpiNewsFTPSettings = New System.Windows.Forms.GroupBox()
        Me.btnFTPSettings = New System.Windows.Forms.Button()
        Me.lblUsernameData = New System.Windows.Forms.Label()
        Me.lblFolderData = New System.Windows.Forms.Label()
        Me.lblIPAddressData = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.lblFolder = New System.Windows.Forms.Label()
        Me.lblIPAddress = New System.Windows.Forms.Label()
        Me.lblFilesDistributed = New System.Windows.Forms.Label()
        Me.lblFileCount = New System.Windows.Forms.Label()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.grpiNEWSStructure = New System.Windows.Forms.GroupBox()
        Me.chkFullMonthNames = New System.Windows.Forms.CheckBox()
        Me.radRolodex = New System.Windows.Forms.RadioButton()
        Me.radYearMonthDayQueue = New System.Windows.Forms.RadioButton()
        Me.radYearMonthDay = New System.Windows.Forms.RadioButton()
        Me.radSingleQueue = New System.Windows.Forms.RadioButton()
        Me.radYearMonth = New System.Windows.Forms.RadioButton()
        Me.tvwExample = New System.Windows.Forms.TreeView()
        Me.ilsTreeExample = New System.Windows.Forms.ImageList(Me.components)
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.prgUpload = New System.Windows.Forms.ProgressBar()
        Me.lblRejects = New System.Windows.Forms.Label()
        Me.lblRejectCount = New System.Windows.Forms.Label()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnSelectNone = New System.Windows.Forms.Button()
        Me.OpenFolderWithLogFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.muArcDist2.SuspendLayout()
        Me.statArcDist2.SuspendLayout()
        Me.grpiNewsFTPSettings.SuspendLayout()
        Me.grpiNEWSStructure.SuspendLayout()
        Me.SuspendLayout()
        '
        'muArcDist2
        '
        Me.muArcDist2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ConfigureToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.muArcDist2.Location = New System.Drawing.Point(0, 0)
        Me.muArcDist2.Name = "muArcDist2"
        Me.muArcDist2.Size = New System.Drawing.Size(485, 24)
        Me.muArcDist2.TabIndex = 0
        Me.muArcDist2.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(89, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ConfigureToolStripMenuItem
        '
        Me.ConfigureToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FTPSettingsToolStripMenuItem, Me.EnableYearMonthDayQueueToolStripMenuItem})
        Me.ConfigureToolStripMenuItem.Name = "ConfigureToolStripMenuItem"
        Me.ConfigureToolStripMenuItem.Size = New System.Drawing.Size(72, 20)
        Me.ConfigureToolStripMenuItem.Text = "&Configure"
        '
        'FTPSettingsToolStripMenuItem
        '
        Me.FTPSettingsToolStripMenuItem.Name = "FTPSettingsToolStripMenuItem"
        Me.FTPSettingsToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.FTPSettingsToolStripMenuItem.Text = "FTP &Settings"
        '
        'EnableYearMonthDayQueueToolStripMenuItem
        '
        Me.EnableYearMonthDayQueueToolStripMenuItem.CheckOnClick = True
        Me.EnableYearMonthDayQueueToolStripMenuItem.Name = "EnableYearMonthDayQueueToolStripMenuItem"
        Me.EnableYearMonthDayQueueToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.EnableYearMonthDayQueueToolStripMenuItem.Text = "Enable Year.Month.Day.Queue "
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DocumentationToolStripMenuItem, Me.ToolStripMenuItem2, Me.OpenFolderWithLogFilesToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'DocumentationToolStripMenuItem
        '
        Me.DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem"
        Me.DocumentationToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.DocumentationToolStripMenuItem.Text = "&Documentation"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(211, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'statArcDist2
        '
        Me.statArcDist2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsRPM, Me.tsSampler})
        Me.statArcDist2.Location = New System.Drawing.Point(0, 629)
        Me.statArcDist2.Name = "statArcDist2"
        Me.statArcDist2.ShowItemToolTips = True
        Me.statArcDist2.Size = New System.Drawing.Size(485, 22)
        Me.statArcDist2.TabIndex = 1
        Me.statArcDist2.Text = "StatusStrip1"
        '
        'tsRPM
        '
        Me.tsRPM.AutoSize = False
        Me.tsRPM.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.tsRPM.Margin = New System.Windows.Forms.Padding(4)
        Me.tsRPM.Name = "tsRPM"
        Me.tsRPM.Padding = New System.Windows.Forms.Padding(2)
        Me.tsRPM.Size = New System.Drawing.Size(125, 14)
        Me.tsRPM.Text = "RPM:"
        Me.tsRPM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsRPM.ToolTipText = "Records Per Minute - Upload Speed"
        '
        'tsSampler
        '
        Me.tsSampler.AutoSize = False
        Me.tsSampler.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.tsSampler.Name = "tsSampler"
        Me.tsSampler.Size = New System.Drawing.Size(125, 17)
        '
        'fldArcDist2
        '
        Me.fldArcDist2.BorderStyle = LogicNP.FolderViewControl.BorderStyles.WindowsTextBoxEdge
        Me.fldArcDist2.FileView = Me.flvArcDist2
        Me.fldArcDist2.Location = New System.Drawing.Point(16, 34)
        Me.fldArcDist2.Name = "fldArcDist2"
        Me.fldArcDist2.Size = New System.Drawing.Size(236, 308)
        Me.fldArcDist2.TabIndex = 2
        Me.fldArcDist2.Text = "FolderView1"
        '
        'flvArcDist2
        '
        Me.flvArcDist2.AllowDiveIntoFolders = False
        Me.flvArcDist2.AllowDragDrop = False
        Me.flvArcDist2.AllowDragDropItemOrdering = False
        Me.flvArcDist2.AllowFileExecution = False
        Me.flvArcDist2.AllowItemRenaming = False
        Me.flvArcDist2.BorderStyle = LogicNP.FileViewControl.BorderStyles.WindowsTextBoxEdge
        Me.flvArcDist2.FilePattern = "*.rxl"
        Me.flvArcDist2.HideColumnHeaders = True
        Me.flvArcDist2.Location = New System.Drawing.Point(258, 51)
        Me.flvArcDist2.Name = "flvArcDist2"
        Me.flvArcDist2.ShowContextMenus = False
        Me.flvArcDist2.ShowFolders = False
        Me.flvArcDist2.ShowHiddenItems = False
        Me.flvArcDist2.ShowInfoTips = False
        Me.flvArcDist2.ShowSortColumnShaded = False
        Me.flvArcDist2.ShowSpecialFolders = False
        Me.flvArcDist2.Size = New System.Drawing.Size(211, 157)
        Me.flvArcDist2.TabIndex = 3
        Me.flvArcDist2.Text = "FileView1"
        Me.flvArcDist2.ViewStyle = LogicNP.FileViewControl.ViewStyles.Details
        '
        'grpiNewsFTPSettings
        '
        Me.grpiNewsFTPSettings.Controls.Add(Me.btnFTPSettings)
        Me.grpiNewsFTPSettings.Controls.Add(Me.lblUsernameData)
        Me.grpiNewsFTPSettings.Controls.Add(Me.lblFolderData)
        Me.grpiNewsFTPSettings.Controls.Add(Me.lblIPAddressData)
        Me.grpiNewsFTPSettings.Controls.Add(Me.lblUser)
        Me.grpiNewsFTPSettings.Controls.Add(Me.lblFolder)
        Me.grpiNewsFTPSettings.Controls.Add(Me.lblIPAddress)
        Me.grpiNewsFTPSettings.ForeColor = System.Drawing.Color.Black
        Me.grpiNewsFTPSettings.Location = New System.Drawing.Point(17, 348)
        Me.grpiNewsFTPSettings.Name = "grpiNewsFTPSettings"
        Me.grpiNewsFTPSettings.Size = New System.Drawing.Size(452, 104)
        Me.grpiNewsFTPSettings.TabIndex = 4
        Me.grpiNewsFTPSettings.TabStop = False
        Me.grpiNewsFTPSettings.Text = "iNEWS FTP Settings"
        '
        'btnFTPSettings
        '
        Me.btnFTPSettings.Location = New System.Drawing.Point(325, 74)
        Me.btnFTPSettings.Name = "btnFTPSettings"
        Me.btnFTPSettings.Size = New System.Drawing.Size(121, 24)
        Me.btnFTPSettings.TabIndex = 6
        Me.btnFTPSettings.Text = "FTP Settings"
        Me.btnFTPSettings.UseVisualStyleBackColor = True
        '
        'lblUsernameData
        '
        Me.lblUsernameData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUsernameData.Location = New System.Drawing.Point(81, 59)
        Me.lblUsernameData.Name = "lblUsernameData"
        Me.lblUsernameData.Size = New System.Drawing.Size(145, 16)
        Me.lblUsernameData.TabIndex = 5
        Me.lblUsernameData.Text = "none"
        Me.lblUsernameData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFolderData
        '
        Me.lblFolderData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFolderData.Location = New System.Drawing.Point(81, 40)
        Me.lblFolderData.Name = "lblFolderData"
        Me.lblFolderData.Size = New System.Drawing.Size(207, 16)
        Me.lblFolderData.TabIndex = 4
        Me.lblFolderData.Text = "none"
        Me.lblFolderData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblIPAddressData
        '
        Me.lblIPAddressData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIPAddressData.Location = New System.Drawing.Point(81, 21)
        Me.lblIPAddressData.Name = "lblIPAddressData"
        Me.lblIPAddressData.Size = New System.Drawing.Size(145, 16)
        Me.lblIPAddressData.TabIndex = 3
        Me.lblIPAddressData.Text = "none"
        Me.lblIPAddressData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(10, 61)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(60, 13)
        Me.lblUser.TabIndex = 2
        Me.lblUser.Text = "User Name"
        '
        'lblFolder
        '
        Me.lblFolder.AutoSize = True
        Me.lblFolder.Location = New System.Drawing.Point(10, 42)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(36, 13)
        Me.lblFolder.TabIndex = 1
        Me.lblFolder.Text = "Folder"
        '
        'lblIPAddress
        '
        Me.lblIPAddress.AutoSize = True
        Me.lblIPAddress.Location = New System.Drawing.Point(10, 21)
        Me.lblIPAddress.Name = "lblIPAddress"
        Me.lblIPAddress.Size = New System.Drawing.Size(58, 13)
        Me.lblIPAddress.TabIndex = 0
        Me.lblIPAddress.Text = "IP Address"
        '
        'lblFilesDistributed
        '
        Me.lblFilesDistributed.AutoSize = True
        Me.lblFilesDistributed.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilesDistributed.Location = New System.Drawing.Point(277, 248)
        Me.lblFilesDistributed.Name = "lblFilesDistributed"
        Me.lblFilesDistributed.Size = New System.Drawing.Size(98, 15)
        Me.lblFilesDistributed.TabIndex = 5
        Me.lblFilesDistributed.Text = "Files Distributed:"
        '
        'lblFileCount
        '
        Me.lblFileCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileCount.Location = New System.Drawing.Point(371, 248)
        Me.lblFileCount.Name = "lblFileCount"
        Me.lblFileCount.Size = New System.Drawing.Size(89, 15)
        Me.lblFileCount.TabIndex = 6
        Me.lblFileCount.Text = "0"
        Me.lblFileCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnGo
        '
        Me.btnGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGo.Location = New System.Drawing.Point(326, 303)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(77, 38)
        Me.btnGo.TabIndex = 7
        Me.btnGo.Text = "Go"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'grpiNEWSStructure
        '
        Me.grpiNEWSStructure.Controls.Add(Me.chkFullMonthNames)
        Me.grpiNEWSStructure.Controls.Add(Me.radRolodex)
        Me.grpiNEWSStructure.Controls.Add(Me.radYearMonthDayQueue)
        Me.grpiNEWSStructure.Controls.Add(Me.radYearMonthDay)
        Me.grpiNEWSStructure.Controls.Add(Me.radSingleQueue)
        Me.grpiNEWSStructure.Controls.Add(Me.radYearMonth)
        Me.grpiNEWSStructure.Location = New System.Drawing.Point(17, 458)
        Me.grpiNEWSStructure.Name = "grpiNEWSStructure"
        Me.grpiNEWSStructure.Size = New System.Drawing.Size(190, 164)
        Me.grpiNEWSStructure.TabIndex = 8
        Me.grpiNEWSStructure.TabStop = False
        Me.grpiNEWSStructure.Text = "Upload Mode"
        '
        'chkFullMonthNames
        '
        Me.chkFullMonthNames.AutoSize = True
        Me.chkFullMonthNames.Location = New System.Drawing.Point(11, 140)
        Me.chkFullMonthNames.Name = "chkFullMonthNames"
        Me.chkFullMonthNames.Size = New System.Drawing.Size(133, 17)
        Me.chkFullMonthNames.TabIndex = 5
        Me.chkFullMonthNames.Text = "Use Full Month Names"
        Me.chkFullMonthNames.UseVisualStyleBackColor = True
        '
        'radRolodex
        '
        Me.radRolodex.AutoSize = True
        Me.radRolodex.Location = New System.Drawing.Point(10, 117)
        Me.radRolodex.Name = "radRolodex"
        Me.radRolodex.Size = New System.Drawing.Size(64, 17)
        Me.radRolodex.TabIndex = 4
        Me.radRolodex.TabStop = True
        Me.radRolodex.Text = "Rolodex"
        Me.radRolodex.UseVisualStyleBackColor = True
        '
        'radYearMonthDayQueue
        '
        Me.radYearMonthDayQueue.AutoSize = True
        Me.radYearMonthDayQueue.Enabled = False
        Me.radYearMonthDayQueue.Location = New System.Drawing.Point(10, 94)
        Me.radYearMonthDayQueue.Name = "radYearMonthDayQueue"
        Me.radYearMonthDayQueue.Size = New System.Drawing.Size(137, 17)
        Me.radYearMonthDayQueue.TabIndex = 3
        Me.radYearMonthDayQueue.TabStop = True
        Me.radYearMonthDayQueue.Text = "Year.Month.Day.Queue"
        Me.radYearMonthDayQueue.UseVisualStyleBackColor = True
        '
        'radYearMonthDay
        '
        Me.radYearMonthDay.AutoSize = True
        Me.radYearMonthDay.Location = New System.Drawing.Point(10, 71)
        Me.radYearMonthDay.Name = "radYearMonthDay"
        Me.radYearMonthDay.Size = New System.Drawing.Size(102, 17)
        Me.radYearMonthDay.TabIndex = 2
        Me.radYearMonthDay.TabStop = True
        Me.radYearMonthDay.Text = "Year.Month.Day"
        Me.radYearMonthDay.UseVisualStyleBackColor = True
        '
        'radSingleQueue
        '
        Me.radSingleQueue.AutoSize = True
        Me.radSingleQueue.Location = New System.Drawing.Point(10, 25)
        Me.radSingleQueue.Name = "radSingleQueue"
        Me.radSingleQueue.Size = New System.Drawing.Size(89, 17)
        Me.radSingleQueue.TabIndex = 1
        Me.radSingleQueue.TabStop = True
        Me.radSingleQueue.Text = "Single Queue"
        Me.radSingleQueue.UseVisualStyleBackColor = True
        '
        'radYearMonth
        '
        Me.radYearMonth.AutoSize = True
        Me.radYearMonth.Location = New System.Drawing.Point(10, 48)
        Me.radYearMonth.Name = "radYearMonth"
        Me.radYearMonth.Size = New System.Drawing.Size(80, 17)
        Me.radYearMonth.TabIndex = 0
        Me.radYearMonth.TabStop = True
        Me.radYearMonth.Text = "Year.Month"
        Me.radYearMonth.UseVisualStyleBackColor = True
        '
        'tvwExample
        '
        Me.tvwExample.BackColor = System.Drawing.SystemColors.Control
        Me.tvwExample.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwExample.Enabled = False
        Me.tvwExample.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwExample.ImageIndex = 0
        Me.tvwExample.ImageList = Me.ilsTreeExample
        Me.tvwExample.Location = New System.Drawing.Point(213, 468)
        Me.tvwExample.Name = "tvwExample"
        Me.tvwExample.Scrollable = False
        Me.tvwExample.SelectedImageIndex = 0
        Me.tvwExample.ShowPlusMinus = False
        Me.tvwExample.ShowRootLines = False
        Me.tvwExample.Size = New System.Drawing.Size(237, 147)
        Me.tvwExample.TabIndex = 9
        '
        'ilsTreeExample
        '
        Me.ilsTreeExample.ImageStream = CType(resources.GetObject("ilsTreeExample.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilsTreeExample.TransparentColor = System.Drawing.Color.Transparent
        Me.ilsTreeExample.Images.SetKeyName(0, "Queue.png")
        Me.ilsTreeExample.Images.SetKeyName(1, "Folder.png")
        '
        'prgUpload
        '
        Me.prgUpload.Location = New System.Drawing.Point(260, 213)
        Me.prgUpload.Name = "prgUpload"
        Me.prgUpload.Size = New System.Drawing.Size(208, 19)
        Me.prgUpload.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.prgUpload.TabIndex = 10
        '
        'lblRejects
        '
        Me.lblRejects.AutoSize = True
        Me.lblRejects.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRejects.Location = New System.Drawing.Point(256, 272)
        Me.lblRejects.Name = "lblRejects"
        Me.lblRejects.Size = New System.Drawing.Size(116, 15)
        Me.lblRejects.TabIndex = 11
        Me.lblRejects.Text = "Rejected by iNEWS:"
        '
        'lblRejectCount
        '
        Me.lblRejectCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRejectCount.Location = New System.Drawing.Point(371, 272)
        Me.lblRejectCount.Name = "lblRejectCount"
        Me.lblRejectCount.Size = New System.Drawing.Size(89, 15)
        Me.lblRejectCount.TabIndex = 12
        Me.lblRejectCount.Text = "0"
        Me.lblRejectCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(258, 29)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(66, 22)
        Me.btnSelectAll.TabIndex = 13
        Me.btnSelectAll.Text = "&Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnSelectNone
        '
        Me.btnSelectNone.Location = New System.Drawing.Point(326, 29)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.Size = New System.Drawing.Size(79, 22)
        Me.btnSelectNone.TabIndex = 14
        Me.btnSelectNone.Text = "Select &None"
        Me.btnSelectNone.UseVisualStyleBackColor = True
        '
        'OpenFolderWithLogFilesToolStripMenuItem
        '
        Me.OpenFolderWithLogFilesToolStripMenuItem.Name = "OpenFolderWithLogFilesToolStripMenuItem"
        Me.OpenFolderWithLogFilesToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.OpenFolderWithLogFilesToolStripMenuItem.Text = "&Open Folder with Log Files"
        '
        'frmArcDist2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 651)
        Me.Controls.Add(Me.btnSelectNone)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.lblRejectCount)
        Me.Controls.Add(Me.lblRejects)
        Me.Controls.Add(Me.prgUpload)
        Me.Controls.Add(Me.tvwExample)
        Me.Controls.Add(Me.grpiNEWSStructure)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.lblFileCount)
        Me.Controls.Add(Me.lblFilesDistributed)
        Me.Controls.Add(Me.grpiNewsFTPSettings)
        Me.Controls.Add(Me.flvArcDist2)
        Me.Controls.Add(Me.fldArcDist2)
        Me.Controls.Add(Me.statArcDist2)
        Me.Controls.Add(Me.muArcDist2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.muArcDist2
        Me.MaximizeBox = False
        Me.Name = "frmArcDist2"
        Me.Text = "Archive Distribution Utility V2"
        Me.muArcDist2.ResumeLayout(False)
        Me.muArcDist2.PerformLayout()
        Me.statArcDist2.ResumeLayout(False)
        Me.statArcDist2.PerformLayout()
        Me.grpiNewsFTPSettings.ResumeLayout(False)
        Me.grpiNewsFTPSettings.PerformLayout()
        Me.grpiNEWSStructure.ResumeLayout(False)
        Me.grpiNEWSStructure.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents muArcDist2 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfigureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statArcDist2 As System.Windows.Forms.StatusStrip
    Friend WithEvents fldArcDist2 As LogicNP.FolderViewControl.FolderView
    Friend WithEvents flvArcDist2 As LogicNP.FileViewControl.FileView
    Friend WithEvents grpiNewsFTPSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnFTPSettings As System.Windows.Forms.Button
    Friend WithEvents lblUsernameData As System.Windows.Forms.Label
    Friend WithEvents lblFolderData As System.Windows.Forms.Label
    Friend WithEvents lblIPAddressData As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents lblIPAddress As System.Windows.Forms.Label
    Friend WithEvents FTPSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblFilesDistributed As System.Windows.Forms.Label
    Friend WithEvents lblFileCount As System.Windows.Forms.Label
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents grpiNEWSStructure As System.Windows.Forms.GroupBox
    Friend WithEvents radRolodex As System.Windows.Forms.RadioButton
    Friend WithEvents radYearMonthDayQueue As System.Windows.Forms.RadioButton
    Friend WithEvents radYearMonthDay As System.Windows.Forms.RadioButton
    Friend WithEvents radSingleQueue As System.Windows.Forms.RadioButton
    Friend WithEvents radYearMonth As System.Windows.Forms.RadioButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsRPM As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tvwExample As System.Windows.Forms.TreeView
    Friend WithEvents ilsTreeExample As System.Windows.Forms.ImageList
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents DocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnableYearMonthDayQueueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkFullMonthNames As System.Windows.Forms.CheckBox
    Friend WithEvents tsSampler As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents prgUpload As System.Windows.Forms.ProgressBar
    Friend WithEvents lblRejects As System.Windows.Forms.Label
    Friend WithEvents lblRejectCount As System.Windows.Forms.Label
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectNone As System.Windows.Forms.Button
    Friend WithEvents OpenFolderWithLogFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class

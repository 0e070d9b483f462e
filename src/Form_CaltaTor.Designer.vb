Partial Class Form_CaltaTor
    Inherits DevComponents.DotNetBar.Metro.MetroForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim MetroTileFrame1 As DevComponents.DotNetBar.Metro.MetroTileFrame
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_CaltaTor))
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.Workspace_TabControlDevComp = New DevComponents.DotNetBar.SuperTabControl()
        Me.superTabControlPanel8 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.labelX4 = New DevComponents.DotNetBar.LabelX()
        Me.superTabControlPanel10 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.labelX6 = New DevComponents.DotNetBar.LabelX()
        Me.superTabControlPanel9 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.labelX5 = New DevComponents.DotNetBar.LabelX()
        Me.superTabItem2 = New DevComponents.DotNetBar.SuperTabItem()
        Me.superTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabControl1 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabControl3 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel16 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.ReestablisAdmin_Button = New System.Windows.Forms.Button()
        Me.DeleteUser_Button = New System.Windows.Forms.Button()
        Me.GetKey = New System.Windows.Forms.Button()
        Me.UserListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader16 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UserRefreshButton = New System.Windows.Forms.Button()
        Me.UserPrivilegesButton = New System.Windows.Forms.Button()
        Me.User_TabItem = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel6 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SplitContainerFiles = New System.Windows.Forms.SplitContainer()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.WorkspaceType_Label = New System.Windows.Forms.Label()
        Me.Workspace_ComboBox = New System.Windows.Forms.ComboBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Mount_Workspace_Button = New System.Windows.Forms.Button()
        Me.workspace_edit_Button = New System.Windows.Forms.Button()
        Me.Workspace_stop_Button = New System.Windows.Forms.Button()
        Me.Button_Setup = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MessageGroupBox = New System.Windows.Forms.GroupBox()
        Me.InfoPanelMainScreenListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader23 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader24 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Dashboard_speed_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Dashboard_capacity_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Dashboard_online_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Tv1 = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.FileDetails_GroupBox = New System.Windows.Forms.GroupBox()
        Me.FileVersion_Label = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DriveStatusGlobalWarning_PictureBox = New System.Windows.Forms.PictureBox()
        Me.last_accessed_by_Label = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Status_Text_Label = New System.Windows.Forms.Label()
        Me.Status_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.FileStatus_Owner_Label = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.FileStatus_LastAccess_Label = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FileStatus_EncryptedName_Label = New System.Windows.Forms.Label()
        Me.FileStatus_Size_Label = New System.Windows.Forms.Label()
        Me.FileStatus_Method_Label = New System.Windows.Forms.Label()
        Me.Panel_UserActivated = New System.Windows.Forms.Panel()
        Me.Activated_Label = New System.Windows.Forms.Label()
        Me.UserActivated_PictureBox = New System.Windows.Forms.PictureBox()
        Me.TabControl_Files = New System.Windows.Forms.TabControl()
        Me.TabPageAllFiles = New System.Windows.Forms.TabPage()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ActiveDirectoryFile = New System.Windows.Forms.Label()
        Me.LstFiles = New System.Windows.Forms.ListView()
        Me.cFilename = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList_doc_extensions = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel_FakeBackgroundColor = New System.Windows.Forms.Panel()
        Me.TabPageFilesCheckedOut = New System.Windows.Forms.TabPage()
        Me.ListView_CheckOutDocuments = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip_FilesCheckedOut = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenu_CheckIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenu_CheckOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPageSearch = New System.Windows.Forms.TabPage()
        Me.FileSearch_TextBox = New System.Windows.Forms.TextBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.LstFilesSearch = New System.Windows.Forms.ListView()
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Files_TabItem = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel7 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.Sync_Panel = New System.Windows.Forms.Panel()
        Me.Sync_message_storage3_Label = New System.Windows.Forms.Label()
        Me.Sync_message_storage2_Label = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Sync_message_storage1_Label = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Backup_Button = New System.Windows.Forms.Button()
        Me.Backup_TabItem = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel15 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.GroupBox_UserAudit = New System.Windows.Forms.GroupBox()
        Me.UploadQueue_ListView = New System.Windows.Forms.ListView()
        Me.File = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader22 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ListView_SystemAuditTrail = New System.Windows.Forms.ListView()
        Me.ColumnHeader18 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader19 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader20 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader21 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ListView_AuditTrail = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader17 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Audit_Delete_Button = New System.Windows.Forms.Button()
        Me.Audit_Export_Button = New System.Windows.Forms.Button()
        Me.Audit_TabItem = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel14 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar()
        Me.ShowFSW2TriggerEventsLabel = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.ShowFSW1TriggerEventsLabel = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.AnalyzeRepair_Button = New System.Windows.Forms.Button()
        Me.analyze_Button = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Drive_Statistics_GroupBox = New System.Windows.Forms.GroupBox()
        Me.Reconnect_Button = New System.Windows.Forms.Button()
        Me.Stats_Drive3_Label = New System.Windows.Forms.Label()
        Me.Stats_Drive2_Label = New System.Windows.Forms.Label()
        Me.Stats_Drive1_Label = New System.Windows.Forms.Label()
        Me.UpdateStats = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Drive2_capacity_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Drive2_speed_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Drive3_capacity_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Drive1_capacity_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Drive3_speed_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Drive1_speed_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Drive1_online_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Drive2_online_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Drive3_online_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Performance_TabItem = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel3 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.ChangeID_GroupBox = New System.Windows.Forms.GroupBox()
        Me.ChangeIDtemporarilyForTests_Button = New System.Windows.Forms.Button()
        Me.resetrestart = New System.Windows.Forms.Button()
        Me.GenerateLicense_GroupBox = New System.Windows.Forms.GroupBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GenerateLicense_free_Button = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.LicenseStatus = New System.Windows.Forms.Label()
        Me.LicenseButton = New System.Windows.Forms.Button()
        Me.Password_GroupBox = New System.Windows.Forms.GroupBox()
        Me.Password_Button = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.AutoSaveCheckOut_CheckBox = New System.Windows.Forms.CheckBox()
        Me.SaveSecuritySettings = New System.Windows.Forms.Button()
        Me.Autologout_TextBox = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.MultiStageAuth_CheckBox = New System.Windows.Forms.CheckBox()
        Me.SuperTabItem3 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel11 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItemUpgrade = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel12 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBoxMD5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox_NukeFile = New System.Windows.Forms.PictureBox()
        Me.SuperTabItemTools = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel5 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.WhatIsSpecial_Label = New System.Windows.Forms.Label()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.ThisVersion_label = New System.Windows.Forms.Label()
        Me.CaltaTor_LinkLabel = New System.Windows.Forms.LinkLabel()
        Me.AboutLabel = New System.Windows.Forms.Label()
        Me.SuperTabItemHelp = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel4 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItemLock = New DevComponents.DotNetBar.SuperTabItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ImageList_Tab = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStrip_Directory = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameDirectoryToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutFolder_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteFolder_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DropFolderToDesktop = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Directory_Delete_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip_Filename = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CheckInToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckOutCancelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DesktopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CheckConsistency_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DuplicateMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.FileHistory_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Offload_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList_Status = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerTextSearch = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Search = New System.Windows.Forms.Timer(Me.components)
        Me.FileSystemWatcher2 = New System.IO.FileSystemWatcher()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.Sync_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTipWorkspaceSelect = New System.Windows.Forms.ToolTip(Me.components)
        MetroTileFrame1 = New DevComponents.DotNetBar.Metro.MetroTileFrame()
        CType(Me.Workspace_TabControlDevComp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Workspace_TabControlDevComp.SuspendLayout()
        Me.superTabControlPanel8.SuspendLayout()
        Me.superTabControlPanel10.SuspendLayout()
        Me.superTabControlPanel9.SuspendLayout()
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl1.SuspendLayout()
        Me.SuperTabControlPanel1.SuspendLayout()
        CType(Me.SuperTabControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl3.SuspendLayout()
        Me.SuperTabControlPanel16.SuspendLayout()
        Me.SuperTabControlPanel6.SuspendLayout()
        CType(Me.SplitContainerFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerFiles.Panel1.SuspendLayout()
        Me.SplitContainerFiles.Panel2.SuspendLayout()
        Me.SplitContainerFiles.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.MessageGroupBox.SuspendLayout()
        CType(Me.Dashboard_speed_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dashboard_capacity_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dashboard_online_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FileDetails_GroupBox.SuspendLayout()
        CType(Me.DriveStatusGlobalWarning_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Status_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_UserActivated.SuspendLayout()
        CType(Me.UserActivated_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl_Files.SuspendLayout()
        Me.TabPageAllFiles.SuspendLayout()
        Me.TabPageFilesCheckedOut.SuspendLayout()
        Me.ContextMenuStrip_FilesCheckedOut.SuspendLayout()
        Me.TabPageSearch.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel7.SuspendLayout()
        Me.Sync_Panel.SuspendLayout()
        Me.SuperTabControlPanel15.SuspendLayout()
        Me.GroupBox_UserAudit.SuspendLayout()
        Me.SuperTabControlPanel14.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Drive_Statistics_GroupBox.SuspendLayout()
        CType(Me.Drive2_capacity_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Drive2_speed_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Drive3_capacity_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Drive1_capacity_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Drive3_speed_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Drive1_speed_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Drive1_online_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Drive2_online_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Drive3_online_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel3.SuspendLayout()
        Me.ChangeID_GroupBox.SuspendLayout()
        Me.GenerateLicense_GroupBox.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Password_GroupBox.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuperTabControlPanel12.SuspendLayout()
        CType(Me.PictureBoxMD5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_NukeFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel5.SuspendLayout()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip_Directory.SuspendLayout()
        Me.ContextMenuStrip_Filename.SuspendLayout()
        CType(Me.FileSystemWatcher2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MetroTileFrame1
        '
        MetroTileFrame1.Text = "Setup"
        MetroTileFrame1.TileColor = DevComponents.DotNetBar.Metro.eMetroTileColor.Default
        MetroTileFrame1.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        MetroTileFrame1.TitleText = "setup"
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Metro
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)))
        '
        'Workspace_TabControlDevComp
        '
        Me.Workspace_TabControlDevComp.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        '
        '
        '
        Me.Workspace_TabControlDevComp.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.Workspace_TabControlDevComp.ControlBox.MenuBox.Name = ""
        Me.Workspace_TabControlDevComp.ControlBox.Name = ""
        Me.Workspace_TabControlDevComp.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Workspace_TabControlDevComp.ControlBox.MenuBox, Me.Workspace_TabControlDevComp.ControlBox.CloseBox})
        Me.Workspace_TabControlDevComp.Controls.Add(Me.superTabControlPanel8)
        Me.Workspace_TabControlDevComp.Controls.Add(Me.superTabControlPanel10)
        Me.Workspace_TabControlDevComp.Controls.Add(Me.superTabControlPanel9)
        Me.Workspace_TabControlDevComp.FixedTabSize = New System.Drawing.Size(70, 0)
        Me.Workspace_TabControlDevComp.ForeColor = System.Drawing.Color.White
        Me.Workspace_TabControlDevComp.Location = New System.Drawing.Point(62, 123)
        Me.Workspace_TabControlDevComp.Name = "Workspace_TabControlDevComp"
        Me.Workspace_TabControlDevComp.ReorderTabsEnabled = True
        Me.Workspace_TabControlDevComp.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Workspace_TabControlDevComp.SelectedTabIndex = 0
        Me.Workspace_TabControlDevComp.Size = New System.Drawing.Size(150, 281)
        Me.Workspace_TabControlDevComp.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Top
        Me.Workspace_TabControlDevComp.TabFont = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Workspace_TabControlDevComp.TabIndex = 7
        Me.Workspace_TabControlDevComp.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.superTabItem2})
        Me.Workspace_TabControlDevComp.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Me.Workspace_TabControlDevComp.TabVerticalSpacing = 3
        Me.Workspace_TabControlDevComp.Text = "superTabControl2"
        Me.Workspace_TabControlDevComp.Visible = False
        '
        'superTabControlPanel8
        '
        Me.superTabControlPanel8.Controls.Add(Me.labelX4)
        Me.superTabControlPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.superTabControlPanel8.Location = New System.Drawing.Point(72, 0)
        Me.superTabControlPanel8.Name = "superTabControlPanel8"
        Me.superTabControlPanel8.Size = New System.Drawing.Size(78, 281)
        Me.superTabControlPanel8.TabIndex = 2
        '
        'labelX4
        '
        Me.labelX4.BackColor = System.Drawing.Color.Transparent
        Me.labelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelX4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelX4.ForeColor = System.Drawing.Color.White
        Me.labelX4.Location = New System.Drawing.Point(0, 0)
        Me.labelX4.Name = "labelX4"
        Me.labelX4.Size = New System.Drawing.Size(78, 281)
        Me.labelX4.TabIndex = 7
        Me.labelX4.Text = "This space intentionally left blank."
        Me.labelX4.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'superTabControlPanel10
        '
        Me.superTabControlPanel10.Controls.Add(Me.labelX6)
        Me.superTabControlPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.superTabControlPanel10.Location = New System.Drawing.Point(72, 0)
        Me.superTabControlPanel10.Name = "superTabControlPanel10"
        Me.superTabControlPanel10.Size = New System.Drawing.Size(78, 281)
        Me.superTabControlPanel10.TabIndex = 4
        '
        'labelX6
        '
        Me.labelX6.BackColor = System.Drawing.Color.Transparent
        Me.labelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelX6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelX6.ForeColor = System.Drawing.Color.White
        Me.labelX6.Location = New System.Drawing.Point(0, 0)
        Me.labelX6.Name = "labelX6"
        Me.labelX6.Size = New System.Drawing.Size(78, 281)
        Me.labelX6.TabIndex = 8
        Me.labelX6.Text = "This space intentionally left blank."
        Me.labelX6.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'superTabControlPanel9
        '
        Me.superTabControlPanel9.Controls.Add(Me.labelX5)
        Me.superTabControlPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.superTabControlPanel9.Location = New System.Drawing.Point(72, 0)
        Me.superTabControlPanel9.Name = "superTabControlPanel9"
        Me.superTabControlPanel9.Size = New System.Drawing.Size(78, 281)
        Me.superTabControlPanel9.TabIndex = 3
        '
        'labelX5
        '
        Me.labelX5.BackColor = System.Drawing.Color.Transparent
        Me.labelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelX5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelX5.ForeColor = System.Drawing.Color.White
        Me.labelX5.Location = New System.Drawing.Point(0, 0)
        Me.labelX5.Name = "labelX5"
        Me.labelX5.Size = New System.Drawing.Size(78, 281)
        Me.labelX5.TabIndex = 7
        Me.labelX5.Text = "This space intentionally left blank."
        Me.labelX5.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'superTabItem2
        '
        Me.superTabItem2.AttachedControl = Me.superTabControlPanel2
        Me.superTabItem2.GlobalItem = False
        Me.superTabItem2.Name = "superTabItem2"
        Me.superTabItem2.Text = "Workspaces"
        '
        'superTabControlPanel2
        '
        Me.superTabControlPanel2.CanvasColor = System.Drawing.Color.CornflowerBlue
        Me.superTabControlPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.superTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.superTabControlPanel2.Location = New System.Drawing.Point(72, 0)
        Me.superTabControlPanel2.Name = "superTabControlPanel2"
        Me.superTabControlPanel2.Size = New System.Drawing.Size(26, 281)
        Me.superTabControlPanel2.TabIndex = 1
        Me.superTabControlPanel2.TabItem = Me.superTabItem2
        '
        'SuperTabControl1
        '
        Me.SuperTabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SuperTabControl1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.SuperTabControl1.CloseButtonOnTabsAlwaysDisplayed = False
        '
        '
        '
        Me.SuperTabControl1.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.SuperTabControl1.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl1.ControlBox.Name = ""
        Me.SuperTabControl1.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl1.ControlBox.MenuBox, Me.SuperTabControl1.ControlBox.CloseBox})
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel1)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel3)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel11)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel12)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel5)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel4)
        Me.SuperTabControl1.ForeColor = System.Drawing.Color.White
        Me.SuperTabControl1.ImageAlignment = DevComponents.DotNetBar.ImageAlignment.MiddleLeft
        Me.SuperTabControl1.Location = New System.Drawing.Point(1, 3)
        Me.SuperTabControl1.Name = "SuperTabControl1"
        Me.SuperTabControl1.ReorderTabsEnabled = False
        Me.SuperTabControl1.SelectedTabFont = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SuperTabControl1.SelectedTabIndex = 0
        Me.SuperTabControl1.Size = New System.Drawing.Size(1147, 700)
        Me.SuperTabControl1.TabFont = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl1.TabIndex = 8
        Me.SuperTabControl1.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem1, Me.SuperTabItem3, Me.SuperTabItemLock, Me.SuperTabItemTools, Me.SuperTabItemHelp, Me.SuperTabItemUpgrade})
        Me.SuperTabControl1.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Me.SuperTabControl1.Text = "SuperTabControl1"
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.Controls.Add(Me.SuperTabControl3)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 62)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(1147, 638)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.SuperTabItem1
        '
        'SuperTabControl3
        '
        Me.SuperTabControl3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SuperTabControl3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.SuperTabControl3.CloseButtonOnTabsAlwaysDisplayed = False
        '
        '
        '
        Me.SuperTabControl3.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.SuperTabControl3.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl3.ControlBox.Name = ""
        Me.SuperTabControl3.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl3.ControlBox.MenuBox, Me.SuperTabControl3.ControlBox.CloseBox})
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel6)
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel16)
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel7)
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel15)
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel14)
        Me.SuperTabControl3.ForeColor = System.Drawing.Color.White
        Me.SuperTabControl3.ImageAlignment = DevComponents.DotNetBar.ImageAlignment.MiddleLeft
        Me.SuperTabControl3.Location = New System.Drawing.Point(0, 3)
        Me.SuperTabControl3.Name = "SuperTabControl3"
        Me.SuperTabControl3.ReorderTabsEnabled = False
        Me.SuperTabControl3.SelectedTabFont = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SuperTabControl3.SelectedTabIndex = 0
        Me.SuperTabControl3.Size = New System.Drawing.Size(1144, 632)
        Me.SuperTabControl3.TabFont = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl3.TabIndex = 9
        Me.SuperTabControl3.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Files_TabItem, Me.Backup_TabItem, Me.Performance_TabItem, Me.User_TabItem, Me.Audit_TabItem})
        Me.SuperTabControl3.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Me.SuperTabControl3.Text = "SuperTabControl3"
        '
        'SuperTabControlPanel16
        '
        Me.SuperTabControlPanel16.Controls.Add(Me.ReestablisAdmin_Button)
        Me.SuperTabControlPanel16.Controls.Add(Me.DeleteUser_Button)
        Me.SuperTabControlPanel16.Controls.Add(Me.GetKey)
        Me.SuperTabControlPanel16.Controls.Add(Me.UserListView)
        Me.SuperTabControlPanel16.Controls.Add(Me.UserRefreshButton)
        Me.SuperTabControlPanel16.Controls.Add(Me.UserPrivilegesButton)
        Me.SuperTabControlPanel16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel16.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel16.Name = "SuperTabControlPanel16"
        Me.SuperTabControlPanel16.Size = New System.Drawing.Size(1144, 632)
        Me.SuperTabControlPanel16.TabIndex = 0
        Me.SuperTabControlPanel16.TabItem = Me.User_TabItem
        '
        'ReestablisAdmin_Button
        '
        Me.ReestablisAdmin_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ReestablisAdmin_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ReestablisAdmin_Button.ForeColor = System.Drawing.Color.White
        Me.ReestablisAdmin_Button.Location = New System.Drawing.Point(345, 606)
        Me.ReestablisAdmin_Button.Name = "ReestablisAdmin_Button"
        Me.ReestablisAdmin_Button.Size = New System.Drawing.Size(158, 23)
        Me.ReestablisAdmin_Button.TabIndex = 80
        Me.ReestablisAdmin_Button.Text = "Reestablish Admin"
        Me.ReestablisAdmin_Button.UseVisualStyleBackColor = False
        '
        'DeleteUser_Button
        '
        Me.DeleteUser_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DeleteUser_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.DeleteUser_Button.ForeColor = System.Drawing.Color.White
        Me.DeleteUser_Button.Location = New System.Drawing.Point(509, 606)
        Me.DeleteUser_Button.Name = "DeleteUser_Button"
        Me.DeleteUser_Button.Size = New System.Drawing.Size(158, 23)
        Me.DeleteUser_Button.TabIndex = 79
        Me.DeleteUser_Button.Text = "Delete Account"
        Me.DeleteUser_Button.UseVisualStyleBackColor = False
        '
        'GetKey
        '
        Me.GetKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GetKey.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.GetKey.ForeColor = System.Drawing.Color.White
        Me.GetKey.Location = New System.Drawing.Point(823, 606)
        Me.GetKey.Name = "GetKey"
        Me.GetKey.Size = New System.Drawing.Size(158, 23)
        Me.GetKey.TabIndex = 78
        Me.GetKey.Text = "GetKey"
        Me.GetKey.UseVisualStyleBackColor = False
        Me.GetKey.Visible = False
        '
        'UserListView
        '
        Me.UserListView.AllowDrop = True
        Me.UserListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserListView.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.UserListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader10})
        Me.UserListView.ForeColor = System.Drawing.Color.White
        Me.UserListView.FullRowSelect = True
        Me.UserListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.UserListView.HideSelection = False
        Me.UserListView.Location = New System.Drawing.Point(0, 0)
        Me.UserListView.Name = "UserListView"
        Me.UserListView.Size = New System.Drawing.Size(1147, 600)
        Me.UserListView.TabIndex = 76
        Me.UserListView.UseCompatibleStateImageBehavior = False
        Me.UserListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Account Name"
        Me.ColumnHeader12.Width = 200
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Role"
        Me.ColumnHeader13.Width = 78
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "Status"
        Me.ColumnHeader14.Width = 78
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "Last Login"
        Me.ColumnHeader15.Width = 102
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "Account ID"
        Me.ColumnHeader16.Width = 478
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Trust Level"
        Me.ColumnHeader10.Width = 202
        '
        'UserRefreshButton
        '
        Me.UserRefreshButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UserRefreshButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.UserRefreshButton.ForeColor = System.Drawing.Color.White
        Me.UserRefreshButton.Location = New System.Drawing.Point(3, 606)
        Me.UserRefreshButton.Name = "UserRefreshButton"
        Me.UserRefreshButton.Size = New System.Drawing.Size(172, 23)
        Me.UserRefreshButton.TabIndex = 75
        Me.UserRefreshButton.Text = "Refresh Accounts"
        Me.UserRefreshButton.UseVisualStyleBackColor = False
        '
        'UserPrivilegesButton
        '
        Me.UserPrivilegesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UserPrivilegesButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.UserPrivilegesButton.ForeColor = System.Drawing.Color.White
        Me.UserPrivilegesButton.Location = New System.Drawing.Point(181, 606)
        Me.UserPrivilegesButton.Name = "UserPrivilegesButton"
        Me.UserPrivilegesButton.Size = New System.Drawing.Size(158, 23)
        Me.UserPrivilegesButton.TabIndex = 72
        Me.UserPrivilegesButton.Text = "Edit Account Privileges"
        Me.UserPrivilegesButton.UseVisualStyleBackColor = False
        '
        'User_TabItem
        '
        Me.User_TabItem.AttachedControl = Me.SuperTabControlPanel16
        Me.User_TabItem.GlobalItem = False
        Me.User_TabItem.Image = CType(resources.GetObject("User_TabItem.Image"), System.Drawing.Image)
        Me.User_TabItem.Name = "User_TabItem"
        Me.User_TabItem.Text = "User"
        '
        'SuperTabControlPanel6
        '
        Me.SuperTabControlPanel6.Controls.Add(Me.SplitContainerFiles)
        Me.SuperTabControlPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel6.Location = New System.Drawing.Point(0, 62)
        Me.SuperTabControlPanel6.Name = "SuperTabControlPanel6"
        Me.SuperTabControlPanel6.Size = New System.Drawing.Size(1144, 570)
        Me.SuperTabControlPanel6.TabIndex = 1
        Me.SuperTabControlPanel6.TabItem = Me.Files_TabItem
        '
        'SplitContainerFiles
        '
        Me.SplitContainerFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainerFiles.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.SplitContainerFiles.ForeColor = System.Drawing.Color.White
        Me.SplitContainerFiles.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainerFiles.Name = "SplitContainerFiles"
        '
        'SplitContainerFiles.Panel1
        '
        Me.SplitContainerFiles.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.GroupBox6)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.MessageGroupBox)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.Workspace_TabControlDevComp)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.Dashboard_speed_PictureBox)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.Label26)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.Dashboard_capacity_PictureBox)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.Dashboard_online_PictureBox)
        Me.SplitContainerFiles.Panel1.Controls.Add(Me.Tv1)
        Me.SplitContainerFiles.Panel1.ForeColor = System.Drawing.Color.White
        '
        'SplitContainerFiles.Panel2
        '
        Me.SplitContainerFiles.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.SplitContainerFiles.Panel2.Controls.Add(Me.FileDetails_GroupBox)
        Me.SplitContainerFiles.Panel2.Controls.Add(Me.Panel_UserActivated)
        Me.SplitContainerFiles.Panel2.Controls.Add(Me.TabControl_Files)
        Me.SplitContainerFiles.Panel2.ForeColor = System.Drawing.Color.White
        Me.SplitContainerFiles.Size = New System.Drawing.Size(1138, 564)
        Me.SplitContainerFiles.SplitterDistance = 490
        Me.SplitContainerFiles.TabIndex = 67
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.Controls.Add(Me.WorkspaceType_Label)
        Me.GroupBox6.Controls.Add(Me.Workspace_ComboBox)
        Me.GroupBox6.Controls.Add(Me.Button5)
        Me.GroupBox6.Controls.Add(Me.Mount_Workspace_Button)
        Me.GroupBox6.Controls.Add(Me.workspace_edit_Button)
        Me.GroupBox6.Controls.Add(Me.Workspace_stop_Button)
        Me.GroupBox6.Controls.Add(Me.Button_Setup)
        Me.GroupBox6.Location = New System.Drawing.Point(3, 4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(485, 56)
        Me.GroupBox6.TabIndex = 71
        Me.GroupBox6.TabStop = False
        '
        'WorkspaceType_Label
        '
        Me.WorkspaceType_Label.AutoSize = True
        Me.WorkspaceType_Label.Location = New System.Drawing.Point(6, 39)
        Me.WorkspaceType_Label.Name = "WorkspaceType_Label"
        Me.WorkspaceType_Label.Size = New System.Drawing.Size(40, 13)
        Me.WorkspaceType_Label.TabIndex = 65
        Me.WorkspaceType_Label.Text = "Label1"
        Me.WorkspaceType_Label.Visible = False
        '
        'Workspace_ComboBox
        '
        Me.Workspace_ComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Workspace_ComboBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Workspace_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Workspace_ComboBox.ForeColor = System.Drawing.Color.White
        Me.Workspace_ComboBox.FormattingEnabled = True
        Me.Workspace_ComboBox.Location = New System.Drawing.Point(6, 14)
        Me.Workspace_ComboBox.Name = "Workspace_ComboBox"
        Me.Workspace_ComboBox.Size = New System.Drawing.Size(129, 21)
        Me.Workspace_ComboBox.TabIndex = 61
        '
        'Button5
        '
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button5.Enabled = False
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button5.Location = New System.Drawing.Point(328, 14)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(41, 31)
        Me.Button5.TabIndex = 64
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipWorkspaceSelect.SetToolTip(Me.Button5, "Clone a Workspace")
        Me.Button5.UseVisualStyleBackColor = False
        Me.Button5.Visible = False
        '
        'Mount_Workspace_Button
        '
        Me.Mount_Workspace_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Mount_Workspace_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Mount_Workspace_Button.ForeColor = System.Drawing.Color.White
        Me.Mount_Workspace_Button.Image = CType(resources.GetObject("Mount_Workspace_Button.Image"), System.Drawing.Image)
        Me.Mount_Workspace_Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Mount_Workspace_Button.Location = New System.Drawing.Point(155, 14)
        Me.Mount_Workspace_Button.Name = "Mount_Workspace_Button"
        Me.Mount_Workspace_Button.Size = New System.Drawing.Size(41, 31)
        Me.Mount_Workspace_Button.TabIndex = 62
        Me.Mount_Workspace_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipWorkspaceSelect.SetToolTip(Me.Mount_Workspace_Button, "Mount a Workspace")
        Me.Mount_Workspace_Button.UseVisualStyleBackColor = False
        '
        'workspace_edit_Button
        '
        Me.workspace_edit_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.workspace_edit_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.workspace_edit_Button.ForeColor = System.Drawing.Color.White
        Me.workspace_edit_Button.Image = CType(resources.GetObject("workspace_edit_Button.Image"), System.Drawing.Image)
        Me.workspace_edit_Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.workspace_edit_Button.Location = New System.Drawing.Point(285, 14)
        Me.workspace_edit_Button.Name = "workspace_edit_Button"
        Me.workspace_edit_Button.Size = New System.Drawing.Size(41, 31)
        Me.workspace_edit_Button.TabIndex = 48
        Me.workspace_edit_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipWorkspaceSelect.SetToolTip(Me.workspace_edit_Button, "Edit the Settings of an existing Workspace")
        Me.workspace_edit_Button.UseVisualStyleBackColor = False
        Me.workspace_edit_Button.Visible = False
        '
        'Workspace_stop_Button
        '
        Me.Workspace_stop_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Workspace_stop_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Workspace_stop_Button.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Workspace_stop_Button.ForeColor = System.Drawing.Color.White
        Me.Workspace_stop_Button.Image = CType(resources.GetObject("Workspace_stop_Button.Image"), System.Drawing.Image)
        Me.Workspace_stop_Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Workspace_stop_Button.Location = New System.Drawing.Point(198, 14)
        Me.Workspace_stop_Button.Name = "Workspace_stop_Button"
        Me.Workspace_stop_Button.Size = New System.Drawing.Size(42, 31)
        Me.Workspace_stop_Button.TabIndex = 63
        Me.Workspace_stop_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipWorkspaceSelect.SetToolTip(Me.Workspace_stop_Button, "Unmount a Workspace")
        Me.Workspace_stop_Button.UseVisualStyleBackColor = False
        '
        'Button_Setup
        '
        Me.Button_Setup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Setup.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button_Setup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gray
        Me.Button_Setup.ForeColor = System.Drawing.Color.White
        Me.Button_Setup.Image = CType(resources.GetObject("Button_Setup.Image"), System.Drawing.Image)
        Me.Button_Setup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button_Setup.Location = New System.Drawing.Point(242, 14)
        Me.Button_Setup.Name = "Button_Setup"
        Me.Button_Setup.Size = New System.Drawing.Size(41, 31)
        Me.Button_Setup.TabIndex = 0
        Me.Button_Setup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipWorkspaceSelect.SetToolTip(Me.Button_Setup, "Create a new Workspace")
        Me.Button_Setup.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(391, 449)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(97, 62)
        Me.Panel1.TabIndex = 67
        Me.Panel1.Visible = False
        '
        'MessageGroupBox
        '
        Me.MessageGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MessageGroupBox.Controls.Add(Me.InfoPanelMainScreenListView)
        Me.MessageGroupBox.Location = New System.Drawing.Point(2, 489)
        Me.MessageGroupBox.Name = "MessageGroupBox"
        Me.MessageGroupBox.Size = New System.Drawing.Size(485, 75)
        Me.MessageGroupBox.TabIndex = 70
        Me.MessageGroupBox.TabStop = False
        '
        'InfoPanelMainScreenListView
        '
        Me.InfoPanelMainScreenListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InfoPanelMainScreenListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader23, Me.ColumnHeader24})
        Me.InfoPanelMainScreenListView.Font = New System.Drawing.Font("Segoe UI", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoPanelMainScreenListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.InfoPanelMainScreenListView.Location = New System.Drawing.Point(4, 10)
        Me.InfoPanelMainScreenListView.MultiSelect = False
        Me.InfoPanelMainScreenListView.Name = "InfoPanelMainScreenListView"
        Me.InfoPanelMainScreenListView.Scrollable = False
        Me.InfoPanelMainScreenListView.Size = New System.Drawing.Size(475, 62)
        Me.InfoPanelMainScreenListView.TabIndex = 48
        Me.InfoPanelMainScreenListView.UseCompatibleStateImageBehavior = False
        Me.InfoPanelMainScreenListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader23
        '
        Me.ColumnHeader23.Text = "Action"
        Me.ColumnHeader23.Width = 261
        '
        'ColumnHeader24
        '
        Me.ColumnHeader24.Text = ""
        Me.ColumnHeader24.Width = 290
        '
        'Dashboard_speed_PictureBox
        '
        Me.Dashboard_speed_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Dashboard_speed_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Dashboard_speed_PictureBox.Image = CType(resources.GetObject("Dashboard_speed_PictureBox.Image"), System.Drawing.Image)
        Me.Dashboard_speed_PictureBox.Location = New System.Drawing.Point(393, 386)
        Me.Dashboard_speed_PictureBox.Name = "Dashboard_speed_PictureBox"
        Me.Dashboard_speed_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Dashboard_speed_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Dashboard_speed_PictureBox.TabIndex = 43
        Me.Dashboard_speed_PictureBox.TabStop = False
        Me.Dashboard_speed_PictureBox.Visible = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label26.ForeColor = System.Drawing.Color.White
        Me.Label26.Location = New System.Drawing.Point(355, 362)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(42, 13)
        Me.Label26.TabIndex = 35
        Me.Label26.Text = "Online"
        Me.Label26.Visible = False
        '
        'Dashboard_capacity_PictureBox
        '
        Me.Dashboard_capacity_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Dashboard_capacity_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Dashboard_capacity_PictureBox.Image = CType(resources.GetObject("Dashboard_capacity_PictureBox.Image"), System.Drawing.Image)
        Me.Dashboard_capacity_PictureBox.Location = New System.Drawing.Point(393, 409)
        Me.Dashboard_capacity_PictureBox.Name = "Dashboard_capacity_PictureBox"
        Me.Dashboard_capacity_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Dashboard_capacity_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Dashboard_capacity_PictureBox.TabIndex = 42
        Me.Dashboard_capacity_PictureBox.TabStop = False
        Me.Dashboard_capacity_PictureBox.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(344, 409)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Capacity"
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(354, 386)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "Speed"
        Me.Label5.Visible = False
        '
        'Dashboard_online_PictureBox
        '
        Me.Dashboard_online_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Dashboard_online_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Dashboard_online_PictureBox.Image = CType(resources.GetObject("Dashboard_online_PictureBox.Image"), System.Drawing.Image)
        Me.Dashboard_online_PictureBox.Location = New System.Drawing.Point(393, 361)
        Me.Dashboard_online_PictureBox.Name = "Dashboard_online_PictureBox"
        Me.Dashboard_online_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Dashboard_online_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Dashboard_online_PictureBox.TabIndex = 40
        Me.Dashboard_online_PictureBox.TabStop = False
        Me.Dashboard_online_PictureBox.Visible = False
        '
        'Tv1
        '
        Me.Tv1.AllowDrop = True
        Me.Tv1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tv1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Tv1.ForeColor = System.Drawing.Color.White
        Me.Tv1.HideSelection = False
        Me.Tv1.ImageIndex = 0
        Me.Tv1.ImageList = Me.ImageList1
        Me.Tv1.Indent = 20
        Me.Tv1.Location = New System.Drawing.Point(3, 66)
        Me.Tv1.Name = "Tv1"
        Me.Tv1.SelectedImageIndex = 0
        Me.Tv1.Size = New System.Drawing.Size(484, 424)
        Me.Tv1.TabIndex = 1
        Me.Tv1.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "folder24.png")
        Me.ImageList1.Images.SetKeyName(1, "document.png")
        Me.ImageList1.Images.SetKeyName(2, "document_gear.png")
        Me.ImageList1.Images.SetKeyName(3, "document_out16.png")
        Me.ImageList1.Images.SetKeyName(4, "document_into16.png")
        Me.ImageList1.Images.SetKeyName(5, "lock_ok.png")
        Me.ImageList1.Images.SetKeyName(6, "folder_lock16.png")
        '
        'FileDetails_GroupBox
        '
        Me.FileDetails_GroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileDetails_GroupBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.FileDetails_GroupBox.Controls.Add(Me.FileVersion_Label)
        Me.FileDetails_GroupBox.Controls.Add(Me.Label8)
        Me.FileDetails_GroupBox.Controls.Add(Me.DriveStatusGlobalWarning_PictureBox)
        Me.FileDetails_GroupBox.Controls.Add(Me.last_accessed_by_Label)
        Me.FileDetails_GroupBox.Controls.Add(Me.Label11)
        Me.FileDetails_GroupBox.Controls.Add(Me.PictureBox1)
        Me.FileDetails_GroupBox.Controls.Add(Me.Status_Text_Label)
        Me.FileDetails_GroupBox.Controls.Add(Me.Status_PictureBox)
        Me.FileDetails_GroupBox.Controls.Add(Me.Label6)
        Me.FileDetails_GroupBox.Controls.Add(Me.FileStatus_Owner_Label)
        Me.FileDetails_GroupBox.Controls.Add(Me.Label10)
        Me.FileDetails_GroupBox.Controls.Add(Me.FileStatus_LastAccess_Label)
        Me.FileDetails_GroupBox.Controls.Add(Me.Label9)
        Me.FileDetails_GroupBox.Controls.Add(Me.FileStatus_EncryptedName_Label)
        Me.FileDetails_GroupBox.Controls.Add(Me.FileStatus_Size_Label)
        Me.FileDetails_GroupBox.Controls.Add(Me.FileStatus_Method_Label)
        Me.FileDetails_GroupBox.ForeColor = System.Drawing.Color.White
        Me.FileDetails_GroupBox.Location = New System.Drawing.Point(3, 489)
        Me.FileDetails_GroupBox.Name = "FileDetails_GroupBox"
        Me.FileDetails_GroupBox.Size = New System.Drawing.Size(638, 75)
        Me.FileDetails_GroupBox.TabIndex = 66
        Me.FileDetails_GroupBox.TabStop = False
        '
        'FileVersion_Label
        '
        Me.FileVersion_Label.AutoSize = True
        Me.FileVersion_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.FileVersion_Label.ForeColor = System.Drawing.Color.White
        Me.FileVersion_Label.Location = New System.Drawing.Point(283, 49)
        Me.FileVersion_Label.Name = "FileVersion_Label"
        Me.FileVersion_Label.Size = New System.Drawing.Size(11, 13)
        Me.FileVersion_Label.TabIndex = 67
        Me.FileVersion_Label.Text = "-"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(223, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 13)
        Me.Label8.TabIndex = 66
        Me.Label8.Text = "Versions:"
        '
        'DriveStatusGlobalWarning_PictureBox
        '
        Me.DriveStatusGlobalWarning_PictureBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DriveStatusGlobalWarning_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.DriveStatusGlobalWarning_PictureBox.ForeColor = System.Drawing.Color.White
        Me.DriveStatusGlobalWarning_PictureBox.Image = CType(resources.GetObject("DriveStatusGlobalWarning_PictureBox.Image"), System.Drawing.Image)
        Me.DriveStatusGlobalWarning_PictureBox.Location = New System.Drawing.Point(586, 17)
        Me.DriveStatusGlobalWarning_PictureBox.Name = "DriveStatusGlobalWarning_PictureBox"
        Me.DriveStatusGlobalWarning_PictureBox.Size = New System.Drawing.Size(48, 48)
        Me.DriveStatusGlobalWarning_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.DriveStatusGlobalWarning_PictureBox.TabIndex = 40
        Me.DriveStatusGlobalWarning_PictureBox.TabStop = False
        Me.DriveStatusGlobalWarning_PictureBox.Visible = False
        '
        'last_accessed_by_Label
        '
        Me.last_accessed_by_Label.AutoSize = True
        Me.last_accessed_by_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.last_accessed_by_Label.ForeColor = System.Drawing.Color.White
        Me.last_accessed_by_Label.Location = New System.Drawing.Point(305, 28)
        Me.last_accessed_by_Label.Name = "last_accessed_by_Label"
        Me.last_accessed_by_Label.Size = New System.Drawing.Size(11, 13)
        Me.last_accessed_by_Label.TabIndex = 45
        Me.last_accessed_by_Label.Text = "-"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(64, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(42, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Status:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.PictureBox1.ForeColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(6, 10)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(52, 43)
        Me.PictureBox1.TabIndex = 65
        Me.PictureBox1.TabStop = False
        '
        'Status_Text_Label
        '
        Me.Status_Text_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Status_Text_Label.ForeColor = System.Drawing.Color.White
        Me.Status_Text_Label.Location = New System.Drawing.Point(132, 49)
        Me.Status_Text_Label.Name = "Status_Text_Label"
        Me.Status_Text_Label.Size = New System.Drawing.Size(76, 21)
        Me.Status_Text_Label.TabIndex = 14
        Me.Status_Text_Label.Text = "Status_Text"
        Me.Status_Text_Label.Visible = False
        '
        'Status_PictureBox
        '
        Me.Status_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Status_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Status_PictureBox.Image = CType(resources.GetObject("Status_PictureBox.Image"), System.Drawing.Image)
        Me.Status_PictureBox.Location = New System.Drawing.Point(110, 49)
        Me.Status_PictureBox.Name = "Status_PictureBox"
        Me.Status_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Status_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Status_PictureBox.TabIndex = 39
        Me.Status_PictureBox.TabStop = False
        Me.Status_PictureBox.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(290, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(22, 13)
        Me.Label6.TabIndex = 44
        Me.Label6.Text = "by:"
        '
        'FileStatus_Owner_Label
        '
        Me.FileStatus_Owner_Label.AutoSize = True
        Me.FileStatus_Owner_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.FileStatus_Owner_Label.ForeColor = System.Drawing.Color.White
        Me.FileStatus_Owner_Label.Location = New System.Drawing.Point(79, 28)
        Me.FileStatus_Owner_Label.Name = "FileStatus_Owner_Label"
        Me.FileStatus_Owner_Label.Size = New System.Drawing.Size(11, 13)
        Me.FileStatus_Owner_Label.TabIndex = 9
        Me.FileStatus_Owner_Label.Text = "-"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(64, 11)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 13)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Owner:"
        '
        'FileStatus_LastAccess_Label
        '
        Me.FileStatus_LastAccess_Label.AutoSize = True
        Me.FileStatus_LastAccess_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.FileStatus_LastAccess_Label.ForeColor = System.Drawing.Color.White
        Me.FileStatus_LastAccess_Label.Location = New System.Drawing.Point(162, 28)
        Me.FileStatus_LastAccess_Label.Name = "FileStatus_LastAccess_Label"
        Me.FileStatus_LastAccess_Label.Size = New System.Drawing.Size(14, 13)
        Me.FileStatus_LastAccess_Label.TabIndex = 7
        Me.FileStatus_LastAccess_Label.Text = "- "
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(162, 11)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(73, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Last Change:"
        '
        'FileStatus_EncryptedName_Label
        '
        Me.FileStatus_EncryptedName_Label.AutoSize = True
        Me.FileStatus_EncryptedName_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FileStatus_EncryptedName_Label.ForeColor = System.Drawing.Color.White
        Me.FileStatus_EncryptedName_Label.Location = New System.Drawing.Point(16, 75)
        Me.FileStatus_EncryptedName_Label.Name = "FileStatus_EncryptedName_Label"
        Me.FileStatus_EncryptedName_Label.Size = New System.Drawing.Size(0, 13)
        Me.FileStatus_EncryptedName_Label.TabIndex = 5
        '
        'FileStatus_Size_Label
        '
        Me.FileStatus_Size_Label.AutoSize = True
        Me.FileStatus_Size_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FileStatus_Size_Label.ForeColor = System.Drawing.Color.White
        Me.FileStatus_Size_Label.Location = New System.Drawing.Point(64, 40)
        Me.FileStatus_Size_Label.Name = "FileStatus_Size_Label"
        Me.FileStatus_Size_Label.Size = New System.Drawing.Size(0, 13)
        Me.FileStatus_Size_Label.TabIndex = 3
        '
        'FileStatus_Method_Label
        '
        Me.FileStatus_Method_Label.AutoSize = True
        Me.FileStatus_Method_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FileStatus_Method_Label.ForeColor = System.Drawing.Color.White
        Me.FileStatus_Method_Label.Location = New System.Drawing.Point(64, 23)
        Me.FileStatus_Method_Label.Name = "FileStatus_Method_Label"
        Me.FileStatus_Method_Label.Size = New System.Drawing.Size(0, 13)
        Me.FileStatus_Method_Label.TabIndex = 1
        '
        'Panel_UserActivated
        '
        Me.Panel_UserActivated.Controls.Add(Me.Activated_Label)
        Me.Panel_UserActivated.Controls.Add(Me.UserActivated_PictureBox)
        Me.Panel_UserActivated.Location = New System.Drawing.Point(9, 14)
        Me.Panel_UserActivated.Name = "Panel_UserActivated"
        Me.Panel_UserActivated.Size = New System.Drawing.Size(204, 154)
        Me.Panel_UserActivated.TabIndex = 67
        Me.Panel_UserActivated.Visible = False
        '
        'Activated_Label
        '
        Me.Activated_Label.AutoSize = True
        Me.Activated_Label.Location = New System.Drawing.Point(47, 115)
        Me.Activated_Label.Name = "Activated_Label"
        Me.Activated_Label.Size = New System.Drawing.Size(119, 13)
        Me.Activated_Label.TabIndex = 1
        Me.Activated_Label.Text = "Waiting for activation"
        '
        'UserActivated_PictureBox
        '
        Me.UserActivated_PictureBox.Image = CType(resources.GetObject("UserActivated_PictureBox.Image"), System.Drawing.Image)
        Me.UserActivated_PictureBox.Location = New System.Drawing.Point(-16, -61)
        Me.UserActivated_PictureBox.Name = "UserActivated_PictureBox"
        Me.UserActivated_PictureBox.Size = New System.Drawing.Size(256, 256)
        Me.UserActivated_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.UserActivated_PictureBox.TabIndex = 0
        Me.UserActivated_PictureBox.TabStop = False
        '
        'TabControl_Files
        '
        Me.TabControl_Files.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl_Files.Controls.Add(Me.TabPageAllFiles)
        Me.TabControl_Files.Controls.Add(Me.TabPageFilesCheckedOut)
        Me.TabControl_Files.Controls.Add(Me.TabPageSearch)
        Me.TabControl_Files.ForeColor = System.Drawing.Color.White
        Me.TabControl_Files.Location = New System.Drawing.Point(3, 0)
        Me.TabControl_Files.Name = "TabControl_Files"
        Me.TabControl_Files.SelectedIndex = 0
        Me.TabControl_Files.Size = New System.Drawing.Size(638, 490)
        Me.TabControl_Files.TabIndex = 2
        Me.TabControl_Files.Visible = False
        '
        'TabPageAllFiles
        '
        Me.TabPageAllFiles.Controls.Add(Me.Label20)
        Me.TabPageAllFiles.Controls.Add(Me.ActiveDirectoryFile)
        Me.TabPageAllFiles.Controls.Add(Me.LstFiles)
        Me.TabPageAllFiles.Controls.Add(Me.Panel_FakeBackgroundColor)
        Me.TabPageAllFiles.ForeColor = System.Drawing.Color.White
        Me.TabPageAllFiles.Location = New System.Drawing.Point(4, 22)
        Me.TabPageAllFiles.Name = "TabPageAllFiles"
        Me.TabPageAllFiles.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAllFiles.Size = New System.Drawing.Size(630, 464)
        Me.TabPageAllFiles.TabIndex = 0
        Me.TabPageAllFiles.Text = "All Files"
        Me.TabPageAllFiles.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(0, 4)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(17, 13)
        Me.Label20.TabIndex = 50
        Me.Label20.Text = "..\"
        '
        'ActiveDirectoryFile
        '
        Me.ActiveDirectoryFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActiveDirectoryFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ActiveDirectoryFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActiveDirectoryFile.ForeColor = System.Drawing.Color.White
        Me.ActiveDirectoryFile.Location = New System.Drawing.Point(23, 3)
        Me.ActiveDirectoryFile.Name = "ActiveDirectoryFile"
        Me.ActiveDirectoryFile.Size = New System.Drawing.Size(601, 18)
        Me.ActiveDirectoryFile.TabIndex = 4
        '
        'LstFiles
        '
        Me.LstFiles.AllowDrop = True
        Me.LstFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstFiles.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.LstFiles.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cFilename})
        Me.LstFiles.ForeColor = System.Drawing.Color.White
        Me.LstFiles.FullRowSelect = True
        Me.LstFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LstFiles.HideSelection = False
        Me.LstFiles.LargeImageList = Me.ImageList_doc_extensions
        Me.LstFiles.Location = New System.Drawing.Point(3, 24)
        Me.LstFiles.Name = "LstFiles"
        Me.LstFiles.Size = New System.Drawing.Size(621, 440)
        Me.LstFiles.SmallImageList = Me.ImageList_doc_extensions
        Me.LstFiles.TabIndex = 2
        Me.LstFiles.UseCompatibleStateImageBehavior = False
        Me.LstFiles.View = System.Windows.Forms.View.Details
        '
        'cFilename
        '
        Me.cFilename.Text = "Filename"
        Me.cFilename.Width = 400
        '
        'ImageList_doc_extensions
        '
        Me.ImageList_doc_extensions.ImageStream = CType(resources.GetObject("ImageList_doc_extensions.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_doc_extensions.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_doc_extensions.Images.SetKeyName(0, "caltator_favicon-verlauf_128x128.ico")
        '
        'Panel_FakeBackgroundColor
        '
        Me.Panel_FakeBackgroundColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_FakeBackgroundColor.BackColor = System.Drawing.Color.Black
        Me.Panel_FakeBackgroundColor.Location = New System.Drawing.Point(35, 75)
        Me.Panel_FakeBackgroundColor.Name = "Panel_FakeBackgroundColor"
        Me.Panel_FakeBackgroundColor.Size = New System.Drawing.Size(589, 0)
        Me.Panel_FakeBackgroundColor.TabIndex = 68
        '
        'TabPageFilesCheckedOut
        '
        Me.TabPageFilesCheckedOut.Controls.Add(Me.ListView_CheckOutDocuments)
        Me.TabPageFilesCheckedOut.ForeColor = System.Drawing.Color.White
        Me.TabPageFilesCheckedOut.Location = New System.Drawing.Point(4, 22)
        Me.TabPageFilesCheckedOut.Name = "TabPageFilesCheckedOut"
        Me.TabPageFilesCheckedOut.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageFilesCheckedOut.Size = New System.Drawing.Size(630, 464)
        Me.TabPageFilesCheckedOut.TabIndex = 1
        Me.TabPageFilesCheckedOut.Text = "Files checked out"
        Me.TabPageFilesCheckedOut.UseVisualStyleBackColor = True
        '
        'ListView_CheckOutDocuments
        '
        Me.ListView_CheckOutDocuments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_CheckOutDocuments.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ListView_CheckOutDocuments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader1, Me.ColumnHeader9, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView_CheckOutDocuments.ContextMenuStrip = Me.ContextMenuStrip_FilesCheckedOut
        Me.ListView_CheckOutDocuments.ForeColor = System.Drawing.Color.White
        Me.ListView_CheckOutDocuments.FullRowSelect = True
        Me.ListView_CheckOutDocuments.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_CheckOutDocuments.Location = New System.Drawing.Point(0, 2)
        Me.ListView_CheckOutDocuments.Name = "ListView_CheckOutDocuments"
        Me.ListView_CheckOutDocuments.Size = New System.Drawing.Size(630, 462)
        Me.ListView_CheckOutDocuments.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.ListView_CheckOutDocuments.TabIndex = 3
        Me.ListView_CheckOutDocuments.UseCompatibleStateImageBehavior = False
        Me.ListView_CheckOutDocuments.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Checkout Date"
        Me.ColumnHeader2.Width = 141
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Filename"
        Me.ColumnHeader1.Width = 142
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Version"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Owner"
        Me.ColumnHeader3.Width = 95
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Blocked by"
        Me.ColumnHeader4.Width = 98
        '
        'ContextMenuStrip_FilesCheckedOut
        '
        Me.ContextMenuStrip_FilesCheckedOut.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip_FilesCheckedOut.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenu_CheckIn, Me.ContextMenu_CheckOut})
        Me.ContextMenuStrip_FilesCheckedOut.Name = "ContextMenuStrip_Filename"
        Me.ContextMenuStrip_FilesCheckedOut.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ContextMenuStrip_FilesCheckedOut.Size = New System.Drawing.Size(220, 48)
        '
        'ContextMenu_CheckIn
        '
        Me.ContextMenu_CheckIn.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ContextMenu_CheckIn.Name = "ContextMenu_CheckIn"
        Me.ContextMenu_CheckIn.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.ContextMenu_CheckIn.Size = New System.Drawing.Size(219, 22)
        Me.ContextMenu_CheckIn.Text = "Check-In"
        '
        'ContextMenu_CheckOut
        '
        Me.ContextMenu_CheckOut.Name = "ContextMenu_CheckOut"
        Me.ContextMenu_CheckOut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.ContextMenu_CheckOut.Size = New System.Drawing.Size(219, 22)
        Me.ContextMenu_CheckOut.Text = "Cancel Check-Out "
        '
        'TabPageSearch
        '
        Me.TabPageSearch.Controls.Add(Me.FileSearch_TextBox)
        Me.TabPageSearch.Controls.Add(Me.PictureBox7)
        Me.TabPageSearch.Controls.Add(Me.LstFilesSearch)
        Me.TabPageSearch.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSearch.Name = "TabPageSearch"
        Me.TabPageSearch.Size = New System.Drawing.Size(630, 464)
        Me.TabPageSearch.TabIndex = 2
        Me.TabPageSearch.Text = "Search"
        Me.TabPageSearch.UseVisualStyleBackColor = True
        '
        'FileSearch_TextBox
        '
        Me.FileSearch_TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileSearch_TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FileSearch_TextBox.ForeColor = System.Drawing.Color.White
        Me.FileSearch_TextBox.Location = New System.Drawing.Point(26, 439)
        Me.FileSearch_TextBox.Name = "FileSearch_TextBox"
        Me.FileSearch_TextBox.Size = New System.Drawing.Size(601, 22)
        Me.FileSearch_TextBox.TabIndex = 69
        '
        'PictureBox7
        '
        Me.PictureBox7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox7.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.PictureBox7.ForeColor = System.Drawing.Color.White
        Me.PictureBox7.Image = CType(resources.GetObject("PictureBox7.Image"), System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(5, 439)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(20, 24)
        Me.PictureBox7.TabIndex = 68
        Me.PictureBox7.TabStop = False
        '
        'LstFilesSearch
        '
        Me.LstFilesSearch.AllowDrop = True
        Me.LstFilesSearch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstFilesSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.LstFilesSearch.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader11})
        Me.LstFilesSearch.ForeColor = System.Drawing.Color.White
        Me.LstFilesSearch.FullRowSelect = True
        Me.LstFilesSearch.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LstFilesSearch.HideSelection = False
        Me.LstFilesSearch.Location = New System.Drawing.Point(3, 0)
        Me.LstFilesSearch.Name = "LstFilesSearch"
        Me.LstFilesSearch.Size = New System.Drawing.Size(627, 433)
        Me.LstFilesSearch.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LstFilesSearch.TabIndex = 61
        Me.LstFilesSearch.UseCompatibleStateImageBehavior = False
        Me.LstFilesSearch.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Filename"
        Me.ColumnHeader11.Width = 400
        '
        'Files_TabItem
        '
        Me.Files_TabItem.AttachedControl = Me.SuperTabControlPanel6
        Me.Files_TabItem.GlobalItem = False
        Me.Files_TabItem.Image = CType(resources.GetObject("Files_TabItem.Image"), System.Drawing.Image)
        Me.Files_TabItem.Name = "Files_TabItem"
        Me.Files_TabItem.Text = "Files"
        '
        'SuperTabControlPanel7
        '
        Me.SuperTabControlPanel7.Controls.Add(Me.Sync_Panel)
        Me.SuperTabControlPanel7.Controls.Add(Me.Label2)
        Me.SuperTabControlPanel7.Controls.Add(Me.Backup_Button)
        Me.SuperTabControlPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel7.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel7.Name = "SuperTabControlPanel7"
        Me.SuperTabControlPanel7.Size = New System.Drawing.Size(1144, 632)
        Me.SuperTabControlPanel7.TabIndex = 0
        Me.SuperTabControlPanel7.TabItem = Me.Backup_TabItem
        '
        'Sync_Panel
        '
        Me.Sync_Panel.Controls.Add(Me.Sync_message_storage3_Label)
        Me.Sync_Panel.Controls.Add(Me.Sync_message_storage2_Label)
        Me.Sync_Panel.Controls.Add(Me.Button7)
        Me.Sync_Panel.Controls.Add(Me.Sync_message_storage1_Label)
        Me.Sync_Panel.Location = New System.Drawing.Point(9, 108)
        Me.Sync_Panel.Name = "Sync_Panel"
        Me.Sync_Panel.Size = New System.Drawing.Size(461, 125)
        Me.Sync_Panel.TabIndex = 32
        '
        'Sync_message_storage3_Label
        '
        Me.Sync_message_storage3_Label.AutoSize = True
        Me.Sync_message_storage3_Label.Location = New System.Drawing.Point(10, 90)
        Me.Sync_message_storage3_Label.Name = "Sync_message_storage3_Label"
        Me.Sync_message_storage3_Label.Size = New System.Drawing.Size(40, 13)
        Me.Sync_message_storage3_Label.TabIndex = 30
        Me.Sync_message_storage3_Label.Text = "Label1"
        '
        'Sync_message_storage2_Label
        '
        Me.Sync_message_storage2_Label.AutoSize = True
        Me.Sync_message_storage2_Label.Location = New System.Drawing.Point(10, 71)
        Me.Sync_message_storage2_Label.Name = "Sync_message_storage2_Label"
        Me.Sync_message_storage2_Label.Size = New System.Drawing.Size(40, 13)
        Me.Sync_message_storage2_Label.TabIndex = 31
        Me.Sync_message_storage2_Label.Text = "Label1"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(10, 23)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(306, 23)
        Me.Button7.TabIndex = 28
        Me.Button7.Text = "Sync"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Sync_message_storage1_Label
        '
        Me.Sync_message_storage1_Label.AutoSize = True
        Me.Sync_message_storage1_Label.Location = New System.Drawing.Point(10, 53)
        Me.Sync_message_storage1_Label.Name = "Sync_message_storage1_Label"
        Me.Sync_message_storage1_Label.Size = New System.Drawing.Size(40, 13)
        Me.Sync_message_storage1_Label.TabIndex = 29
        Me.Sync_message_storage1_Label.Text = "Label1"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(6, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(293, 50)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "By extracting files from CaltaTor to an unprotected Backup medium you will loose t" & _
            "he CaltaTor protection."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Backup_Button
        '
        Me.Backup_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Backup_Button.ForeColor = System.Drawing.Color.White
        Me.Backup_Button.Location = New System.Drawing.Point(6, 69)
        Me.Backup_Button.Name = "Backup_Button"
        Me.Backup_Button.Size = New System.Drawing.Size(293, 23)
        Me.Backup_Button.TabIndex = 26
        Me.Backup_Button.Text = "Backup "
        Me.Backup_Button.UseVisualStyleBackColor = False
        '
        'Backup_TabItem
        '
        Me.Backup_TabItem.AttachedControl = Me.SuperTabControlPanel7
        Me.Backup_TabItem.GlobalItem = False
        Me.Backup_TabItem.Image = CType(resources.GetObject("Backup_TabItem.Image"), System.Drawing.Image)
        Me.Backup_TabItem.Name = "Backup_TabItem"
        Me.Backup_TabItem.Text = "Backup"
        '
        'SuperTabControlPanel15
        '
        Me.SuperTabControlPanel15.Controls.Add(Me.GroupBox_UserAudit)
        Me.SuperTabControlPanel15.Controls.Add(Me.Audit_Delete_Button)
        Me.SuperTabControlPanel15.Controls.Add(Me.Audit_Export_Button)
        Me.SuperTabControlPanel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel15.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel15.Name = "SuperTabControlPanel15"
        Me.SuperTabControlPanel15.Size = New System.Drawing.Size(1144, 632)
        Me.SuperTabControlPanel15.TabIndex = 0
        Me.SuperTabControlPanel15.TabItem = Me.Audit_TabItem
        '
        'GroupBox_UserAudit
        '
        Me.GroupBox_UserAudit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_UserAudit.Controls.Add(Me.UploadQueue_ListView)
        Me.GroupBox_UserAudit.Controls.Add(Me.ListView_SystemAuditTrail)
        Me.GroupBox_UserAudit.Controls.Add(Me.ListView_AuditTrail)
        Me.GroupBox_UserAudit.Location = New System.Drawing.Point(6, 7)
        Me.GroupBox_UserAudit.Name = "GroupBox_UserAudit"
        Me.GroupBox_UserAudit.Size = New System.Drawing.Size(1135, 593)
        Me.GroupBox_UserAudit.TabIndex = 36
        Me.GroupBox_UserAudit.TabStop = False
        Me.GroupBox_UserAudit.Text = "Session Audit"
        '
        'UploadQueue_ListView
        '
        Me.UploadQueue_ListView.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.UploadQueue_ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.File, Me.ColumnHeader22})
        Me.UploadQueue_ListView.ForeColor = System.Drawing.Color.White
        Me.UploadQueue_ListView.Location = New System.Drawing.Point(170, 189)
        Me.UploadQueue_ListView.Name = "UploadQueue_ListView"
        Me.UploadQueue_ListView.Size = New System.Drawing.Size(912, 122)
        Me.UploadQueue_ListView.TabIndex = 34
        Me.UploadQueue_ListView.UseCompatibleStateImageBehavior = False
        Me.UploadQueue_ListView.View = System.Windows.Forms.View.Details
        Me.UploadQueue_ListView.Visible = False
        '
        'File
        '
        Me.File.Text = "File"
        Me.File.Width = 666
        '
        'ColumnHeader22
        '
        Me.ColumnHeader22.Text = "Status"
        Me.ColumnHeader22.Width = 87
        '
        'ListView_SystemAuditTrail
        '
        Me.ListView_SystemAuditTrail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_SystemAuditTrail.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ListView_SystemAuditTrail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader18, Me.ColumnHeader19, Me.ColumnHeader20, Me.ColumnHeader21})
        Me.ListView_SystemAuditTrail.ForeColor = System.Drawing.Color.White
        Me.ListView_SystemAuditTrail.FullRowSelect = True
        Me.ListView_SystemAuditTrail.Location = New System.Drawing.Point(242, 44)
        Me.ListView_SystemAuditTrail.Name = "ListView_SystemAuditTrail"
        Me.ListView_SystemAuditTrail.Size = New System.Drawing.Size(1718, 485)
        Me.ListView_SystemAuditTrail.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.ListView_SystemAuditTrail.TabIndex = 33
        Me.ListView_SystemAuditTrail.UseCompatibleStateImageBehavior = False
        Me.ListView_SystemAuditTrail.View = System.Windows.Forms.View.Details
        Me.ListView_SystemAuditTrail.Visible = False
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "Date and Time"
        Me.ColumnHeader18.Width = 107
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Text = "User"
        Me.ColumnHeader19.Width = 108
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = "Action"
        Me.ColumnHeader20.Width = 96
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = "Failure"
        Me.ColumnHeader21.Width = 297
        '
        'ListView_AuditTrail
        '
        Me.ListView_AuditTrail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_AuditTrail.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ListView_AuditTrail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader17, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader6})
        Me.ListView_AuditTrail.ForeColor = System.Drawing.Color.White
        Me.ListView_AuditTrail.FullRowSelect = True
        Me.ListView_AuditTrail.Location = New System.Drawing.Point(3, 21)
        Me.ListView_AuditTrail.Name = "ListView_AuditTrail"
        Me.ListView_AuditTrail.Size = New System.Drawing.Size(1126, 566)
        Me.ListView_AuditTrail.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.ListView_AuditTrail.TabIndex = 35
        Me.ListView_AuditTrail.UseCompatibleStateImageBehavior = False
        Me.ListView_AuditTrail.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Date and Time"
        Me.ColumnHeader5.Width = 107
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "User"
        Me.ColumnHeader17.Width = 108
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Action"
        Me.ColumnHeader7.Width = 96
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Status"
        Me.ColumnHeader8.Width = 103
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "File"
        Me.ColumnHeader6.Width = 600
        '
        'Audit_Delete_Button
        '
        Me.Audit_Delete_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Audit_Delete_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Audit_Delete_Button.Enabled = False
        Me.Audit_Delete_Button.ForeColor = System.Drawing.Color.White
        Me.Audit_Delete_Button.Location = New System.Drawing.Point(167, 606)
        Me.Audit_Delete_Button.Name = "Audit_Delete_Button"
        Me.Audit_Delete_Button.Size = New System.Drawing.Size(156, 23)
        Me.Audit_Delete_Button.TabIndex = 31
        Me.Audit_Delete_Button.Text = "Delete"
        Me.Audit_Delete_Button.UseVisualStyleBackColor = False
        Me.Audit_Delete_Button.Visible = False
        '
        'Audit_Export_Button
        '
        Me.Audit_Export_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Audit_Export_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Audit_Export_Button.ForeColor = System.Drawing.Color.White
        Me.Audit_Export_Button.Location = New System.Drawing.Point(5, 606)
        Me.Audit_Export_Button.Name = "Audit_Export_Button"
        Me.Audit_Export_Button.Size = New System.Drawing.Size(156, 23)
        Me.Audit_Export_Button.TabIndex = 32
        Me.Audit_Export_Button.Text = "Export"
        Me.Audit_Export_Button.UseVisualStyleBackColor = False
        '
        'Audit_TabItem
        '
        Me.Audit_TabItem.AttachedControl = Me.SuperTabControlPanel15
        Me.Audit_TabItem.GlobalItem = False
        Me.Audit_TabItem.Image = CType(resources.GetObject("Audit_TabItem.Image"), System.Drawing.Image)
        Me.Audit_TabItem.Name = "Audit_TabItem"
        Me.Audit_TabItem.Text = "Audit"
        '
        'SuperTabControlPanel14
        '
        Me.SuperTabControlPanel14.Controls.Add(Me.ProgressBar3)
        Me.SuperTabControlPanel14.Controls.Add(Me.ShowFSW2TriggerEventsLabel)
        Me.SuperTabControlPanel14.Controls.Add(Me.ProgressBar2)
        Me.SuperTabControlPanel14.Controls.Add(Me.ShowFSW1TriggerEventsLabel)
        Me.SuperTabControlPanel14.Controls.Add(Me.GroupBox3)
        Me.SuperTabControlPanel14.Controls.Add(Me.ProgressBar1)
        Me.SuperTabControlPanel14.Controls.Add(Me.Drive_Statistics_GroupBox)
        Me.SuperTabControlPanel14.Controls.Add(Me.Label25)
        Me.SuperTabControlPanel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel14.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel14.Name = "SuperTabControlPanel14"
        Me.SuperTabControlPanel14.Size = New System.Drawing.Size(1144, 632)
        Me.SuperTabControlPanel14.TabIndex = 0
        Me.SuperTabControlPanel14.TabItem = Me.Performance_TabItem
        '
        'ProgressBar3
        '
        Me.ProgressBar3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ProgressBar3.ForeColor = System.Drawing.Color.White
        Me.ProgressBar3.Location = New System.Drawing.Point(481, 338)
        Me.ProgressBar3.Name = "ProgressBar3"
        Me.ProgressBar3.Size = New System.Drawing.Size(117, 14)
        Me.ProgressBar3.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar3.TabIndex = 2
        Me.ProgressBar3.Visible = False
        '
        'ShowFSW2TriggerEventsLabel
        '
        Me.ShowFSW2TriggerEventsLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ShowFSW2TriggerEventsLabel.ForeColor = System.Drawing.Color.White
        Me.ShowFSW2TriggerEventsLabel.Location = New System.Drawing.Point(48, 319)
        Me.ShowFSW2TriggerEventsLabel.Name = "ShowFSW2TriggerEventsLabel"
        Me.ShowFSW2TriggerEventsLabel.Size = New System.Drawing.Size(510, 23)
        Me.ShowFSW2TriggerEventsLabel.TabIndex = 46
        Me.ShowFSW2TriggerEventsLabel.Text = "Label1"
        Me.ShowFSW2TriggerEventsLabel.Visible = False
        '
        'ProgressBar2
        '
        Me.ProgressBar2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ProgressBar2.ForeColor = System.Drawing.Color.White
        Me.ProgressBar2.Location = New System.Drawing.Point(481, 307)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(117, 14)
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar2.TabIndex = 1
        Me.ProgressBar2.Visible = False
        '
        'ShowFSW1TriggerEventsLabel
        '
        Me.ShowFSW1TriggerEventsLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ShowFSW1TriggerEventsLabel.ForeColor = System.Drawing.Color.White
        Me.ShowFSW1TriggerEventsLabel.Location = New System.Drawing.Point(48, 296)
        Me.ShowFSW1TriggerEventsLabel.Name = "ShowFSW1TriggerEventsLabel"
        Me.ShowFSW1TriggerEventsLabel.Size = New System.Drawing.Size(510, 23)
        Me.ShowFSW1TriggerEventsLabel.TabIndex = 45
        Me.ShowFSW1TriggerEventsLabel.Text = "Label1"
        Me.ShowFSW1TriggerEventsLabel.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.GroupBox3.Controls.Add(Me.AnalyzeRepair_Button)
        Me.GroupBox3.Controls.Add(Me.analyze_Button)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(3, 187)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(791, 59)
        Me.GroupBox3.TabIndex = 44
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Analyze and Rebuild Files"
        '
        'AnalyzeRepair_Button
        '
        Me.AnalyzeRepair_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.AnalyzeRepair_Button.ForeColor = System.Drawing.Color.White
        Me.AnalyzeRepair_Button.Location = New System.Drawing.Point(235, 19)
        Me.AnalyzeRepair_Button.Name = "AnalyzeRepair_Button"
        Me.AnalyzeRepair_Button.Size = New System.Drawing.Size(193, 23)
        Me.AnalyzeRepair_Button.TabIndex = 20
        Me.AnalyzeRepair_Button.Text = "Rebuild Files"
        Me.AnalyzeRepair_Button.UseVisualStyleBackColor = False
        '
        'analyze_Button
        '
        Me.analyze_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.analyze_Button.ForeColor = System.Drawing.Color.White
        Me.analyze_Button.Location = New System.Drawing.Point(24, 19)
        Me.analyze_Button.Name = "analyze_Button"
        Me.analyze_Button.Size = New System.Drawing.Size(193, 23)
        Me.analyze_Button.TabIndex = 19
        Me.analyze_Button.Text = "Analyze Files"
        Me.analyze_Button.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ProgressBar1.ForeColor = System.Drawing.Color.White
        Me.ProgressBar1.Location = New System.Drawing.Point(481, 279)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(117, 14)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 0
        Me.ProgressBar1.Visible = False
        '
        'Drive_Statistics_GroupBox
        '
        Me.Drive_Statistics_GroupBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Reconnect_Button)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Stats_Drive3_Label)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Stats_Drive2_Label)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Stats_Drive1_Label)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.UpdateStats)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Label3)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Drive2_capacity_PictureBox)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Label12)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Drive2_speed_PictureBox)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Label13)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Drive3_capacity_PictureBox)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Label14)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Drive1_capacity_PictureBox)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Drive3_speed_PictureBox)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Drive1_speed_PictureBox)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Drive1_online_PictureBox)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Label24)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Drive2_online_PictureBox)
        Me.Drive_Statistics_GroupBox.Controls.Add(Me.Drive3_online_PictureBox)
        Me.Drive_Statistics_GroupBox.ForeColor = System.Drawing.Color.White
        Me.Drive_Statistics_GroupBox.Location = New System.Drawing.Point(3, 3)
        Me.Drive_Statistics_GroupBox.Name = "Drive_Statistics_GroupBox"
        Me.Drive_Statistics_GroupBox.Size = New System.Drawing.Size(791, 178)
        Me.Drive_Statistics_GroupBox.TabIndex = 43
        Me.Drive_Statistics_GroupBox.TabStop = False
        Me.Drive_Statistics_GroupBox.Text = "Drive Statistics"
        '
        'Reconnect_Button
        '
        Me.Reconnect_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Reconnect_Button.ForeColor = System.Drawing.Color.White
        Me.Reconnect_Button.Location = New System.Drawing.Point(235, 140)
        Me.Reconnect_Button.Name = "Reconnect_Button"
        Me.Reconnect_Button.Size = New System.Drawing.Size(193, 23)
        Me.Reconnect_Button.TabIndex = 50
        Me.Reconnect_Button.Text = "Reconnect"
        Me.Reconnect_Button.UseVisualStyleBackColor = False
        '
        'Stats_Drive3_Label
        '
        Me.Stats_Drive3_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Stats_Drive3_Label.ForeColor = System.Drawing.Color.White
        Me.Stats_Drive3_Label.Location = New System.Drawing.Point(179, 103)
        Me.Stats_Drive3_Label.Name = "Stats_Drive3_Label"
        Me.Stats_Drive3_Label.Size = New System.Drawing.Size(516, 19)
        Me.Stats_Drive3_Label.TabIndex = 49
        '
        'Stats_Drive2_Label
        '
        Me.Stats_Drive2_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Stats_Drive2_Label.ForeColor = System.Drawing.Color.White
        Me.Stats_Drive2_Label.Location = New System.Drawing.Point(179, 72)
        Me.Stats_Drive2_Label.Name = "Stats_Drive2_Label"
        Me.Stats_Drive2_Label.Size = New System.Drawing.Size(516, 19)
        Me.Stats_Drive2_Label.TabIndex = 48
        '
        'Stats_Drive1_Label
        '
        Me.Stats_Drive1_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Stats_Drive1_Label.ForeColor = System.Drawing.Color.White
        Me.Stats_Drive1_Label.Location = New System.Drawing.Point(179, 44)
        Me.Stats_Drive1_Label.Name = "Stats_Drive1_Label"
        Me.Stats_Drive1_Label.Size = New System.Drawing.Size(516, 19)
        Me.Stats_Drive1_Label.TabIndex = 47
        '
        'UpdateStats
        '
        Me.UpdateStats.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.UpdateStats.ForeColor = System.Drawing.Color.White
        Me.UpdateStats.Location = New System.Drawing.Point(24, 140)
        Me.UpdateStats.Name = "UpdateStats"
        Me.UpdateStats.Size = New System.Drawing.Size(193, 23)
        Me.UpdateStats.TabIndex = 40
        Me.UpdateStats.Text = "Update"
        Me.UpdateStats.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(79, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Online"
        '
        'Drive2_capacity_PictureBox
        '
        Me.Drive2_capacity_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive2_capacity_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Drive2_capacity_PictureBox.Image = CType(resources.GetObject("Drive2_capacity_PictureBox.Image"), System.Drawing.Image)
        Me.Drive2_capacity_PictureBox.Location = New System.Drawing.Point(736, 76)
        Me.Drive2_capacity_PictureBox.Name = "Drive2_capacity_PictureBox"
        Me.Drive2_capacity_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Drive2_capacity_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Drive2_capacity_PictureBox.TabIndex = 39
        Me.Drive2_capacity_PictureBox.TabStop = False
        Me.Drive2_capacity_PictureBox.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(21, 44)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(59, 13)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "Storage 1:"
        '
        'Drive2_speed_PictureBox
        '
        Me.Drive2_speed_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive2_speed_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Drive2_speed_PictureBox.Image = CType(resources.GetObject("Drive2_speed_PictureBox.Image"), System.Drawing.Image)
        Me.Drive2_speed_PictureBox.Location = New System.Drawing.Point(136, 74)
        Me.Drive2_speed_PictureBox.Name = "Drive2_speed_PictureBox"
        Me.Drive2_speed_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Drive2_speed_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Drive2_speed_PictureBox.TabIndex = 38
        Me.Drive2_speed_PictureBox.TabStop = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(21, 104)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(59, 13)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Storage 3:"
        '
        'Drive3_capacity_PictureBox
        '
        Me.Drive3_capacity_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive3_capacity_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Drive3_capacity_PictureBox.Image = CType(resources.GetObject("Drive3_capacity_PictureBox.Image"), System.Drawing.Image)
        Me.Drive3_capacity_PictureBox.Location = New System.Drawing.Point(736, 106)
        Me.Drive3_capacity_PictureBox.Name = "Drive3_capacity_PictureBox"
        Me.Drive3_capacity_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Drive3_capacity_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Drive3_capacity_PictureBox.TabIndex = 37
        Me.Drive3_capacity_PictureBox.TabStop = False
        Me.Drive3_capacity_PictureBox.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(21, 72)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(59, 13)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "Storage 2:"
        '
        'Drive1_capacity_PictureBox
        '
        Me.Drive1_capacity_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive1_capacity_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Drive1_capacity_PictureBox.Image = CType(resources.GetObject("Drive1_capacity_PictureBox.Image"), System.Drawing.Image)
        Me.Drive1_capacity_PictureBox.Location = New System.Drawing.Point(736, 46)
        Me.Drive1_capacity_PictureBox.Name = "Drive1_capacity_PictureBox"
        Me.Drive1_capacity_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Drive1_capacity_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Drive1_capacity_PictureBox.TabIndex = 35
        Me.Drive1_capacity_PictureBox.TabStop = False
        Me.Drive1_capacity_PictureBox.Visible = False
        '
        'Drive3_speed_PictureBox
        '
        Me.Drive3_speed_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive3_speed_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Drive3_speed_PictureBox.Image = CType(resources.GetObject("Drive3_speed_PictureBox.Image"), System.Drawing.Image)
        Me.Drive3_speed_PictureBox.Location = New System.Drawing.Point(136, 104)
        Me.Drive3_speed_PictureBox.Name = "Drive3_speed_PictureBox"
        Me.Drive3_speed_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Drive3_speed_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Drive3_speed_PictureBox.TabIndex = 33
        Me.Drive3_speed_PictureBox.TabStop = False
        '
        'Drive1_speed_PictureBox
        '
        Me.Drive1_speed_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive1_speed_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Drive1_speed_PictureBox.Image = CType(resources.GetObject("Drive1_speed_PictureBox.Image"), System.Drawing.Image)
        Me.Drive1_speed_PictureBox.Location = New System.Drawing.Point(136, 44)
        Me.Drive1_speed_PictureBox.Name = "Drive1_speed_PictureBox"
        Me.Drive1_speed_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Drive1_speed_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Drive1_speed_PictureBox.TabIndex = 31
        Me.Drive1_speed_PictureBox.TabStop = False
        '
        'Drive1_online_PictureBox
        '
        Me.Drive1_online_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive1_online_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Drive1_online_PictureBox.Image = CType(resources.GetObject("Drive1_online_PictureBox.Image"), System.Drawing.Image)
        Me.Drive1_online_PictureBox.Location = New System.Drawing.Point(90, 44)
        Me.Drive1_online_PictureBox.Name = "Drive1_online_PictureBox"
        Me.Drive1_online_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Drive1_online_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Drive1_online_PictureBox.TabIndex = 27
        Me.Drive1_online_PictureBox.TabStop = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.Location = New System.Drawing.Point(124, 22)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(39, 13)
        Me.Label24.TabIndex = 30
        Me.Label24.Text = "Speed"
        '
        'Drive2_online_PictureBox
        '
        Me.Drive2_online_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive2_online_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Drive2_online_PictureBox.Image = CType(resources.GetObject("Drive2_online_PictureBox.Image"), System.Drawing.Image)
        Me.Drive2_online_PictureBox.Location = New System.Drawing.Point(90, 74)
        Me.Drive2_online_PictureBox.Name = "Drive2_online_PictureBox"
        Me.Drive2_online_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Drive2_online_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Drive2_online_PictureBox.TabIndex = 28
        Me.Drive2_online_PictureBox.TabStop = False
        '
        'Drive3_online_PictureBox
        '
        Me.Drive3_online_PictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Drive3_online_PictureBox.ForeColor = System.Drawing.Color.White
        Me.Drive3_online_PictureBox.Image = CType(resources.GetObject("Drive3_online_PictureBox.Image"), System.Drawing.Image)
        Me.Drive3_online_PictureBox.Location = New System.Drawing.Point(90, 104)
        Me.Drive3_online_PictureBox.Name = "Drive3_online_PictureBox"
        Me.Drive3_online_PictureBox.Size = New System.Drawing.Size(16, 16)
        Me.Drive3_online_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Drive3_online_PictureBox.TabIndex = 29
        Me.Drive3_online_PictureBox.TabStop = False
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(478, 257)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(50, 13)
        Me.Label25.TabIndex = 34
        Me.Label25.Text = "Capacity"
        Me.Label25.Visible = False
        '
        'Performance_TabItem
        '
        Me.Performance_TabItem.AttachedControl = Me.SuperTabControlPanel14
        Me.Performance_TabItem.GlobalItem = False
        Me.Performance_TabItem.Image = CType(resources.GetObject("Performance_TabItem.Image"), System.Drawing.Image)
        Me.Performance_TabItem.Name = "Performance_TabItem"
        Me.Performance_TabItem.Text = "Analyze"
        '
        'SuperTabItem1
        '
        Me.SuperTabItem1.AttachedControl = Me.SuperTabControlPanel1
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.Image = CType(resources.GetObject("SuperTabItem1.Image"), System.Drawing.Image)
        Me.SuperTabItem1.Name = "SuperTabItem1"
        Me.SuperTabItem1.Text = "Workspaces"
        '
        'SuperTabControlPanel3
        '
        Me.SuperTabControlPanel3.Controls.Add(Me.ChangeID_GroupBox)
        Me.SuperTabControlPanel3.Controls.Add(Me.GenerateLicense_GroupBox)
        Me.SuperTabControlPanel3.Controls.Add(Me.GroupBox4)
        Me.SuperTabControlPanel3.Controls.Add(Me.GroupBox1)
        Me.SuperTabControlPanel3.Controls.Add(Me.Password_GroupBox)
        Me.SuperTabControlPanel3.Controls.Add(Me.GroupBox2)
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(1147, 700)
        Me.SuperTabControlPanel3.TabIndex = 0
        Me.SuperTabControlPanel3.TabItem = Me.SuperTabItem3
        '
        'ChangeID_GroupBox
        '
        Me.ChangeID_GroupBox.Controls.Add(Me.ChangeIDtemporarilyForTests_Button)
        Me.ChangeID_GroupBox.Controls.Add(Me.resetrestart)
        Me.ChangeID_GroupBox.Location = New System.Drawing.Point(12, 559)
        Me.ChangeID_GroupBox.Name = "ChangeID_GroupBox"
        Me.ChangeID_GroupBox.Size = New System.Drawing.Size(728, 49)
        Me.ChangeID_GroupBox.TabIndex = 66
        Me.ChangeID_GroupBox.TabStop = False
        Me.ChangeID_GroupBox.Text = "Change ID / Reset"
        Me.ChangeID_GroupBox.Visible = False
        '
        'ChangeIDtemporarilyForTests_Button
        '
        Me.ChangeIDtemporarilyForTests_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ChangeIDtemporarilyForTests_Button.ForeColor = System.Drawing.Color.White
        Me.ChangeIDtemporarilyForTests_Button.Location = New System.Drawing.Point(11, 20)
        Me.ChangeIDtemporarilyForTests_Button.Name = "ChangeIDtemporarilyForTests_Button"
        Me.ChangeIDtemporarilyForTests_Button.Size = New System.Drawing.Size(78, 23)
        Me.ChangeIDtemporarilyForTests_Button.TabIndex = 56
        Me.ChangeIDtemporarilyForTests_Button.Text = "Change ID"
        Me.ChangeIDtemporarilyForTests_Button.UseVisualStyleBackColor = False
        '
        'resetrestart
        '
        Me.resetrestart.Location = New System.Drawing.Point(111, 21)
        Me.resetrestart.Name = "resetrestart"
        Me.resetrestart.Size = New System.Drawing.Size(122, 23)
        Me.resetrestart.TabIndex = 65
        Me.resetrestart.Text = "Reset & Restart"
        Me.resetrestart.UseVisualStyleBackColor = True
        '
        'GenerateLicense_GroupBox
        '
        Me.GenerateLicense_GroupBox.Controls.Add(Me.Button6)
        Me.GenerateLicense_GroupBox.Controls.Add(Me.Button2)
        Me.GenerateLicense_GroupBox.Controls.Add(Me.Button1)
        Me.GenerateLicense_GroupBox.Controls.Add(Me.GenerateLicense_free_Button)
        Me.GenerateLicense_GroupBox.Location = New System.Drawing.Point(11, 465)
        Me.GenerateLicense_GroupBox.Name = "GenerateLicense_GroupBox"
        Me.GenerateLicense_GroupBox.Size = New System.Drawing.Size(729, 54)
        Me.GenerateLicense_GroupBox.TabIndex = 64
        Me.GenerateLicense_GroupBox.TabStop = False
        Me.GenerateLicense_GroupBox.Text = "Generate License"
        Me.GenerateLicense_GroupBox.Visible = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Location = New System.Drawing.Point(258, 21)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(78, 23)
        Me.Button6.TabIndex = 55
        Me.Button6.Text = "Enterprise"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(174, 21)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(78, 23)
        Me.Button2.TabIndex = 54
        Me.Button2.Text = "Professional"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(90, 21)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(78, 23)
        Me.Button1.TabIndex = 53
        Me.Button1.Text = "Basic"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'GenerateLicense_free_Button
        '
        Me.GenerateLicense_free_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.GenerateLicense_free_Button.ForeColor = System.Drawing.Color.White
        Me.GenerateLicense_free_Button.Location = New System.Drawing.Point(6, 21)
        Me.GenerateLicense_free_Button.Name = "GenerateLicense_free_Button"
        Me.GenerateLicense_free_Button.Size = New System.Drawing.Size(78, 23)
        Me.GenerateLicense_free_Button.TabIndex = 52
        Me.GenerateLicense_free_Button.Text = "Free"
        Me.GenerateLicense_free_Button.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.GroupBox4.Controls.Add(Me.Button3)
        Me.GroupBox4.Enabled = False
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(11, 376)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(729, 83)
        Me.GroupBox4.TabIndex = 63
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Location based Secutity"
        Me.GroupBox4.Visible = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(112, 30)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(465, 23)
        Me.Button3.TabIndex = 47
        Me.Button3.Text = "Set up Locations and Security Status"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.LinkLabel1)
        Me.GroupBox1.Controls.Add(Me.LicenseStatus)
        Me.GroupBox1.Controls.Add(Me.LicenseButton)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(11, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(729, 83)
        Me.GroupBox1.TabIndex = 62
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "License Key"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.ActiveLinkColor = System.Drawing.Color.AliceBlue
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.LinkLabel1.ForeColor = System.Drawing.Color.White
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel1.Location = New System.Drawing.Point(400, 61)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(177, 13)
        Me.LinkLabel1.TabIndex = 56
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Upgrade here: www.vendor-site.example"
        '
        'LicenseStatus
        '
        Me.LicenseStatus.AutoSize = True
        Me.LicenseStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.LicenseStatus.ForeColor = System.Drawing.Color.White
        Me.LicenseStatus.Location = New System.Drawing.Point(109, 18)
        Me.LicenseStatus.Name = "LicenseStatus"
        Me.LicenseStatus.Size = New System.Drawing.Size(26, 13)
        Me.LicenseStatus.TabIndex = 50
        Me.LicenseStatus.Text = "n.a."
        '
        'LicenseButton
        '
        Me.LicenseButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.LicenseButton.ForeColor = System.Drawing.Color.White
        Me.LicenseButton.Location = New System.Drawing.Point(112, 35)
        Me.LicenseButton.Name = "LicenseButton"
        Me.LicenseButton.Size = New System.Drawing.Size(465, 23)
        Me.LicenseButton.TabIndex = 48
        Me.LicenseButton.Text = "Enter License Key"
        Me.LicenseButton.UseVisualStyleBackColor = False
        '
        'Password_GroupBox
        '
        Me.Password_GroupBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Password_GroupBox.Controls.Add(Me.Password_Button)
        Me.Password_GroupBox.ForeColor = System.Drawing.Color.White
        Me.Password_GroupBox.Location = New System.Drawing.Point(11, 102)
        Me.Password_GroupBox.Name = "Password_GroupBox"
        Me.Password_GroupBox.Size = New System.Drawing.Size(729, 83)
        Me.Password_GroupBox.TabIndex = 60
        Me.Password_GroupBox.TabStop = False
        Me.Password_GroupBox.Text = "Change Client Password"
        '
        'Password_Button
        '
        Me.Password_Button.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Password_Button.ForeColor = System.Drawing.Color.White
        Me.Password_Button.Location = New System.Drawing.Point(112, 30)
        Me.Password_Button.Name = "Password_Button"
        Me.Password_Button.Size = New System.Drawing.Size(465, 23)
        Me.Password_Button.TabIndex = 47
        Me.Password_Button.Text = "Change Client Password"
        Me.Password_Button.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.CheckBox2)
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.AutoSaveCheckOut_CheckBox)
        Me.GroupBox2.Controls.Add(Me.SaveSecuritySettings)
        Me.GroupBox2.Controls.Add(Me.Autologout_TextBox)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.MultiStageAuth_CheckBox)
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(11, 191)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(729, 174)
        Me.GroupBox2.TabIndex = 61
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Security Policies"
        Me.GroupBox2.Visible = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.ForeColor = System.Drawing.Color.White
        Me.CheckBox2.Location = New System.Drawing.Point(249, 85)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(193, 17)
        Me.CheckBox2.TabIndex = 62
        Me.CheckBox2.Text = "Automatic Document Versioning"
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.ForeColor = System.Drawing.Color.White
        Me.CheckBox1.Location = New System.Drawing.Point(12, 108)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(161, 17)
        Me.CheckBox1.TabIndex = 61
        Me.CheckBox1.Text = "Auto-Check-In Documents"
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'AutoSaveCheckOut_CheckBox
        '
        Me.AutoSaveCheckOut_CheckBox.AutoSize = True
        Me.AutoSaveCheckOut_CheckBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.AutoSaveCheckOut_CheckBox.ForeColor = System.Drawing.Color.White
        Me.AutoSaveCheckOut_CheckBox.Location = New System.Drawing.Point(12, 85)
        Me.AutoSaveCheckOut_CheckBox.Name = "AutoSaveCheckOut_CheckBox"
        Me.AutoSaveCheckOut_CheckBox.Size = New System.Drawing.Size(205, 17)
        Me.AutoSaveCheckOut_CheckBox.TabIndex = 60
        Me.AutoSaveCheckOut_CheckBox.Text = "Auto-Save checked out Documents"
        Me.AutoSaveCheckOut_CheckBox.UseVisualStyleBackColor = False
        '
        'SaveSecuritySettings
        '
        Me.SaveSecuritySettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.SaveSecuritySettings.ForeColor = System.Drawing.Color.White
        Me.SaveSecuritySettings.Location = New System.Drawing.Point(112, 145)
        Me.SaveSecuritySettings.Name = "SaveSecuritySettings"
        Me.SaveSecuritySettings.Size = New System.Drawing.Size(465, 23)
        Me.SaveSecuritySettings.TabIndex = 59
        Me.SaveSecuritySettings.Text = "Save Security Level"
        Me.SaveSecuritySettings.UseVisualStyleBackColor = False
        '
        'Autologout_TextBox
        '
        Me.Autologout_TextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Autologout_TextBox.ForeColor = System.Drawing.Color.White
        Me.Autologout_TextBox.Location = New System.Drawing.Point(112, 25)
        Me.Autologout_TextBox.Name = "Autologout_TextBox"
        Me.Autologout_TextBox.Size = New System.Drawing.Size(52, 22)
        Me.Autologout_TextBox.TabIndex = 58
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(165, 28)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(382, 13)
        Me.Label15.TabIndex = 57
        Me.Label15.Text = "minutes of inactivity (Use values between 1 and 60. Leave blank for none)"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(9, 28)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(103, 13)
        Me.Label16.TabIndex = 55
        Me.Label16.Text = "Auto-Logout after "
        '
        'MultiStageAuth_CheckBox
        '
        Me.MultiStageAuth_CheckBox.AutoSize = True
        Me.MultiStageAuth_CheckBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.MultiStageAuth_CheckBox.Checked = True
        Me.MultiStageAuth_CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MultiStageAuth_CheckBox.ForeColor = System.Drawing.Color.White
        Me.MultiStageAuth_CheckBox.Location = New System.Drawing.Point(12, 62)
        Me.MultiStageAuth_CheckBox.Name = "MultiStageAuth_CheckBox"
        Me.MultiStageAuth_CheckBox.Size = New System.Drawing.Size(172, 17)
        Me.MultiStageAuth_CheckBox.TabIndex = 56
        Me.MultiStageAuth_CheckBox.Text = "Multi-Factor Authentication "
        Me.MultiStageAuth_CheckBox.UseVisualStyleBackColor = False
        '
        'SuperTabItem3
        '
        Me.SuperTabItem3.AttachedControl = Me.SuperTabControlPanel3
        Me.SuperTabItem3.GlobalItem = False
        Me.SuperTabItem3.Image = CType(resources.GetObject("SuperTabItem3.Image"), System.Drawing.Image)
        Me.SuperTabItem3.Name = "SuperTabItem3"
        Me.SuperTabItem3.Text = "Setup"
        '
        'SuperTabControlPanel11
        '
        Me.SuperTabControlPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel11.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel11.Name = "SuperTabControlPanel11"
        Me.SuperTabControlPanel11.Size = New System.Drawing.Size(1147, 700)
        Me.SuperTabControlPanel11.TabIndex = 0
        Me.SuperTabControlPanel11.TabItem = Me.SuperTabItemUpgrade
        '
        'SuperTabItemUpgrade
        '
        Me.SuperTabItemUpgrade.AttachedControl = Me.SuperTabControlPanel11
        Me.SuperTabItemUpgrade.GlobalItem = False
        Me.SuperTabItemUpgrade.Image = CType(resources.GetObject("SuperTabItemUpgrade.Image"), System.Drawing.Image)
        Me.SuperTabItemUpgrade.Name = "SuperTabItemUpgrade"
        Me.SuperTabItemUpgrade.Text = "Upgrade"
        '
        'SuperTabControlPanel12
        '
        Me.SuperTabControlPanel12.Controls.Add(Me.Label7)
        Me.SuperTabControlPanel12.Controls.Add(Me.Label1)
        Me.SuperTabControlPanel12.Controls.Add(Me.PictureBoxMD5)
        Me.SuperTabControlPanel12.Controls.Add(Me.PictureBox_NukeFile)
        Me.SuperTabControlPanel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel12.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel12.Name = "SuperTabControlPanel12"
        Me.SuperTabControlPanel12.Size = New System.Drawing.Size(1147, 700)
        Me.SuperTabControlPanel12.TabIndex = 0
        Me.SuperTabControlPanel12.TabItem = Me.SuperTabItemTools
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(224, 177)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 53)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Drag and Drop a File here to calculate the MD5 Checksum"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(38, 177)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 53)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Drag and Drop Files here to delete them and make them unrecoverable"
        '
        'PictureBoxMD5
        '
        Me.PictureBoxMD5.Image = CType(resources.GetObject("PictureBoxMD5.Image"), System.Drawing.Image)
        Me.PictureBoxMD5.Location = New System.Drawing.Point(224, 26)
        Me.PictureBoxMD5.Name = "PictureBoxMD5"
        Me.PictureBoxMD5.Size = New System.Drawing.Size(128, 128)
        Me.PictureBoxMD5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxMD5.TabIndex = 1
        Me.PictureBoxMD5.TabStop = False
        '
        'PictureBox_NukeFile
        '
        Me.PictureBox_NukeFile.Image = CType(resources.GetObject("PictureBox_NukeFile.Image"), System.Drawing.Image)
        Me.PictureBox_NukeFile.Location = New System.Drawing.Point(38, 26)
        Me.PictureBox_NukeFile.Name = "PictureBox_NukeFile"
        Me.PictureBox_NukeFile.Size = New System.Drawing.Size(128, 128)
        Me.PictureBox_NukeFile.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_NukeFile.TabIndex = 0
        Me.PictureBox_NukeFile.TabStop = False
        '
        'SuperTabItemTools
        '
        Me.SuperTabItemTools.AttachedControl = Me.SuperTabControlPanel12
        Me.SuperTabItemTools.GlobalItem = False
        Me.SuperTabItemTools.Image = CType(resources.GetObject("SuperTabItemTools.Image"), System.Drawing.Image)
        Me.SuperTabItemTools.Name = "SuperTabItemTools"
        Me.SuperTabItemTools.Text = "Tools"
        '
        'SuperTabControlPanel5
        '
        Me.SuperTabControlPanel5.Controls.Add(Me.PictureBox11)
        Me.SuperTabControlPanel5.Controls.Add(Me.WhatIsSpecial_Label)
        Me.SuperTabControlPanel5.Controls.Add(Me.PictureBox10)
        Me.SuperTabControlPanel5.Controls.Add(Me.ThisVersion_label)
        Me.SuperTabControlPanel5.Controls.Add(Me.CaltaTor_LinkLabel)
        Me.SuperTabControlPanel5.Controls.Add(Me.AboutLabel)
        Me.SuperTabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel5.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel5.Name = "SuperTabControlPanel5"
        Me.SuperTabControlPanel5.Size = New System.Drawing.Size(1147, 700)
        Me.SuperTabControlPanel5.TabIndex = 0
        Me.SuperTabControlPanel5.TabItem = Me.SuperTabItemHelp
        '
        'PictureBox11
        '
        Me.PictureBox11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox11.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.PictureBox11.ForeColor = System.Drawing.Color.White
        Me.PictureBox11.Image = CType(resources.GetObject("PictureBox11.Image"), System.Drawing.Image)
        Me.PictureBox11.Location = New System.Drawing.Point(36, 621)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(261, 64)
        Me.PictureBox11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox11.TabIndex = 58
        Me.PictureBox11.TabStop = False
        '
        'WhatIsSpecial_Label
        '
        Me.WhatIsSpecial_Label.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.WhatIsSpecial_Label.ForeColor = System.Drawing.Color.White
        Me.WhatIsSpecial_Label.Location = New System.Drawing.Point(540, 234)
        Me.WhatIsSpecial_Label.Name = "WhatIsSpecial_Label"
        Me.WhatIsSpecial_Label.Size = New System.Drawing.Size(604, 398)
        Me.WhatIsSpecial_Label.TabIndex = 59
        Me.WhatIsSpecial_Label.Text = resources.GetString("WhatIsSpecial_Label.Text")
        '
        'PictureBox10
        '
        Me.PictureBox10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox10.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.PictureBox10.ForeColor = System.Drawing.Color.White
        Me.PictureBox10.Image = CType(resources.GetObject("PictureBox10.Image"), System.Drawing.Image)
        Me.PictureBox10.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(1147, 212)
        Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox10.TabIndex = 57
        Me.PictureBox10.TabStop = False
        '
        'ThisVersion_label
        '
        Me.ThisVersion_label.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ThisVersion_label.ForeColor = System.Drawing.Color.White
        Me.ThisVersion_label.Location = New System.Drawing.Point(33, 419)
        Me.ThisVersion_label.Name = "ThisVersion_label"
        Me.ThisVersion_label.Size = New System.Drawing.Size(467, 105)
        Me.ThisVersion_label.TabIndex = 56
        Me.ThisVersion_label.Text = "CaltaTor®"
        '
        'CaltaTor_LinkLabel
        '
        Me.CaltaTor_LinkLabel.ActiveLinkColor = System.Drawing.Color.AliceBlue
        Me.CaltaTor_LinkLabel.AutoSize = True
        Me.CaltaTor_LinkLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.CaltaTor_LinkLabel.ForeColor = System.Drawing.Color.White
        Me.CaltaTor_LinkLabel.LinkColor = System.Drawing.Color.Green
        Me.CaltaTor_LinkLabel.Location = New System.Drawing.Point(33, 230)
        Me.CaltaTor_LinkLabel.Name = "CaltaTor_LinkLabel"
        Me.CaltaTor_LinkLabel.Size = New System.Drawing.Size(100, 13)
        Me.CaltaTor_LinkLabel.TabIndex = 55
        Me.CaltaTor_LinkLabel.TabStop = True
        Me.CaltaTor_LinkLabel.Text = "www.vendor-site.example"
        '
        'AboutLabel
        '
        Me.AboutLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.AboutLabel.ForeColor = System.Drawing.Color.White
        Me.AboutLabel.Location = New System.Drawing.Point(33, 259)
        Me.AboutLabel.Name = "AboutLabel"
        Me.AboutLabel.Size = New System.Drawing.Size(467, 138)
        Me.AboutLabel.TabIndex = 54
        Me.AboutLabel.Text = "CaltaTor®"
        '
        'SuperTabItemHelp
        '
        Me.SuperTabItemHelp.AttachedControl = Me.SuperTabControlPanel5
        Me.SuperTabItemHelp.GlobalItem = False
        Me.SuperTabItemHelp.Image = CType(resources.GetObject("SuperTabItemHelp.Image"), System.Drawing.Image)
        Me.SuperTabItemHelp.Name = "SuperTabItemHelp"
        Me.SuperTabItemHelp.Text = "Help"
        '
        'SuperTabControlPanel4
        '
        Me.SuperTabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel4.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel4.Name = "SuperTabControlPanel4"
        Me.SuperTabControlPanel4.Size = New System.Drawing.Size(1147, 700)
        Me.SuperTabControlPanel4.TabIndex = 0
        Me.SuperTabControlPanel4.TabItem = Me.SuperTabItemLock
        '
        'SuperTabItemLock
        '
        Me.SuperTabItemLock.AttachedControl = Me.SuperTabControlPanel4
        Me.SuperTabItemLock.GlobalItem = False
        Me.SuperTabItemLock.Image = CType(resources.GetObject("SuperTabItemLock.Image"), System.Drawing.Image)
        Me.SuperTabItemLock.Name = "SuperTabItemLock"
        Me.SuperTabItemLock.Text = "Lock"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ImageList_Tab
        '
        Me.ImageList_Tab.ImageStream = CType(resources.GetObject("ImageList_Tab.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_Tab.TransparentColor = System.Drawing.Color.White
        Me.ImageList_Tab.Images.SetKeyName(0, "document_gear.png")
        Me.ImageList_Tab.Images.SetKeyName(1, "documents_exchange.png")
        Me.ImageList_Tab.Images.SetKeyName(2, "folder_lock.png")
        Me.ImageList_Tab.Images.SetKeyName(3, "gear.png")
        Me.ImageList_Tab.Images.SetKeyName(4, "help.png")
        Me.ImageList_Tab.Images.SetKeyName(5, "lock2.png")
        Me.ImageList_Tab.Images.SetKeyName(6, "users.png")
        Me.ImageList_Tab.Images.SetKeyName(7, "window_equalizer.png")
        Me.ImageList_Tab.Images.SetKeyName(8, "trafficlight_on.png")
        Me.ImageList_Tab.Images.SetKeyName(9, "Data-Information.png")
        Me.ImageList_Tab.Images.SetKeyName(10, "Customer.png")
        Me.ImageList_Tab.Images.SetKeyName(11, "Branch-Engineering.png")
        Me.ImageList_Tab.Images.SetKeyName(12, "Data-Disk.png")
        Me.ImageList_Tab.Images.SetKeyName(13, "Light-Bulb.png")
        Me.ImageList_Tab.Images.SetKeyName(14, "Lock(1).png")
        Me.ImageList_Tab.Images.SetKeyName(15, "Meter-02.png")
        Me.ImageList_Tab.Images.SetKeyName(16, "Radar.png")
        Me.ImageList_Tab.Images.SetKeyName(17, "Certificate.png")
        '
        'ContextMenuStrip_Directory
        '
        Me.ContextMenuStrip_Directory.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddFolder, Me.RenameDirectoryToolStripMenuItem1, Me.CutFolder_ToolStripMenuItem, Me.PasteFolder_ToolStripMenuItem, Me.DropFolderToDesktop, Me.ToolStripSeparator4, Me.Directory_Delete_ToolStripMenuItem})
        Me.ContextMenuStrip_Directory.Name = "ContextMenuStrip_Filename"
        Me.ContextMenuStrip_Directory.Size = New System.Drawing.Size(161, 142)
        '
        'AddFolder
        '
        Me.AddFolder.Name = "AddFolder"
        Me.AddFolder.Size = New System.Drawing.Size(160, 22)
        Me.AddFolder.Text = "Add a Directory"
        '
        'RenameDirectoryToolStripMenuItem1
        '
        Me.RenameDirectoryToolStripMenuItem1.Name = "RenameDirectoryToolStripMenuItem1"
        Me.RenameDirectoryToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.RenameDirectoryToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.RenameDirectoryToolStripMenuItem1.Text = "Rename"
        '
        'CutFolder_ToolStripMenuItem
        '
        Me.CutFolder_ToolStripMenuItem.Name = "CutFolder_ToolStripMenuItem"
        Me.CutFolder_ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.CutFolder_ToolStripMenuItem.Text = "Cut"
        '
        'PasteFolder_ToolStripMenuItem
        '
        Me.PasteFolder_ToolStripMenuItem.Name = "PasteFolder_ToolStripMenuItem"
        Me.PasteFolder_ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.PasteFolder_ToolStripMenuItem.Text = "Paste"
        '
        'DropFolderToDesktop
        '
        Me.DropFolderToDesktop.Name = "DropFolderToDesktop"
        Me.DropFolderToDesktop.Size = New System.Drawing.Size(160, 22)
        Me.DropFolderToDesktop.Text = "Drop to Desktop"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(157, 6)
        '
        'Directory_Delete_ToolStripMenuItem
        '
        Me.Directory_Delete_ToolStripMenuItem.Name = "Directory_Delete_ToolStripMenuItem"
        Me.Directory_Delete_ToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.Directory_Delete_ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.Directory_Delete_ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.Directory_Delete_ToolStripMenuItem.Text = "Delete"
        '
        'ContextMenuStrip_Filename
        '
        Me.ContextMenuStrip_Filename.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip_Filename.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckInToolStripMenuItem, Me.CheckOutToolStripMenuItem, Me.CheckOutCancelToolStripMenuItem, Me.DesktopToolStripMenuItem, Me.ToolStripSeparator2, Me.CheckConsistency_ToolStripMenuItem, Me.ToolStripSeparator1, Me.DuplicateMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.RenameToolStripMenuItem, Me.ToolStripSeparator3, Me.FileHistory_ToolStripMenuItem, Me.ToolStripSeparator5, Me.Offload_ToolStripMenuItem, Me.ToolStripSeparator6, Me.DeleteToolStripMenuItem})
        Me.ContextMenuStrip_Filename.Name = "ContextMenuStrip_Filename"
        Me.ContextMenuStrip_Filename.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ContextMenuStrip_Filename.Size = New System.Drawing.Size(225, 298)
        '
        'CheckInToolStripMenuItem
        '
        Me.CheckInToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.CheckInToolStripMenuItem.Name = "CheckInToolStripMenuItem"
        Me.CheckInToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.CheckInToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.CheckInToolStripMenuItem.Text = "Check-In"
        '
        'CheckOutToolStripMenuItem
        '
        Me.CheckOutToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.CheckOutToolStripMenuItem.Name = "CheckOutToolStripMenuItem"
        Me.CheckOutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.CheckOutToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.CheckOutToolStripMenuItem.Text = "Check-Out"
        '
        'CheckOutCancelToolStripMenuItem
        '
        Me.CheckOutCancelToolStripMenuItem.Name = "CheckOutCancelToolStripMenuItem"
        Me.CheckOutCancelToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.CheckOutCancelToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.CheckOutCancelToolStripMenuItem.Text = "Cancel Check-Out "
        '
        'DesktopToolStripMenuItem
        '
        Me.DesktopToolStripMenuItem.Name = "DesktopToolStripMenuItem"
        Me.DesktopToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.DesktopToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.DesktopToolStripMenuItem.Text = "Drop to Desktop"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(221, 6)
        '
        'CheckConsistency_ToolStripMenuItem
        '
        Me.CheckConsistency_ToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.CheckConsistency_ToolStripMenuItem.Name = "CheckConsistency_ToolStripMenuItem"
        Me.CheckConsistency_ToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.CheckConsistency_ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.CheckConsistency_ToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.CheckConsistency_ToolStripMenuItem.Text = "Analyze and Rebuild"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(221, 6)
        '
        'DuplicateMenuItem
        '
        Me.DuplicateMenuItem.Name = "DuplicateMenuItem"
        Me.DuplicateMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.DuplicateMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.DuplicateMenuItem.Text = "Duplicate File"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(221, 6)
        '
        'FileHistory_ToolStripMenuItem
        '
        Me.FileHistory_ToolStripMenuItem.Name = "FileHistory_ToolStripMenuItem"
        Me.FileHistory_ToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.FileHistory_ToolStripMenuItem.Text = "File History"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(221, 6)
        '
        'Offload_ToolStripMenuItem
        '
        Me.Offload_ToolStripMenuItem.Name = "Offload_ToolStripMenuItem"
        Me.Offload_ToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.Offload_ToolStripMenuItem.Text = "Share Download Link"
        Me.Offload_ToolStripMenuItem.ToolTipText = "Offload files to the web for sharing. You get a download URL that can easily be " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "shared wi" & _
            "th users not on CaltaTor and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "users who are not a member of your workspace. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(221, 6)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ImageList_Status
        '
        Me.ImageList_Status.ImageStream = CType(resources.GetObject("ImageList_Status.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_Status.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_Status.Images.SetKeyName(0, "data_green.png")
        Me.ImageList_Status.Images.SetKeyName(1, "data_red.png")
        Me.ImageList_Status.Images.SetKeyName(2, "data_yellow.png")
        Me.ImageList_Status.Images.SetKeyName(3, "bullet_ball_glass_green.png")
        Me.ImageList_Status.Images.SetKeyName(4, "bullet_ball_glass_yellow.png")
        Me.ImageList_Status.Images.SetKeyName(5, "bullet_ball_glass_red.png")
        Me.ImageList_Status.Images.SetKeyName(6, "bullet_ball_glass_grey.png")
        Me.ImageList_Status.Images.SetKeyName(7, "folder_error.png")
        '
        'Timer_Search
        '
        Me.Timer_Search.Enabled = True
        Me.Timer_Search.Interval = 2000
        '
        'FileSystemWatcher2
        '
        Me.FileSystemWatcher2.EnableRaisingEvents = True
        Me.FileSystemWatcher2.SynchronizingObject = Me
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.IncludeSubdirectories = True
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'Sync_Timer
        '
        Me.Sync_Timer.Enabled = True
        Me.Sync_Timer.Interval = 1000
        '
        'Form_CaltaTor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1160, 700)
        Me.Controls.Add(Me.SuperTabControl1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_CaltaTor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "(Text see Code)"
        CType(Me.Workspace_TabControlDevComp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Workspace_TabControlDevComp.ResumeLayout(False)
        Me.superTabControlPanel8.ResumeLayout(False)
        Me.superTabControlPanel10.ResumeLayout(False)
        Me.superTabControlPanel9.ResumeLayout(False)
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl1.ResumeLayout(False)
        Me.SuperTabControlPanel1.ResumeLayout(False)
        CType(Me.SuperTabControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl3.ResumeLayout(False)
        Me.SuperTabControlPanel16.ResumeLayout(False)
        Me.SuperTabControlPanel6.ResumeLayout(False)
        Me.SplitContainerFiles.Panel1.ResumeLayout(False)
        Me.SplitContainerFiles.Panel1.PerformLayout()
        Me.SplitContainerFiles.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerFiles.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.MessageGroupBox.ResumeLayout(False)
        CType(Me.Dashboard_speed_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dashboard_capacity_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dashboard_online_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FileDetails_GroupBox.ResumeLayout(False)
        Me.FileDetails_GroupBox.PerformLayout()
        CType(Me.DriveStatusGlobalWarning_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Status_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_UserActivated.ResumeLayout(False)
        Me.Panel_UserActivated.PerformLayout()
        CType(Me.UserActivated_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl_Files.ResumeLayout(False)
        Me.TabPageAllFiles.ResumeLayout(False)
        Me.TabPageAllFiles.PerformLayout()
        Me.TabPageFilesCheckedOut.ResumeLayout(False)
        Me.ContextMenuStrip_FilesCheckedOut.ResumeLayout(False)
        Me.TabPageSearch.ResumeLayout(False)
        Me.TabPageSearch.PerformLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel7.ResumeLayout(False)
        Me.Sync_Panel.ResumeLayout(False)
        Me.Sync_Panel.PerformLayout()
        Me.SuperTabControlPanel15.ResumeLayout(False)
        Me.GroupBox_UserAudit.ResumeLayout(False)
        Me.SuperTabControlPanel14.ResumeLayout(False)
        Me.SuperTabControlPanel14.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.Drive_Statistics_GroupBox.ResumeLayout(False)
        Me.Drive_Statistics_GroupBox.PerformLayout()
        CType(Me.Drive2_capacity_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Drive2_speed_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Drive3_capacity_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Drive1_capacity_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Drive3_speed_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Drive1_speed_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Drive1_online_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Drive2_online_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Drive3_online_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel3.ResumeLayout(False)
        Me.ChangeID_GroupBox.ResumeLayout(False)
        Me.GenerateLicense_GroupBox.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Password_GroupBox.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.SuperTabControlPanel12.ResumeLayout(False)
        Me.SuperTabControlPanel12.PerformLayout()
        CType(Me.PictureBoxMD5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_NukeFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel5.ResumeLayout(False)
        Me.SuperTabControlPanel5.PerformLayout()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip_Directory.ResumeLayout(False)
        Me.ContextMenuStrip_Filename.ResumeLayout(False)
        CType(Me.FileSystemWatcher2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Setup_Workspace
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Setup_Workspace))
        Me.TeamFunctions_GroupBox = New System.Windows.Forms.GroupBox()
        Me.TeamFunctionsEnabledRadioButton = New System.Windows.Forms.RadioButton()
        Me.TeamFunctionsDisabledRadioButton = New System.Windows.Forms.RadioButton()
        Me.SetupAdvanced_GroupBox = New System.Windows.Forms.GroupBox()
        Me.CaltaTor_Drive1_Label = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GetDrive3_Button = New System.Windows.Forms.Button()
        Me.GetDrive1_Button = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CaltaTor_Drive2_Label = New System.Windows.Forms.Label()
        Me.GetDrive2_Button = New System.Windows.Forms.Button()
        Me.CaltaTor_Drive3_Label = New System.Windows.Forms.Label()
        Me.UsermanagementGroupBox = New System.Windows.Forms.GroupBox()
        Me.UserManagementAdvancedRadioButton = New System.Windows.Forms.RadioButton()
        Me.UserManagementSimpleRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CaltaTor_TempDrive_Label = New System.Windows.Forms.Label()
        Me.GetTempDrive_Button = New System.Windows.Forms.Button()
        Me.SFTP_UseLocalCache_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SFTPUser_TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.SFTPUser_TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SFTPUser_TextBox1 = New System.Windows.Forms.TextBox()
        Me.SFTPPassword_TextBox3 = New System.Windows.Forms.TextBox()
        Me.SFTPPassword_TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SFTPPassword_TextBox1 = New System.Windows.Forms.TextBox()
        Me.SFTPPort_TextBox2 = New System.Windows.Forms.MaskedTextBox()
        Me.SFTPPort_TextBox3 = New System.Windows.Forms.MaskedTextBox()
        Me.SFTPPort_TextBox1 = New System.Windows.Forms.MaskedTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SFTPIP_TextBox3 = New System.Windows.Forms.MaskedTextBox()
        Me.SFTPIP_TextBox2 = New System.Windows.Forms.MaskedTextBox()
        Me.SFTPIP_TextBox1 = New System.Windows.Forms.MaskedTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.WorkspaceName_Label = New System.Windows.Forms.Label()
        Me.Workspace_Name_Label = New System.Windows.Forms.Label()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_Save = New System.Windows.Forms.Button()
        Me.SFTP_Root_Label = New System.Windows.Forms.Label()
        Me.expertTabControl = New System.Windows.Forms.TabControl()
        Me.TabPage_simplesetup = New System.Windows.Forms.TabPage()
        Me.SimpleDrive_Label = New System.Windows.Forms.Label()
        Me.Select_SimpleDrive_Button = New System.Windows.Forms.Button()
        Me.TabPage_expertsetup = New System.Windows.Forms.TabPage()
        Me.SetupUpgradeLinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.TabControl_storagetype = New System.Windows.Forms.TabControl()
        Me.TabPage_Windows = New System.Windows.Forms.TabPage()
        Me.TabPage_SFTP = New System.Windows.Forms.TabPage()
        Me.TabPage_caltator = New System.Windows.Forms.TabPage()
        Me.TextBox_StorageLicense = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TeamFunctions_GroupBox.SuspendLayout()
        Me.SetupAdvanced_GroupBox.SuspendLayout()
        Me.UsermanagementGroupBox.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.expertTabControl.SuspendLayout()
        Me.TabPage_simplesetup.SuspendLayout()
        Me.TabPage_expertsetup.SuspendLayout()
        Me.TabControl_storagetype.SuspendLayout()
        Me.TabPage_Windows.SuspendLayout()
        Me.TabPage_SFTP.SuspendLayout()
        Me.TabPage_caltator.SuspendLayout()
        Me.SuspendLayout()
        '
        'TeamFunctions_GroupBox
        '
        Me.TeamFunctions_GroupBox.Controls.Add(Me.TeamFunctionsEnabledRadioButton)
        Me.TeamFunctions_GroupBox.Controls.Add(Me.TeamFunctionsDisabledRadioButton)
        Me.TeamFunctions_GroupBox.Location = New System.Drawing.Point(12, 323)
        Me.TeamFunctions_GroupBox.Name = "TeamFunctions_GroupBox"
        Me.TeamFunctions_GroupBox.Size = New System.Drawing.Size(416, 86)
        Me.TeamFunctions_GroupBox.TabIndex = 68
        Me.TeamFunctions_GroupBox.TabStop = False
        Me.TeamFunctions_GroupBox.Text = "Team Functions"
        '
        'TeamFunctionsEnabledRadioButton
        '
        Me.TeamFunctionsEnabledRadioButton.AutoSize = True
        Me.TeamFunctionsEnabledRadioButton.Location = New System.Drawing.Point(12, 53)
        Me.TeamFunctionsEnabledRadioButton.Name = "TeamFunctionsEnabledRadioButton"
        Me.TeamFunctionsEnabledRadioButton.Size = New System.Drawing.Size(295, 17)
        Me.TeamFunctionsEnabledRadioButton.TabIndex = 1
        Me.TeamFunctionsEnabledRadioButton.Text = "Enabled (share your data with others, manage user rights)"
        Me.TeamFunctionsEnabledRadioButton.UseVisualStyleBackColor = True
        '
        'TeamFunctionsDisabledRadioButton
        '
        Me.TeamFunctionsDisabledRadioButton.AutoSize = True
        Me.TeamFunctionsDisabledRadioButton.Checked = True
        Me.TeamFunctionsDisabledRadioButton.Location = New System.Drawing.Point(12, 30)
        Me.TeamFunctionsDisabledRadioButton.Name = "TeamFunctionsDisabledRadioButton"
        Me.TeamFunctionsDisabledRadioButton.Size = New System.Drawing.Size(333, 17)
        Me.TeamFunctionsDisabledRadioButton.TabIndex = 0
        Me.TeamFunctionsDisabledRadioButton.TabStop = True
        Me.TeamFunctionsDisabledRadioButton.Text = "Disabled (I access this workspace only with a personal password)"
        Me.TeamFunctionsDisabledRadioButton.UseVisualStyleBackColor = True
        '
        'SetupAdvanced_GroupBox
        '
        Me.SetupAdvanced_GroupBox.Controls.Add(Me.CaltaTor_Drive1_Label)
        Me.SetupAdvanced_GroupBox.Controls.Add(Me.Label23)
        Me.SetupAdvanced_GroupBox.Controls.Add(Me.GetDrive3_Button)
        Me.SetupAdvanced_GroupBox.Controls.Add(Me.GetDrive1_Button)
        Me.SetupAdvanced_GroupBox.Controls.Add(Me.Label22)
        Me.SetupAdvanced_GroupBox.Controls.Add(Me.Label21)
        Me.SetupAdvanced_GroupBox.Controls.Add(Me.CaltaTor_Drive2_Label)
        Me.SetupAdvanced_GroupBox.Controls.Add(Me.GetDrive2_Button)
        Me.SetupAdvanced_GroupBox.Controls.Add(Me.CaltaTor_Drive3_Label)
        Me.SetupAdvanced_GroupBox.Location = New System.Drawing.Point(6, 15)
        Me.SetupAdvanced_GroupBox.Name = "SetupAdvanced_GroupBox"
        Me.SetupAdvanced_GroupBox.Size = New System.Drawing.Size(857, 122)
        Me.SetupAdvanced_GroupBox.TabIndex = 64
        Me.SetupAdvanced_GroupBox.TabStop = False
        Me.SetupAdvanced_GroupBox.Text = "Select 3 storage loctions "
        '
        'CaltaTor_Drive1_Label
        '
        Me.CaltaTor_Drive1_Label.BackColor = System.Drawing.Color.Silver
        Me.CaltaTor_Drive1_Label.Location = New System.Drawing.Point(68, 30)
        Me.CaltaTor_Drive1_Label.Name = "CaltaTor_Drive1_Label"
        Me.CaltaTor_Drive1_Label.Size = New System.Drawing.Size(653, 19)
        Me.CaltaTor_Drive1_Label.TabIndex = 46
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(9, 30)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(44, 13)
        Me.Label23.TabIndex = 43
        Me.Label23.Text = "Drive 1:"
        '
        'GetDrive3_Button
        '
        Me.GetDrive3_Button.Location = New System.Drawing.Point(727, 83)
        Me.GetDrive3_Button.Name = "GetDrive3_Button"
        Me.GetDrive3_Button.Size = New System.Drawing.Size(124, 22)
        Me.GetDrive3_Button.TabIndex = 51
        Me.GetDrive3_Button.Text = "Choose Folder 3"
        Me.GetDrive3_Button.UseVisualStyleBackColor = True
        '
        'GetDrive1_Button
        '
        Me.GetDrive1_Button.Location = New System.Drawing.Point(727, 27)
        Me.GetDrive1_Button.Name = "GetDrive1_Button"
        Me.GetDrive1_Button.Size = New System.Drawing.Size(124, 22)
        Me.GetDrive1_Button.TabIndex = 49
        Me.GetDrive1_Button.Text = "Choose Folder 1"
        Me.GetDrive1_Button.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(9, 86)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(44, 13)
        Me.Label22.TabIndex = 44
        Me.Label22.Text = "Drive 3:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(9, 58)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(44, 13)
        Me.Label21.TabIndex = 45
        Me.Label21.Text = "Drive 2:"
        '
        'CaltaTor_Drive2_Label
        '
        Me.CaltaTor_Drive2_Label.BackColor = System.Drawing.Color.Silver
        Me.CaltaTor_Drive2_Label.Location = New System.Drawing.Point(68, 58)
        Me.CaltaTor_Drive2_Label.Name = "CaltaTor_Drive2_Label"
        Me.CaltaTor_Drive2_Label.Size = New System.Drawing.Size(653, 19)
        Me.CaltaTor_Drive2_Label.TabIndex = 47
        '
        'GetDrive2_Button
        '
        Me.GetDrive2_Button.Location = New System.Drawing.Point(727, 55)
        Me.GetDrive2_Button.Name = "GetDrive2_Button"
        Me.GetDrive2_Button.Size = New System.Drawing.Size(124, 22)
        Me.GetDrive2_Button.TabIndex = 50
        Me.GetDrive2_Button.Text = "Choose Folder 2"
        Me.GetDrive2_Button.UseVisualStyleBackColor = True
        '
        'CaltaTor_Drive3_Label
        '
        Me.CaltaTor_Drive3_Label.BackColor = System.Drawing.Color.Silver
        Me.CaltaTor_Drive3_Label.Location = New System.Drawing.Point(68, 86)
        Me.CaltaTor_Drive3_Label.Name = "CaltaTor_Drive3_Label"
        Me.CaltaTor_Drive3_Label.Size = New System.Drawing.Size(653, 19)
        Me.CaltaTor_Drive3_Label.TabIndex = 48
        '
        'UsermanagementGroupBox
        '
        Me.UsermanagementGroupBox.Controls.Add(Me.UserManagementAdvancedRadioButton)
        Me.UsermanagementGroupBox.Controls.Add(Me.UserManagementSimpleRadioButton)
        Me.UsermanagementGroupBox.Enabled = False
        Me.UsermanagementGroupBox.Location = New System.Drawing.Point(732, 3)
        Me.UsermanagementGroupBox.Name = "UsermanagementGroupBox"
        Me.UsermanagementGroupBox.Size = New System.Drawing.Size(690, 41)
        Me.UsermanagementGroupBox.TabIndex = 67
        Me.UsermanagementGroupBox.TabStop = False
        Me.UsermanagementGroupBox.Text = "User Management"
        Me.UsermanagementGroupBox.Visible = False
        '
        'UserManagementAdvancedRadioButton
        '
        Me.UserManagementAdvancedRadioButton.AutoSize = True
        Me.UserManagementAdvancedRadioButton.Checked = True
        Me.UserManagementAdvancedRadioButton.Location = New System.Drawing.Point(115, 15)
        Me.UserManagementAdvancedRadioButton.Name = "UserManagementAdvancedRadioButton"
        Me.UserManagementAdvancedRadioButton.Size = New System.Drawing.Size(234, 17)
        Me.UserManagementAdvancedRadioButton.TabIndex = 1
        Me.UserManagementAdvancedRadioButton.TabStop = True
        Me.UserManagementAdvancedRadioButton.Text = "Advanced (Users must be cleared by Admin)"
        Me.UserManagementAdvancedRadioButton.UseVisualStyleBackColor = True
        '
        'UserManagementSimpleRadioButton
        '
        Me.UserManagementSimpleRadioButton.AutoSize = True
        Me.UserManagementSimpleRadioButton.Location = New System.Drawing.Point(12, 15)
        Me.UserManagementSimpleRadioButton.Name = "UserManagementSimpleRadioButton"
        Me.UserManagementSimpleRadioButton.Size = New System.Drawing.Size(56, 17)
        Me.UserManagementSimpleRadioButton.TabIndex = 0
        Me.UserManagementSimpleRadioButton.Text = "Simple"
        Me.UserManagementSimpleRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CaltaTor_TempDrive_Label)
        Me.GroupBox5.Controls.Add(Me.GetTempDrive_Button)
        Me.GroupBox5.Location = New System.Drawing.Point(665, 18)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(690, 60)
        Me.GroupBox5.TabIndex = 67
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Secure temporary Directory"
        Me.GroupBox5.Visible = False
        '
        'CaltaTor_TempDrive_Label
        '
        Me.CaltaTor_TempDrive_Label.BackColor = System.Drawing.Color.Silver
        Me.CaltaTor_TempDrive_Label.Location = New System.Drawing.Point(68, 29)
        Me.CaltaTor_TempDrive_Label.Name = "CaltaTor_TempDrive_Label"
        Me.CaltaTor_TempDrive_Label.Size = New System.Drawing.Size(464, 18)
        Me.CaltaTor_TempDrive_Label.TabIndex = 52
        '
        'GetTempDrive_Button
        '
        Me.GetTempDrive_Button.Location = New System.Drawing.Point(546, 24)
        Me.GetTempDrive_Button.Name = "GetTempDrive_Button"
        Me.GetTempDrive_Button.Size = New System.Drawing.Size(124, 22)
        Me.GetTempDrive_Button.TabIndex = 53
        Me.GetTempDrive_Button.Text = "Set Directory"
        Me.GetTempDrive_Button.UseVisualStyleBackColor = True
        '
        'SFTP_UseLocalCache_CheckBox
        '
        Me.SFTP_UseLocalCache_CheckBox.AutoSize = True
        Me.SFTP_UseLocalCache_CheckBox.Location = New System.Drawing.Point(437, 333)
        Me.SFTP_UseLocalCache_CheckBox.Name = "SFTP_UseLocalCache_CheckBox"
        Me.SFTP_UseLocalCache_CheckBox.Size = New System.Drawing.Size(76, 17)
        Me.SFTP_UseLocalCache_CheckBox.TabIndex = 74
        Me.SFTP_UseLocalCache_CheckBox.Text = "Offline use"
        Me.SFTP_UseLocalCache_CheckBox.UseVisualStyleBackColor = True
        Me.SFTP_UseLocalCache_CheckBox.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(265, 89)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(41, 13)
        Me.Label12.TabIndex = 73
        Me.Label12.Text = "User 3:"
        '
        'SFTPUser_TextBox3
        '
        Me.SFTPUser_TextBox3.Location = New System.Drawing.Point(312, 86)
        Me.SFTPUser_TextBox3.Name = "SFTPUser_TextBox3"
        Me.SFTPUser_TextBox3.Size = New System.Drawing.Size(103, 20)
        Me.SFTPUser_TextBox3.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(265, 61)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(41, 13)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "User 2:"
        '
        'SFTPUser_TextBox2
        '
        Me.SFTPUser_TextBox2.Location = New System.Drawing.Point(312, 58)
        Me.SFTPUser_TextBox2.Name = "SFTPUser_TextBox2"
        Me.SFTPUser_TextBox2.Size = New System.Drawing.Size(103, 20)
        Me.SFTPUser_TextBox2.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(265, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 13)
        Me.Label6.TabIndex = 69
        Me.Label6.Text = "User 1:"
        '
        'SFTPUser_TextBox1
        '
        Me.SFTPUser_TextBox1.Location = New System.Drawing.Point(312, 30)
        Me.SFTPUser_TextBox1.Name = "SFTPUser_TextBox1"
        Me.SFTPUser_TextBox1.Size = New System.Drawing.Size(103, 20)
        Me.SFTPUser_TextBox1.TabIndex = 3
        '
        'SFTPPassword_TextBox3
        '
        Me.SFTPPassword_TextBox3.Location = New System.Drawing.Point(492, 89)
        Me.SFTPPassword_TextBox3.Name = "SFTPPassword_TextBox3"
        Me.SFTPPassword_TextBox3.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SFTPPassword_TextBox3.Size = New System.Drawing.Size(188, 20)
        Me.SFTPPassword_TextBox3.TabIndex = 12
        '
        'SFTPPassword_TextBox2
        '
        Me.SFTPPassword_TextBox2.Location = New System.Drawing.Point(492, 61)
        Me.SFTPPassword_TextBox2.Name = "SFTPPassword_TextBox2"
        Me.SFTPPassword_TextBox2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SFTPPassword_TextBox2.Size = New System.Drawing.Size(188, 20)
        Me.SFTPPassword_TextBox2.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(421, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 13)
        Me.Label8.TabIndex = 65
        Me.Label8.Text = "Password 1:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(421, 92)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 13)
        Me.Label9.TabIndex = 66
        Me.Label9.Text = "Password 3:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(421, 64)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 13)
        Me.Label10.TabIndex = 67
        Me.Label10.Text = "Password 2:"
        '
        'SFTPPassword_TextBox1
        '
        Me.SFTPPassword_TextBox1.Location = New System.Drawing.Point(492, 33)
        Me.SFTPPassword_TextBox1.Name = "SFTPPassword_TextBox1"
        Me.SFTPPassword_TextBox1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SFTPPassword_TextBox1.Size = New System.Drawing.Size(188, 20)
        Me.SFTPPassword_TextBox1.TabIndex = 4
        '
        'SFTPPort_TextBox2
        '
        Me.SFTPPort_TextBox2.Location = New System.Drawing.Point(209, 58)
        Me.SFTPPort_TextBox2.Mask = "###00"
        Me.SFTPPort_TextBox2.Name = "SFTPPort_TextBox2"
        Me.SFTPPort_TextBox2.Size = New System.Drawing.Size(41, 20)
        Me.SFTPPort_TextBox2.TabIndex = 6
        '
        'SFTPPort_TextBox3
        '
        Me.SFTPPort_TextBox3.Location = New System.Drawing.Point(209, 89)
        Me.SFTPPort_TextBox3.Mask = "###00"
        Me.SFTPPort_TextBox3.Name = "SFTPPort_TextBox3"
        Me.SFTPPort_TextBox3.Size = New System.Drawing.Size(41, 20)
        Me.SFTPPort_TextBox3.TabIndex = 10
        '
        'SFTPPort_TextBox1
        '
        Me.SFTPPort_TextBox1.Location = New System.Drawing.Point(209, 30)
        Me.SFTPPort_TextBox1.Mask = "###00"
        Me.SFTPPort_TextBox1.Name = "SFTPPort_TextBox1"
        Me.SFTPPort_TextBox1.Size = New System.Drawing.Size(41, 20)
        Me.SFTPPort_TextBox1.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(165, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 58
        Me.Label4.Text = "Port 1:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(165, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 59
        Me.Label5.Text = "Port 3:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(165, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 60
        Me.Label7.Text = "Port 2:"
        '
        'SFTPIP_TextBox3
        '
        Me.SFTPIP_TextBox3.Location = New System.Drawing.Point(67, 86)
        Me.SFTPIP_TextBox3.Name = "SFTPIP_TextBox3"
        Me.SFTPIP_TextBox3.Size = New System.Drawing.Size(92, 20)
        Me.SFTPIP_TextBox3.TabIndex = 9
        '
        'SFTPIP_TextBox2
        '
        Me.SFTPIP_TextBox2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SFTPIP_TextBox2.Location = New System.Drawing.Point(67, 58)
        Me.SFTPIP_TextBox2.Name = "SFTPIP_TextBox2"
        Me.SFTPIP_TextBox2.Size = New System.Drawing.Size(92, 20)
        Me.SFTPIP_TextBox2.TabIndex = 5
        '
        'SFTPIP_TextBox1
        '
        Me.SFTPIP_TextBox1.Location = New System.Drawing.Point(67, 30)
        Me.SFTPIP_TextBox1.Name = "SFTPIP_TextBox1"
        Me.SFTPIP_TextBox1.Size = New System.Drawing.Size(92, 20)
        Me.SFTPIP_TextBox1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "Storage 1:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 89)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 53
        Me.Label2.Text = "Storage 3:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "Storage 2:"
        '
        'WorkspaceName_Label
        '
        Me.WorkspaceName_Label.BackColor = System.Drawing.Color.Silver
        Me.WorkspaceName_Label.Location = New System.Drawing.Point(110, 9)
        Me.WorkspaceName_Label.Name = "WorkspaceName_Label"
        Me.WorkspaceName_Label.Size = New System.Drawing.Size(212, 19)
        Me.WorkspaceName_Label.TabIndex = 63
        '
        'Workspace_Name_Label
        '
        Me.Workspace_Name_Label.BackColor = System.Drawing.SystemColors.Control
        Me.Workspace_Name_Label.Location = New System.Drawing.Point(6, 9)
        Me.Workspace_Name_Label.Name = "Workspace_Name_Label"
        Me.Workspace_Name_Label.Size = New System.Drawing.Size(106, 19)
        Me.Workspace_Name_Label.TabIndex = 62
        Me.Workspace_Name_Label.Text = "Workspace Name:"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Cancel.Location = New System.Drawing.Point(592, 425)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(126, 23)
        Me.Button_Cancel.TabIndex = 45
        Me.Button_Cancel.Text = "Cancel"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Save
        '
        Me.Button_Save.Location = New System.Drawing.Point(724, 425)
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.Size = New System.Drawing.Size(180, 23)
        Me.Button_Save.TabIndex = 46
        Me.Button_Save.Text = "Create Workspace now"
        Me.Button_Save.UseVisualStyleBackColor = True
        '
        'SFTP_Root_Label
        '
        Me.SFTP_Root_Label.BackColor = System.Drawing.Color.Silver
        Me.SFTP_Root_Label.Location = New System.Drawing.Point(404, 445)
        Me.SFTP_Root_Label.Name = "SFTP_Root_Label"
        Me.SFTP_Root_Label.Size = New System.Drawing.Size(157, 18)
        Me.SFTP_Root_Label.TabIndex = 53
        Me.SFTP_Root_Label.Visible = False
        '
        'expertTabControl
        '
        Me.expertTabControl.Controls.Add(Me.TabPage_simplesetup)
        Me.expertTabControl.Controls.Add(Me.TabPage_expertsetup)
        Me.expertTabControl.Location = New System.Drawing.Point(5, 20)
        Me.expertTabControl.Name = "expertTabControl"
        Me.expertTabControl.SelectedIndex = 0
        Me.expertTabControl.Size = New System.Drawing.Size(877, 169)
        Me.expertTabControl.TabIndex = 69
        '
        'TabPage_simplesetup
        '
        Me.TabPage_simplesetup.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage_simplesetup.Controls.Add(Me.SimpleDrive_Label)
        Me.TabPage_simplesetup.Controls.Add(Me.Select_SimpleDrive_Button)
        Me.TabPage_simplesetup.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_simplesetup.Name = "TabPage_simplesetup"
        Me.TabPage_simplesetup.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_simplesetup.Size = New System.Drawing.Size(869, 143)
        Me.TabPage_simplesetup.TabIndex = 0
        Me.TabPage_simplesetup.Text = "Simple Setup"
        '
        'SimpleDrive_Label
        '
        Me.SimpleDrive_Label.BackColor = System.Drawing.Color.Silver
        Me.SimpleDrive_Label.Location = New System.Drawing.Point(6, 28)
        Me.SimpleDrive_Label.Name = "SimpleDrive_Label"
        Me.SimpleDrive_Label.Size = New System.Drawing.Size(733, 19)
        Me.SimpleDrive_Label.TabIndex = 51
        '
        'Select_SimpleDrive_Button
        '
        Me.Select_SimpleDrive_Button.Location = New System.Drawing.Point(745, 25)
        Me.Select_SimpleDrive_Button.Name = "Select_SimpleDrive_Button"
        Me.Select_SimpleDrive_Button.Size = New System.Drawing.Size(118, 22)
        Me.Select_SimpleDrive_Button.TabIndex = 52
        Me.Select_SimpleDrive_Button.Text = "Storage location"
        Me.Select_SimpleDrive_Button.UseVisualStyleBackColor = True
        '
        'TabPage_expertsetup
        '
        Me.TabPage_expertsetup.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage_expertsetup.Controls.Add(Me.SetupAdvanced_GroupBox)
        Me.TabPage_expertsetup.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_expertsetup.Name = "TabPage_expertsetup"
        Me.TabPage_expertsetup.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_expertsetup.Size = New System.Drawing.Size(869, 143)
        Me.TabPage_expertsetup.TabIndex = 1
        Me.TabPage_expertsetup.Text = "Expert Setup"
        '
        'SetupUpgradeLinkLabel2
        '
        Me.SetupUpgradeLinkLabel2.ActiveLinkColor = System.Drawing.Color.AliceBlue
        Me.SetupUpgradeLinkLabel2.AutoSize = True
        Me.SetupUpgradeLinkLabel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.SetupUpgradeLinkLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetupUpgradeLinkLabel2.ForeColor = System.Drawing.Color.White
        Me.SetupUpgradeLinkLabel2.LinkColor = System.Drawing.Color.Green
        Me.SetupUpgradeLinkLabel2.Location = New System.Drawing.Point(12, 430)
        Me.SetupUpgradeLinkLabel2.Name = "SetupUpgradeLinkLabel2"
        Me.SetupUpgradeLinkLabel2.Size = New System.Drawing.Size(370, 18)
        Me.SetupUpgradeLinkLabel2.TabIndex = 69
        Me.SetupUpgradeLinkLabel2.TabStop = True
        Me.SetupUpgradeLinkLabel2.Text = "Upgrade here for additional features: www.vendor-site.example"
        Me.SetupUpgradeLinkLabel2.Visible = False
        '
        'TabControl_storagetype
        '
        Me.TabControl_storagetype.Controls.Add(Me.TabPage_Windows)
        Me.TabControl_storagetype.Controls.Add(Me.TabPage_SFTP)
        Me.TabControl_storagetype.Controls.Add(Me.TabPage_caltator)
        Me.TabControl_storagetype.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl_storagetype.ItemSize = New System.Drawing.Size(296, 23)
        Me.TabControl_storagetype.Location = New System.Drawing.Point(9, 68)
        Me.TabControl_storagetype.Multiline = True
        Me.TabControl_storagetype.Name = "TabControl_storagetype"
        Me.TabControl_storagetype.SelectedIndex = 0
        Me.TabControl_storagetype.Size = New System.Drawing.Size(896, 248)
        Me.TabControl_storagetype.TabIndex = 70
        '
        'TabPage_Windows
        '
        Me.TabPage_Windows.Controls.Add(Me.expertTabControl)
        Me.TabPage_Windows.Location = New System.Drawing.Point(4, 27)
        Me.TabPage_Windows.Name = "TabPage_Windows"
        Me.TabPage_Windows.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Windows.Size = New System.Drawing.Size(888, 217)
        Me.TabPage_Windows.TabIndex = 0
        Me.TabPage_Windows.Text = "Use my existing storage(s), e.g. Dropbox-style or USB or any network share"
        Me.TabPage_Windows.UseVisualStyleBackColor = True
        '
        'TabPage_SFTP
        '
        Me.TabPage_SFTP.Controls.Add(Me.Label12)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPIP_TextBox1)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPUser_TextBox3)
        Me.TabPage_SFTP.Controls.Add(Me.Label3)
        Me.TabPage_SFTP.Controls.Add(Me.Label11)
        Me.TabPage_SFTP.Controls.Add(Me.Label2)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPUser_TextBox2)
        Me.TabPage_SFTP.Controls.Add(Me.Label1)
        Me.TabPage_SFTP.Controls.Add(Me.Label6)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPIP_TextBox2)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPUser_TextBox1)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPIP_TextBox3)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPPassword_TextBox3)
        Me.TabPage_SFTP.Controls.Add(Me.Label7)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPPassword_TextBox2)
        Me.TabPage_SFTP.Controls.Add(Me.Label5)
        Me.TabPage_SFTP.Controls.Add(Me.Label8)
        Me.TabPage_SFTP.Controls.Add(Me.Label4)
        Me.TabPage_SFTP.Controls.Add(Me.Label9)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPPort_TextBox1)
        Me.TabPage_SFTP.Controls.Add(Me.Label10)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPPort_TextBox3)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPPassword_TextBox1)
        Me.TabPage_SFTP.Controls.Add(Me.SFTPPort_TextBox2)
        Me.TabPage_SFTP.Location = New System.Drawing.Point(4, 27)
        Me.TabPage_SFTP.Name = "TabPage_SFTP"
        Me.TabPage_SFTP.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_SFTP.Size = New System.Drawing.Size(888, 217)
        Me.TabPage_SFTP.TabIndex = 1
        Me.TabPage_SFTP.Text = "                          SFTP Servers                                 "
        Me.TabPage_SFTP.UseVisualStyleBackColor = True
        '
        'TabPage_caltator
        '
        Me.TabPage_caltator.Controls.Add(Me.TextBox_StorageLicense)
        Me.TabPage_caltator.Controls.Add(Me.Label13)
        Me.TabPage_caltator.Location = New System.Drawing.Point(4, 27)
        Me.TabPage_caltator.Name = "TabPage_caltator"
        Me.TabPage_caltator.Size = New System.Drawing.Size(888, 217)
        Me.TabPage_caltator.TabIndex = 2
        Me.TabPage_caltator.Text = "                      CaltaTor® Storage                        "
        Me.TabPage_caltator.UseVisualStyleBackColor = True
        '
        'TextBox_StorageLicense
        '
        Me.TextBox_StorageLicense.Location = New System.Drawing.Point(11, 52)
        Me.TextBox_StorageLicense.Name = "TextBox_StorageLicense"
        Me.TextBox_StorageLicense.Size = New System.Drawing.Size(874, 20)
        Me.TextBox_StorageLicense.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 35)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(180, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Enter your storage license code here"
        '
        'Form_Setup_Workspace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button_Cancel
        Me.ClientSize = New System.Drawing.Size(915, 472)
        Me.ControlBox = False
        Me.Controls.Add(Me.SFTP_UseLocalCache_CheckBox)
        Me.Controls.Add(Me.SetupUpgradeLinkLabel2)
        Me.Controls.Add(Me.TabControl_storagetype)
        Me.Controls.Add(Me.TeamFunctions_GroupBox)
        Me.Controls.Add(Me.UsermanagementGroupBox)
        Me.Controls.Add(Me.SFTP_Root_Label)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Button_Save)
        Me.Controls.Add(Me.Workspace_Name_Label)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.WorkspaceName_Label)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Setup_Workspace"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "(Text - see code)"
        Me.TeamFunctions_GroupBox.ResumeLayout(False)
        Me.TeamFunctions_GroupBox.PerformLayout()
        Me.SetupAdvanced_GroupBox.ResumeLayout(False)
        Me.SetupAdvanced_GroupBox.PerformLayout()
        Me.UsermanagementGroupBox.ResumeLayout(False)
        Me.UsermanagementGroupBox.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.expertTabControl.ResumeLayout(False)
        Me.TabPage_simplesetup.ResumeLayout(False)
        Me.TabPage_expertsetup.ResumeLayout(False)
        Me.TabControl_storagetype.ResumeLayout(False)
        Me.TabPage_Windows.ResumeLayout(False)
        Me.TabPage_SFTP.ResumeLayout(False)
        Me.TabPage_SFTP.PerformLayout()
        Me.TabPage_caltator.ResumeLayout(False)
        Me.TabPage_caltator.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GetTempDrive_Button As System.Windows.Forms.Button
    Friend WithEvents CaltaTor_TempDrive_Label As System.Windows.Forms.Label
    Friend WithEvents GetDrive3_Button As System.Windows.Forms.Button
    Friend WithEvents GetDrive2_Button As System.Windows.Forms.Button
    Friend WithEvents GetDrive1_Button As System.Windows.Forms.Button
    Friend WithEvents CaltaTor_Drive3_Label As System.Windows.Forms.Label
    Friend WithEvents CaltaTor_Drive2_Label As System.Windows.Forms.Label
    Friend WithEvents CaltaTor_Drive1_Label As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Workspace_Name_Label As System.Windows.Forms.Label
    Friend WithEvents WorkspaceName_Label As System.Windows.Forms.Label
    Friend WithEvents SetupAdvanced_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents SFTPPassword_TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents SFTPPassword_TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents SFTPPassword_TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents SFTPPort_TextBox2 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents SFTPPort_TextBox3 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents SFTPPort_TextBox1 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SFTPIP_TextBox3 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents SFTPIP_TextBox2 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents SFTPIP_TextBox1 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents SFTPUser_TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents SFTPUser_TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SFTPUser_TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents SFTP_Root_Label As System.Windows.Forms.Label
    Friend WithEvents UsermanagementGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UserManagementAdvancedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UserManagementSimpleRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SimpleDrive_Label As System.Windows.Forms.Label
    Friend WithEvents Select_SimpleDrive_Button As System.Windows.Forms.Button
    Friend WithEvents SFTP_UseLocalCache_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents expertTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_simplesetup As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_expertsetup As System.Windows.Forms.TabPage
    Friend WithEvents TeamFunctions_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TeamFunctionsEnabledRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TeamFunctionsDisabledRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SetupUpgradeLinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents TabControl_storagetype As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_Windows As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_SFTP As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_caltator As System.Windows.Forms.TabPage
    Friend WithEvents TextBox_StorageLicense As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
End Class

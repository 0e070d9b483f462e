<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_UserRights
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
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_Save = New System.Windows.Forms.Button()
        Me.Label_UserInformation = New System.Windows.Forms.Label()
        Me.CheckBox_checkout = New System.Windows.Forms.CheckBox()
        Me.GroupBox_priviledges = New System.Windows.Forms.GroupBox()
        Me.Admin_Panel = New System.Windows.Forms.Panel()
        Me.CheckBox_adddeleteuser = New System.Windows.Forms.CheckBox()
        Me.CheckBox_allrights = New System.Windows.Forms.CheckBox()
        Me.User_Panel = New System.Windows.Forms.Panel()
        Me.CheckBox_deletefolders = New System.Windows.Forms.CheckBox()
        Me.CheckBox_addfolders = New System.Windows.Forms.CheckBox()
        Me.CheckBox_backup = New System.Windows.Forms.CheckBox()
        Me.CheckBox_deletefiles = New System.Windows.Forms.CheckBox()
        Me.CheckBox_AddFiles = New System.Windows.Forms.CheckBox()
        Me.CheckBox_recoverhistory = New System.Windows.Forms.CheckBox()
        Me.CheckBox_checkin = New System.Windows.Forms.CheckBox()
        Me.RadioButton_User = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Admin = New System.Windows.Forms.RadioButton()
        Me.CheckBox_Activate = New System.Windows.Forms.CheckBox()
        Me.Info_Panel = New System.Windows.Forms.Panel()
        Me.handshake = New System.Windows.Forms.Button()
        Me.DigitalHandshake = New System.Windows.Forms.Label()
        Me.CheckBox_offload = New System.Windows.Forms.CheckBox()
        Me.GroupBox_priviledges.SuspendLayout()
        Me.Admin_Panel.SuspendLayout()
        Me.User_Panel.SuspendLayout()
        Me.Info_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Location = New System.Drawing.Point(293, 414)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Button_Cancel.TabIndex = 0
        Me.Button_Cancel.Text = "Cancel"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Save
        '
        Me.Button_Save.Location = New System.Drawing.Point(374, 414)
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.Size = New System.Drawing.Size(75, 23)
        Me.Button_Save.TabIndex = 1
        Me.Button_Save.Text = "Save"
        Me.Button_Save.UseVisualStyleBackColor = True
        '
        'Label_UserInformation
        '
        Me.Label_UserInformation.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_UserInformation.Location = New System.Drawing.Point(12, 9)
        Me.Label_UserInformation.Name = "Label_UserInformation"
        Me.Label_UserInformation.Size = New System.Drawing.Size(449, 78)
        Me.Label_UserInformation.TabIndex = 2
        Me.Label_UserInformation.Text = "Label1"
        '
        'CheckBox_checkout
        '
        Me.CheckBox_checkout.AutoSize = True
        Me.CheckBox_checkout.Location = New System.Drawing.Point(3, 3)
        Me.CheckBox_checkout.Name = "CheckBox_checkout"
        Me.CheckBox_checkout.Size = New System.Drawing.Size(96, 17)
        Me.CheckBox_checkout.TabIndex = 3
        Me.CheckBox_checkout.Text = "Check-out files"
        Me.CheckBox_checkout.UseVisualStyleBackColor = True
        '
        'GroupBox_priviledges
        '
        Me.GroupBox_priviledges.Controls.Add(Me.Admin_Panel)
        Me.GroupBox_priviledges.Controls.Add(Me.User_Panel)
        Me.GroupBox_priviledges.Controls.Add(Me.RadioButton_User)
        Me.GroupBox_priviledges.Controls.Add(Me.RadioButton_Admin)
        Me.GroupBox_priviledges.Location = New System.Drawing.Point(3, 55)
        Me.GroupBox_priviledges.Name = "GroupBox_priviledges"
        Me.GroupBox_priviledges.Size = New System.Drawing.Size(440, 260)
        Me.GroupBox_priviledges.TabIndex = 4
        Me.GroupBox_priviledges.TabStop = False
        Me.GroupBox_priviledges.Text = "User Privileges"
        '
        'Admin_Panel
        '
        Me.Admin_Panel.Controls.Add(Me.CheckBox_adddeleteuser)
        Me.Admin_Panel.Controls.Add(Me.CheckBox_allrights)
        Me.Admin_Panel.Location = New System.Drawing.Point(7, 42)
        Me.Admin_Panel.Name = "Admin_Panel"
        Me.Admin_Panel.Size = New System.Drawing.Size(178, 153)
        Me.Admin_Panel.TabIndex = 3
        '
        'CheckBox_adddeleteuser
        '
        Me.CheckBox_adddeleteuser.AutoSize = True
        Me.CheckBox_adddeleteuser.Checked = True
        Me.CheckBox_adddeleteuser.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_adddeleteuser.Enabled = False
        Me.CheckBox_adddeleteuser.Location = New System.Drawing.Point(13, 3)
        Me.CheckBox_adddeleteuser.Name = "CheckBox_adddeleteuser"
        Me.CheckBox_adddeleteuser.Size = New System.Drawing.Size(108, 17)
        Me.CheckBox_adddeleteuser.TabIndex = 5
        Me.CheckBox_adddeleteuser.Text = "Add / delete user"
        Me.CheckBox_adddeleteuser.UseVisualStyleBackColor = True
        '
        'CheckBox_allrights
        '
        Me.CheckBox_allrights.AutoSize = True
        Me.CheckBox_allrights.Checked = True
        Me.CheckBox_allrights.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_allrights.Enabled = False
        Me.CheckBox_allrights.Location = New System.Drawing.Point(13, 26)
        Me.CheckBox_allrights.Name = "CheckBox_allrights"
        Me.CheckBox_allrights.Size = New System.Drawing.Size(65, 17)
        Me.CheckBox_allrights.TabIndex = 4
        Me.CheckBox_allrights.Text = "All rights"
        Me.CheckBox_allrights.UseVisualStyleBackColor = True
        '
        'User_Panel
        '
        Me.User_Panel.Controls.Add(Me.CheckBox_offload)
        Me.User_Panel.Controls.Add(Me.CheckBox_deletefolders)
        Me.User_Panel.Controls.Add(Me.CheckBox_addfolders)
        Me.User_Panel.Controls.Add(Me.CheckBox_backup)
        Me.User_Panel.Controls.Add(Me.CheckBox_deletefiles)
        Me.User_Panel.Controls.Add(Me.CheckBox_AddFiles)
        Me.User_Panel.Controls.Add(Me.CheckBox_recoverhistory)
        Me.User_Panel.Controls.Add(Me.CheckBox_checkin)
        Me.User_Panel.Controls.Add(Me.CheckBox_checkout)
        Me.User_Panel.Location = New System.Drawing.Point(214, 42)
        Me.User_Panel.Name = "User_Panel"
        Me.User_Panel.Size = New System.Drawing.Size(220, 210)
        Me.User_Panel.TabIndex = 2
        '
        'CheckBox_deletefolders
        '
        Me.CheckBox_deletefolders.AutoSize = True
        Me.CheckBox_deletefolders.Location = New System.Drawing.Point(3, 141)
        Me.CheckBox_deletefolders.Name = "CheckBox_deletefolders"
        Me.CheckBox_deletefolders.Size = New System.Drawing.Size(91, 17)
        Me.CheckBox_deletefolders.TabIndex = 10
        Me.CheckBox_deletefolders.Text = "Delete folders"
        Me.CheckBox_deletefolders.UseVisualStyleBackColor = True
        '
        'CheckBox_addfolders
        '
        Me.CheckBox_addfolders.AutoSize = True
        Me.CheckBox_addfolders.Location = New System.Drawing.Point(3, 118)
        Me.CheckBox_addfolders.Name = "CheckBox_addfolders"
        Me.CheckBox_addfolders.Size = New System.Drawing.Size(79, 17)
        Me.CheckBox_addfolders.TabIndex = 9
        Me.CheckBox_addfolders.Text = "Add folders"
        Me.CheckBox_addfolders.UseVisualStyleBackColor = True
        '
        'CheckBox_backup
        '
        Me.CheckBox_backup.AutoSize = True
        Me.CheckBox_backup.Location = New System.Drawing.Point(3, 164)
        Me.CheckBox_backup.Name = "CheckBox_backup"
        Me.CheckBox_backup.Size = New System.Drawing.Size(204, 17)
        Me.CheckBox_backup.TabIndex = 8
        Me.CheckBox_backup.Text = "Backup (download unencrypted files )"
        Me.CheckBox_backup.UseVisualStyleBackColor = True
        '
        'CheckBox_deletefiles
        '
        Me.CheckBox_deletefiles.AutoSize = True
        Me.CheckBox_deletefiles.Location = New System.Drawing.Point(3, 95)
        Me.CheckBox_deletefiles.Name = "CheckBox_deletefiles"
        Me.CheckBox_deletefiles.Size = New System.Drawing.Size(78, 17)
        Me.CheckBox_deletefiles.TabIndex = 7
        Me.CheckBox_deletefiles.Text = "Delete files"
        Me.CheckBox_deletefiles.UseVisualStyleBackColor = True
        '
        'CheckBox_AddFiles
        '
        Me.CheckBox_AddFiles.AutoSize = True
        Me.CheckBox_AddFiles.Location = New System.Drawing.Point(3, 72)
        Me.CheckBox_AddFiles.Name = "CheckBox_AddFiles"
        Me.CheckBox_AddFiles.Size = New System.Drawing.Size(66, 17)
        Me.CheckBox_AddFiles.TabIndex = 6
        Me.CheckBox_AddFiles.Text = "Add files"
        Me.CheckBox_AddFiles.UseVisualStyleBackColor = True
        '
        'CheckBox_recoverhistory
        '
        Me.CheckBox_recoverhistory.AutoSize = True
        Me.CheckBox_recoverhistory.Location = New System.Drawing.Point(3, 49)
        Me.CheckBox_recoverhistory.Name = "CheckBox_recoverhistory"
        Me.CheckBox_recoverhistory.Size = New System.Drawing.Size(116, 17)
        Me.CheckBox_recoverhistory.TabIndex = 5
        Me.CheckBox_recoverhistory.Text = "Recover file history"
        Me.CheckBox_recoverhistory.UseVisualStyleBackColor = True
        '
        'CheckBox_checkin
        '
        Me.CheckBox_checkin.AutoSize = True
        Me.CheckBox_checkin.Location = New System.Drawing.Point(3, 26)
        Me.CheckBox_checkin.Name = "CheckBox_checkin"
        Me.CheckBox_checkin.Size = New System.Drawing.Size(89, 17)
        Me.CheckBox_checkin.TabIndex = 4
        Me.CheckBox_checkin.Text = "Check-in files"
        Me.CheckBox_checkin.UseVisualStyleBackColor = True
        '
        'RadioButton_User
        '
        Me.RadioButton_User.AutoSize = True
        Me.RadioButton_User.Checked = True
        Me.RadioButton_User.Location = New System.Drawing.Point(196, 19)
        Me.RadioButton_User.Name = "RadioButton_User"
        Me.RadioButton_User.Size = New System.Drawing.Size(47, 17)
        Me.RadioButton_User.TabIndex = 1
        Me.RadioButton_User.TabStop = True
        Me.RadioButton_User.Text = "User"
        Me.RadioButton_User.UseVisualStyleBackColor = True
        '
        'RadioButton_Admin
        '
        Me.RadioButton_Admin.AutoSize = True
        Me.RadioButton_Admin.Location = New System.Drawing.Point(6, 19)
        Me.RadioButton_Admin.Name = "RadioButton_Admin"
        Me.RadioButton_Admin.Size = New System.Drawing.Size(54, 17)
        Me.RadioButton_Admin.TabIndex = 0
        Me.RadioButton_Admin.Text = "Admin"
        Me.RadioButton_Admin.UseVisualStyleBackColor = True
        '
        'CheckBox_Activate
        '
        Me.CheckBox_Activate.AutoSize = True
        Me.CheckBox_Activate.Location = New System.Drawing.Point(12, 32)
        Me.CheckBox_Activate.Name = "CheckBox_Activate"
        Me.CheckBox_Activate.Size = New System.Drawing.Size(90, 17)
        Me.CheckBox_Activate.TabIndex = 9
        Me.CheckBox_Activate.Text = "Activate User"
        Me.CheckBox_Activate.UseVisualStyleBackColor = True
        '
        'Info_Panel
        '
        Me.Info_Panel.Controls.Add(Me.handshake)
        Me.Info_Panel.Controls.Add(Me.DigitalHandshake)
        Me.Info_Panel.Controls.Add(Me.CheckBox_Activate)
        Me.Info_Panel.Controls.Add(Me.GroupBox_priviledges)
        Me.Info_Panel.Location = New System.Drawing.Point(12, 90)
        Me.Info_Panel.Name = "Info_Panel"
        Me.Info_Panel.Size = New System.Drawing.Size(449, 318)
        Me.Info_Panel.TabIndex = 10
        '
        'handshake
        '
        Me.handshake.Enabled = False
        Me.handshake.Location = New System.Drawing.Point(349, 8)
        Me.handshake.Name = "handshake"
        Me.handshake.Size = New System.Drawing.Size(75, 23)
        Me.handshake.TabIndex = 11
        Me.handshake.Text = "Handshake"
        Me.handshake.UseVisualStyleBackColor = True
        '
        'DigitalHandshake
        '
        Me.DigitalHandshake.AutoSize = True
        Me.DigitalHandshake.Location = New System.Drawing.Point(9, 13)
        Me.DigitalHandshake.Name = "DigitalHandshake"
        Me.DigitalHandshake.Size = New System.Drawing.Size(279, 13)
        Me.DigitalHandshake.TabIndex = 10
        Me.DigitalHandshake.Text = "Verify user by digital handshake - user must be online now"
        '
        'CheckBox_offload
        '
        Me.CheckBox_offload.AutoSize = True
        Me.CheckBox_offload.Location = New System.Drawing.Point(3, 187)
        Me.CheckBox_offload.Name = "CheckBox_offload"
        Me.CheckBox_offload.Size = New System.Drawing.Size(134, 17)
        Me.CheckBox_offload.TabIndex = 11
        Me.CheckBox_offload.Text = "Offload files to the web"
        Me.CheckBox_offload.UseVisualStyleBackColor = True
        '
        'Form_UserRights
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 445)
        Me.ControlBox = False
        Me.Controls.Add(Me.Info_Panel)
        Me.Controls.Add(Me.Label_UserInformation)
        Me.Controls.Add(Me.Button_Save)
        Me.Controls.Add(Me.Button_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_UserRights"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "(see code for text)"
        Me.TopMost = True
        Me.GroupBox_priviledges.ResumeLayout(False)
        Me.GroupBox_priviledges.PerformLayout()
        Me.Admin_Panel.ResumeLayout(False)
        Me.Admin_Panel.PerformLayout()
        Me.User_Panel.ResumeLayout(False)
        Me.User_Panel.PerformLayout()
        Me.Info_Panel.ResumeLayout(False)
        Me.Info_Panel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents Label_UserInformation As System.Windows.Forms.Label
    Friend WithEvents CheckBox_checkout As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox_priviledges As System.Windows.Forms.GroupBox
    Friend WithEvents Admin_Panel As System.Windows.Forms.Panel
    Friend WithEvents CheckBox_allrights As System.Windows.Forms.CheckBox
    Friend WithEvents User_Panel As System.Windows.Forms.Panel
    Friend WithEvents CheckBox_backup As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_deletefiles As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_AddFiles As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_recoverhistory As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_checkin As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton_User As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Admin As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox_Activate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_adddeleteuser As System.Windows.Forms.CheckBox
    Friend WithEvents Info_Panel As System.Windows.Forms.Panel
    Friend WithEvents CheckBox_deletefolders As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_addfolders As System.Windows.Forms.CheckBox
    Friend WithEvents handshake As System.Windows.Forms.Button
    Friend WithEvents DigitalHandshake As System.Windows.Forms.Label
    Friend WithEvents CheckBox_offload As System.Windows.Forms.CheckBox
End Class

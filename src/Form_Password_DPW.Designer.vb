<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Password_DPW
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Password_DPW))
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Login_OK = New System.Windows.Forms.Button()
        Me.TextBox_Password = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_Password2 = New System.Windows.Forms.TextBox()
        Me.PW_Conform_Label = New System.Windows.Forms.Label()
        Me.KeyfilesListBox = New System.Windows.Forms.ListBox()
        Me.TextBox_workspacename = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.StorageGroupBox = New System.Windows.Forms.GroupBox()
        Me.StorageLicense_TextBox = New System.Windows.Forms.TextBox()
        Me.CaltaTorStorage_RadioButton = New System.Windows.Forms.RadioButton()
        Me.Workspacefolder_TextBox = New System.Windows.Forms.TextBox()
        Me.ownStorage_RadioButton = New System.Windows.Forms.RadioButton()
        Me.SetupUpgradeLinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.GoToExpert_Button = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SelectDrive_Button = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox2.SuspendLayout()
        Me.StorageGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(21, 469)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(125, 46)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'Login_OK
        '
        Me.Login_OK.Location = New System.Drawing.Point(291, 469)
        Me.Login_OK.Name = "Login_OK"
        Me.Login_OK.Size = New System.Drawing.Size(160, 46)
        Me.Login_OK.TabIndex = 4
        Me.Login_OK.Text = "OK"
        Me.Login_OK.UseVisualStyleBackColor = True
        '
        'TextBox_Password
        '
        Me.TextBox_Password.Location = New System.Drawing.Point(146, 70)
        Me.TextBox_Password.Name = "TextBox_Password"
        Me.TextBox_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_Password.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_Password.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Password"
        '
        'TextBox_Password2
        '
        Me.TextBox_Password2.Location = New System.Drawing.Point(146, 96)
        Me.TextBox_Password2.Name = "TextBox_Password2"
        Me.TextBox_Password2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_Password2.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_Password2.TabIndex = 2
        '
        'PW_Conform_Label
        '
        Me.PW_Conform_Label.AutoSize = True
        Me.PW_Conform_Label.Location = New System.Drawing.Point(28, 100)
        Me.PW_Conform_Label.Name = "PW_Conform_Label"
        Me.PW_Conform_Label.Size = New System.Drawing.Size(91, 13)
        Me.PW_Conform_Label.TabIndex = 34
        Me.PW_Conform_Label.Text = "Confirm Password"
        '
        'KeyfilesListBox
        '
        Me.KeyfilesListBox.AllowDrop = True
        Me.KeyfilesListBox.FormattingEnabled = True
        Me.KeyfilesListBox.Location = New System.Drawing.Point(146, 133)
        Me.KeyfilesListBox.Name = "KeyfilesListBox"
        Me.KeyfilesListBox.Size = New System.Drawing.Size(256, 43)
        Me.KeyfilesListBox.TabIndex = 0
        '
        'TextBox_workspacename
        '
        Me.TextBox_workspacename.Location = New System.Drawing.Point(146, 28)
        Me.TextBox_workspacename.Name = "TextBox_workspacename"
        Me.TextBox_workspacename.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_workspacename.TabIndex = 36
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 13)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "Name of Workspace"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.KeyfilesListBox)
        Me.GroupBox2.Controls.Add(Me.TextBox_workspacename)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.TextBox_Password)
        Me.GroupBox2.Controls.Add(Me.TextBox_Password2)
        Me.GroupBox2.Controls.Add(Me.PW_Conform_Label)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(447, 192)
        Me.GroupBox2.TabIndex = 39
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Workspace"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(28, 133)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 43)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Drag and drop keyfiles here"
        '
        'StorageGroupBox
        '
        Me.StorageGroupBox.Controls.Add(Me.StorageLicense_TextBox)
        Me.StorageGroupBox.Controls.Add(Me.CaltaTorStorage_RadioButton)
        Me.StorageGroupBox.Controls.Add(Me.Workspacefolder_TextBox)
        Me.StorageGroupBox.Controls.Add(Me.ownStorage_RadioButton)
        Me.StorageGroupBox.Controls.Add(Me.SetupUpgradeLinkLabel2)
        Me.StorageGroupBox.Controls.Add(Me.GoToExpert_Button)
        Me.StorageGroupBox.Controls.Add(Me.Label4)
        Me.StorageGroupBox.Controls.Add(Me.SelectDrive_Button)
        Me.StorageGroupBox.Controls.Add(Me.Label3)
        Me.StorageGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StorageGroupBox.Location = New System.Drawing.Point(12, 210)
        Me.StorageGroupBox.Name = "StorageGroupBox"
        Me.StorageGroupBox.Size = New System.Drawing.Size(447, 253)
        Me.StorageGroupBox.TabIndex = 40
        Me.StorageGroupBox.TabStop = False
        Me.StorageGroupBox.Text = "Storage"
        '
        'StorageLicense_TextBox
        '
        Me.StorageLicense_TextBox.Enabled = False
        Me.StorageLicense_TextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StorageLicense_TextBox.Location = New System.Drawing.Point(36, 124)
        Me.StorageLicense_TextBox.Name = "StorageLicense_TextBox"
        Me.StorageLicense_TextBox.Size = New System.Drawing.Size(400, 20)
        Me.StorageLicense_TextBox.TabIndex = 43
        '
        'CaltaTorStorage_RadioButton
        '
        Me.CaltaTorStorage_RadioButton.AutoSize = True
        Me.CaltaTorStorage_RadioButton.Location = New System.Drawing.Point(9, 124)
        Me.CaltaTorStorage_RadioButton.Name = "CaltaTorStorage_RadioButton"
        Me.CaltaTorStorage_RadioButton.Size = New System.Drawing.Size(28, 17)
        Me.CaltaTorStorage_RadioButton.TabIndex = 72
        Me.CaltaTorStorage_RadioButton.Text = " "
        Me.CaltaTorStorage_RadioButton.UseVisualStyleBackColor = True
        '
        'Workspacefolder_TextBox
        '
        Me.Workspacefolder_TextBox.Enabled = False
        Me.Workspacefolder_TextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Workspacefolder_TextBox.Location = New System.Drawing.Point(36, 58)
        Me.Workspacefolder_TextBox.Name = "Workspacefolder_TextBox"
        Me.Workspacefolder_TextBox.Size = New System.Drawing.Size(318, 20)
        Me.Workspacefolder_TextBox.TabIndex = 37
        '
        'ownStorage_RadioButton
        '
        Me.ownStorage_RadioButton.AutoSize = True
        Me.ownStorage_RadioButton.Checked = True
        Me.ownStorage_RadioButton.Location = New System.Drawing.Point(9, 58)
        Me.ownStorage_RadioButton.Name = "ownStorage_RadioButton"
        Me.ownStorage_RadioButton.Size = New System.Drawing.Size(28, 17)
        Me.ownStorage_RadioButton.TabIndex = 71
        Me.ownStorage_RadioButton.TabStop = True
        Me.ownStorage_RadioButton.Text = " "
        Me.ownStorage_RadioButton.UseVisualStyleBackColor = True
        '
        'SetupUpgradeLinkLabel2
        '
        Me.SetupUpgradeLinkLabel2.ActiveLinkColor = System.Drawing.Color.AliceBlue
        Me.SetupUpgradeLinkLabel2.AutoSize = True
        Me.SetupUpgradeLinkLabel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.SetupUpgradeLinkLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetupUpgradeLinkLabel2.ForeColor = System.Drawing.Color.White
        Me.SetupUpgradeLinkLabel2.LinkColor = System.Drawing.Color.Green
        Me.SetupUpgradeLinkLabel2.Location = New System.Drawing.Point(33, 157)
        Me.SetupUpgradeLinkLabel2.Name = "SetupUpgradeLinkLabel2"
        Me.SetupUpgradeLinkLabel2.Size = New System.Drawing.Size(120, 13)
        Me.SetupUpgradeLinkLabel2.TabIndex = 70
        Me.SetupUpgradeLinkLabel2.TabStop = True
        Me.SetupUpgradeLinkLabel2.Text = "Buy CaltaTor® storage"
        '
        'GoToExpert_Button
        '
        Me.GoToExpert_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GoToExpert_Button.Location = New System.Drawing.Point(9, 201)
        Me.GoToExpert_Button.Name = "GoToExpert_Button"
        Me.GoToExpert_Button.Size = New System.Drawing.Size(430, 46)
        Me.GoToExpert_Button.TabIndex = 41
        Me.GoToExpert_Button.Text = "Just take me to the expert setup "
        Me.GoToExpert_Button.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(435, 17)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "I use CaltaTor® storage, here is my storage access key:"
        '
        'SelectDrive_Button
        '
        Me.SelectDrive_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectDrive_Button.Location = New System.Drawing.Point(361, 55)
        Me.SelectDrive_Button.Name = "SelectDrive_Button"
        Me.SelectDrive_Button.Size = New System.Drawing.Size(75, 23)
        Me.SelectDrive_Button.TabIndex = 42
        Me.SelectDrive_Button.Text = "My Storage"
        Me.SelectDrive_Button.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(435, 17)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "I use my own storage: (e.g. Dropbox folder, Google Drive, Harddrive, USB Stick)"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.ActiveLinkColor = System.Drawing.Color.AliceBlue
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.ForeColor = System.Drawing.Color.White
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel1.Location = New System.Drawing.Point(20, 517)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(29, 13)
        Me.LinkLabel1.TabIndex = 71
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Help"
        '
        'Form_Password_DPW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(473, 539)
        Me.ControlBox = False
        Me.Controls.Add(Me.StorageGroupBox)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Login_OK)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Password_DPW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "(see code for text)"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.StorageGroupBox.ResumeLayout(False)
        Me.StorageGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Login_OK As System.Windows.Forms.Button
    Friend WithEvents TextBox_Password As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Password2 As System.Windows.Forms.TextBox
    Friend WithEvents PW_Conform_Label As System.Windows.Forms.Label
    Friend WithEvents KeyfilesListBox As System.Windows.Forms.ListBox
    Friend WithEvents TextBox_workspacename As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents StorageGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents StorageLicense_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectDrive_Button As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Workspacefolder_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents SetupUpgradeLinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents GoToExpert_Button As System.Windows.Forms.Button
    Friend WithEvents CaltaTorStorage_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ownStorage_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class

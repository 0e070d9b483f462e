Namespace NetSFtpLibrarySimpleDemo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Demo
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
        Me.txtLogin = New System.Windows.Forms.TextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtHost = New System.Windows.Forms.TextBox()
        Me.chkOverWrite = New System.Windows.Forms.CheckBox()
        Me.chkReadOnly = New System.Windows.Forms.CheckBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.txtPass = New System.Windows.Forms.TextBox()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.treeDir = New System.Windows.Forms.TreeView()
        Me.status = New System.Windows.Forms.StatusStrip()
        Me.Label = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FTPCode = New System.Windows.Forms.ToolStripStatusLabel()
        Me.treeFiles = New System.Windows.Forms.TreeView()
        Me.btnDownloadDir = New System.Windows.Forms.Button()
        Me.btnUploadDir = New System.Windows.Forms.Button()
        Me.btnUploadFile = New System.Windows.Forms.Button()
        Me.btnDownloadFile = New System.Windows.Forms.Button()
        Me.btnDeleteDirectory = New System.Windows.Forms.Button()
        Me.btnDeleteFile = New System.Windows.Forms.Button()
        Me.btnRenameFile = New System.Windows.Forms.Button()
        Me.btnCreateDirectory = New System.Windows.Forms.Button()
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.folderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.label5 = New System.Windows.Forms.Label()
        Me.txtPrivateKeyFile = New System.Windows.Forms.TextBox()
        Me.txtPassphrase = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.btnPrivateKeyFile = New System.Windows.Forms.Button()
        Me.status.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtLogin
        '
        Me.txtLogin.Location = New System.Drawing.Point(90, 30)
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.Size = New System.Drawing.Size(124, 20)
        Me.txtLogin.TabIndex = 2
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(2, 33)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(36, 13)
        Me.label1.TabIndex = 1
        Me.label1.Text = "Login:"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(2, 59)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(56, 13)
        Me.label2.TabIndex = 3
        Me.label2.Text = "Password:"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(3, 6)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(32, 13)
        Me.label4.TabIndex = 7
        Me.label4.Text = "Host:"
        '
        'txtHost
        '
        Me.txtHost.Location = New System.Drawing.Point(90, 3)
        Me.txtHost.Name = "txtHost"
        Me.txtHost.Size = New System.Drawing.Size(124, 20)
        Me.txtHost.TabIndex = 1
        '
        'chkOverWrite
        '
        Me.chkOverWrite.AutoSize = True
        Me.chkOverWrite.Checked = True
        Me.chkOverWrite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOverWrite.Location = New System.Drawing.Point(223, 59)
        Me.chkOverWrite.Name = "chkOverWrite"
        Me.chkOverWrite.Size = New System.Drawing.Size(95, 17)
        Me.chkOverWrite.TabIndex = 8
        Me.chkOverWrite.Text = "Overwrite Files"
        Me.chkOverWrite.UseVisualStyleBackColor = True
        '
        'chkReadOnly
        '
        Me.chkReadOnly.AutoSize = True
        Me.chkReadOnly.Location = New System.Drawing.Point(223, 32)
        Me.chkReadOnly.Name = "chkReadOnly"
        Me.chkReadOnly.Size = New System.Drawing.Size(148, 17)
        Me.chkReadOnly.TabIndex = 7
        Me.chkReadOnly.Text = "Overwrite Read Only Files"
        Me.chkReadOnly.UseVisualStyleBackColor = True
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(220, 6)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(29, 13)
        Me.label3.TabIndex = 14
        Me.label3.Text = "Port:"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(255, 3)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(110, 20)
        Me.txtPort.TabIndex = 4
        Me.txtPort.Text = "22"
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(90, 56)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPass.Size = New System.Drawing.Size(124, 20)
        Me.txtPass.TabIndex = 3
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(377, 4)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(109, 72)
        Me.btnConnect.TabIndex = 10
        Me.btnConnect.Text = "Go"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'treeDir
        '
        Me.treeDir.Location = New System.Drawing.Point(5, 147)
        Me.treeDir.Name = "treeDir"
        Me.treeDir.ShowLines = False
        Me.treeDir.ShowNodeToolTips = True
        Me.treeDir.Size = New System.Drawing.Size(275, 114)
        Me.treeDir.TabIndex = 17
        '
        'status
        '
        Me.status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Label, Me.FTPCode})
        Me.status.Location = New System.Drawing.Point(0, 464)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(495, 22)
        Me.status.SizingGrip = False
        Me.status.TabIndex = 18
        Me.status.Text = "Not Logged In"
        '
        'Label
        '
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(0, 17)
        '
        'FTPCode
        '
        Me.FTPCode.Name = "FTPCode"
        Me.FTPCode.Size = New System.Drawing.Size(0, 17)
        '
        'treeFiles
        '
        Me.treeFiles.Location = New System.Drawing.Point(4, 271)
        Me.treeFiles.Name = "treeFiles"
        Me.treeFiles.ShowLines = False
        Me.treeFiles.ShowNodeToolTips = True
        Me.treeFiles.Size = New System.Drawing.Size(276, 183)
        Me.treeFiles.TabIndex = 19
        '
        'btnDownloadDir
        '
        Me.btnDownloadDir.Enabled = False
        Me.btnDownloadDir.Location = New System.Drawing.Point(286, 147)
        Me.btnDownloadDir.Name = "btnDownloadDir"
        Me.btnDownloadDir.Size = New System.Drawing.Size(199, 24)
        Me.btnDownloadDir.TabIndex = 20
        Me.btnDownloadDir.Text = "Download Directory"
        Me.btnDownloadDir.UseVisualStyleBackColor = True
        '
        'btnUploadDir
        '
        Me.btnUploadDir.Enabled = False
        Me.btnUploadDir.Location = New System.Drawing.Point(286, 177)
        Me.btnUploadDir.Name = "btnUploadDir"
        Me.btnUploadDir.Size = New System.Drawing.Size(199, 24)
        Me.btnUploadDir.TabIndex = 21
        Me.btnUploadDir.Text = "Upload Directory"
        Me.btnUploadDir.UseVisualStyleBackColor = True
        '
        'btnUploadFile
        '
        Me.btnUploadFile.Enabled = False
        Me.btnUploadFile.Location = New System.Drawing.Point(286, 301)
        Me.btnUploadFile.Name = "btnUploadFile"
        Me.btnUploadFile.Size = New System.Drawing.Size(199, 24)
        Me.btnUploadFile.TabIndex = 23
        Me.btnUploadFile.Text = "Upload File"
        Me.btnUploadFile.UseVisualStyleBackColor = True
        '
        'btnDownloadFile
        '
        Me.btnDownloadFile.Enabled = False
        Me.btnDownloadFile.Location = New System.Drawing.Point(286, 271)
        Me.btnDownloadFile.Name = "btnDownloadFile"
        Me.btnDownloadFile.Size = New System.Drawing.Size(199, 24)
        Me.btnDownloadFile.TabIndex = 22
        Me.btnDownloadFile.Text = "Download File"
        Me.btnDownloadFile.UseVisualStyleBackColor = True
        '
        'btnDeleteDirectory
        '
        Me.btnDeleteDirectory.Enabled = False
        Me.btnDeleteDirectory.Location = New System.Drawing.Point(286, 207)
        Me.btnDeleteDirectory.Name = "btnDeleteDirectory"
        Me.btnDeleteDirectory.Size = New System.Drawing.Size(199, 24)
        Me.btnDeleteDirectory.TabIndex = 24
        Me.btnDeleteDirectory.Text = "Delete Directory"
        Me.btnDeleteDirectory.UseVisualStyleBackColor = True
        '
        'btnDeleteFile
        '
        Me.btnDeleteFile.Enabled = False
        Me.btnDeleteFile.Location = New System.Drawing.Point(286, 331)
        Me.btnDeleteFile.Name = "btnDeleteFile"
        Me.btnDeleteFile.Size = New System.Drawing.Size(199, 24)
        Me.btnDeleteFile.TabIndex = 25
        Me.btnDeleteFile.Text = "Delete File"
        Me.btnDeleteFile.UseVisualStyleBackColor = True
        '
        'btnRenameFile
        '
        Me.btnRenameFile.Enabled = False
        Me.btnRenameFile.Location = New System.Drawing.Point(286, 361)
        Me.btnRenameFile.Name = "btnRenameFile"
        Me.btnRenameFile.Size = New System.Drawing.Size(199, 24)
        Me.btnRenameFile.TabIndex = 26
        Me.btnRenameFile.Text = "Rename File"
        Me.btnRenameFile.UseVisualStyleBackColor = True
        '
        'btnCreateDirectory
        '
        Me.btnCreateDirectory.Enabled = False
        Me.btnCreateDirectory.Location = New System.Drawing.Point(286, 237)
        Me.btnCreateDirectory.Name = "btnCreateDirectory"
        Me.btnCreateDirectory.Size = New System.Drawing.Size(199, 24)
        Me.btnCreateDirectory.TabIndex = 27
        Me.btnCreateDirectory.Text = "Create Directory"
        Me.btnCreateDirectory.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(286, 391)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(199, 24)
        Me.btnCancel.TabIndex = 30
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(1, 83)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(83, 13)
        Me.label5.TabIndex = 31
        Me.label5.Text = "Private Key File:"
        '
        'txtPrivateKeyFile
        '
        Me.txtPrivateKeyFile.Location = New System.Drawing.Point(90, 82)
        Me.txtPrivateKeyFile.Name = "txtPrivateKeyFile"
        Me.txtPrivateKeyFile.Size = New System.Drawing.Size(94, 20)
        Me.txtPrivateKeyFile.TabIndex = 32
        '
        'txtPassphrase
        '
        Me.txtPassphrase.Location = New System.Drawing.Point(90, 108)
        Me.txtPassphrase.Name = "txtPassphrase"
        Me.txtPassphrase.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassphrase.Size = New System.Drawing.Size(124, 20)
        Me.txtPassphrase.TabIndex = 33
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(1, 111)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(65, 13)
        Me.label6.TabIndex = 34
        Me.label6.Text = "Passphrase:"
        '
        'btnPrivateKeyFile
        '
        Me.btnPrivateKeyFile.Location = New System.Drawing.Point(190, 80)
        Me.btnPrivateKeyFile.Name = "btnPrivateKeyFile"
        Me.btnPrivateKeyFile.Size = New System.Drawing.Size(24, 23)
        Me.btnPrivateKeyFile.TabIndex = 35
        Me.btnPrivateKeyFile.Text = "..."
        Me.btnPrivateKeyFile.UseVisualStyleBackColor = True
        '
        'Demo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(495, 486)
        Me.Controls.Add(Me.btnPrivateKeyFile)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.txtPassphrase)
        Me.Controls.Add(Me.txtPrivateKeyFile)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCreateDirectory)
        Me.Controls.Add(Me.btnRenameFile)
        Me.Controls.Add(Me.btnDeleteFile)
        Me.Controls.Add(Me.btnDeleteDirectory)
        Me.Controls.Add(Me.btnUploadFile)
        Me.Controls.Add(Me.btnDownloadFile)
        Me.Controls.Add(Me.btnUploadDir)
        Me.Controls.Add(Me.btnDownloadDir)
        Me.Controls.Add(Me.treeFiles)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.treeDir)
        Me.Controls.Add(Me.btnConnect)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.chkReadOnly)
        Me.Controls.Add(Me.chkOverWrite)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.txtHost)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.txtLogin)
        Me.MaximizeBox = False
        Me.Name = "Demo"
        Me.Text = ".NET SFTP Library Simple Example"
        Me.status.ResumeLayout(False)
        Me.status.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private txtLogin As System.Windows.Forms.TextBox
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
    Private txtHost As System.Windows.Forms.TextBox
    Private chkOverWrite As System.Windows.Forms.CheckBox
    Private chkReadOnly As System.Windows.Forms.CheckBox
    Private label3 As System.Windows.Forms.Label
    Private txtPort As System.Windows.Forms.TextBox
    Private txtPass As System.Windows.Forms.TextBox
    Private WithEvents btnConnect As System.Windows.Forms.Button
    Private WithEvents treeDir As System.Windows.Forms.TreeView
    Private status As System.Windows.Forms.StatusStrip
    Private Label As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents treeFiles As System.Windows.Forms.TreeView
    Private WithEvents btnDownloadDir As System.Windows.Forms.Button
    Private WithEvents btnUploadDir As System.Windows.Forms.Button
    Private WithEvents btnUploadFile As System.Windows.Forms.Button
    Private WithEvents btnDownloadFile As System.Windows.Forms.Button
    Private WithEvents btnDeleteDirectory As System.Windows.Forms.Button
    Private WithEvents btnDeleteFile As System.Windows.Forms.Button
    Private WithEvents btnRenameFile As System.Windows.Forms.Button
    Private WithEvents btnCreateDirectory As System.Windows.Forms.Button
    Private openFileDialog As System.Windows.Forms.OpenFileDialog
    Private saveFileDialog As System.Windows.Forms.SaveFileDialog
    Private folderBrowser As System.Windows.Forms.FolderBrowserDialog
    Private FTPCode As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private label5 As System.Windows.Forms.Label
    Private txtPrivateKeyFile As System.Windows.Forms.TextBox
    Private txtPassphrase As System.Windows.Forms.TextBox
    Private label6 As System.Windows.Forms.Label
    Private WithEvents btnPrivateKeyFile As System.Windows.Forms.Button
End Class
End Namespace

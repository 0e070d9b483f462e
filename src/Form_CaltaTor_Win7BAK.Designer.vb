<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_CaltaTor_Win7BAK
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_CaltaTor_Win7BAK))
        Me.Main_TabControl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Search_TextBox = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.AddFolderButton = New System.Windows.Forms.Button()
        Me.Button_removefolder = New System.Windows.Forms.Button()
        Me.Exit_Button6 = New System.Windows.Forms.Button()
        Me.Button_AddFilesToCaltaTor = New System.Windows.Forms.Button()
        Me.Button_CheckInFile = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SyncNow_Button = New System.Windows.Forms.Button()
        Me.MultiFunction_Button = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button_RemoveFilesFromCaltaTor = New System.Windows.Forms.Button()
        Me.LiveTicker_Audit_Trail = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage11 = New System.Windows.Forms.TabPage()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.TabPage13 = New System.Windows.Forms.TabPage()
        Me.TabPage15 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.TabPage14 = New System.Windows.Forms.TabPage()
        Me.Main_TabControl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Main_TabControl
        '
        Me.Main_TabControl.AllowDrop = True
        Me.Main_TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Main_TabControl.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.Main_TabControl.Controls.Add(Me.TabPage1)
        Me.Main_TabControl.Controls.Add(Me.TabPage2)
        Me.Main_TabControl.Controls.Add(Me.TabPage11)
        Me.Main_TabControl.Controls.Add(Me.TabPage12)
        Me.Main_TabControl.Controls.Add(Me.TabPage13)
        Me.Main_TabControl.Controls.Add(Me.TabPage15)
        Me.Main_TabControl.Controls.Add(Me.TabPage3)
        Me.Main_TabControl.Controls.Add(Me.TabPage14)
        Me.Main_TabControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Main_TabControl.HotTrack = True
        Me.Main_TabControl.ItemSize = New System.Drawing.Size(200, 40)
        Me.Main_TabControl.Location = New System.Drawing.Point(1, 2)
        Me.Main_TabControl.Name = "Main_TabControl"
        Me.Main_TabControl.SelectedIndex = 0
        Me.Main_TabControl.Size = New System.Drawing.Size(1109, 688)
        Me.Main_TabControl.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.Main_TabControl.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Search_TextBox)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.LiveTicker_Audit_Trail)
        Me.TabPage1.ImageIndex = 9
        Me.TabPage1.Location = New System.Drawing.Point(4, 44)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1101, 640)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Workspaces"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Search_TextBox
        '
        Me.Search_TextBox.Location = New System.Drawing.Point(211, 452)
        Me.Search_TextBox.Name = "Search_TextBox"
        Me.Search_TextBox.Size = New System.Drawing.Size(104, 20)
        Me.Search_TextBox.TabIndex = 63
        Me.Search_TextBox.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.AddFolderButton)
        Me.Panel1.Controls.Add(Me.Button_removefolder)
        Me.Panel1.Controls.Add(Me.Exit_Button6)
        Me.Panel1.Controls.Add(Me.Button_AddFilesToCaltaTor)
        Me.Panel1.Controls.Add(Me.Button_CheckInFile)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.SyncNow_Button)
        Me.Panel1.Controls.Add(Me.MultiFunction_Button)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Button_RemoveFilesFromCaltaTor)
        Me.Panel1.Location = New System.Drawing.Point(102, 107)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(130, 339)
        Me.Panel1.TabIndex = 65
        Me.Panel1.Visible = False
        '
        'AddFolderButton
        '
        Me.AddFolderButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddFolderButton.Image = CType(resources.GetObject("AddFolderButton.Image"), System.Drawing.Image)
        Me.AddFolderButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddFolderButton.Location = New System.Drawing.Point(3, 166)
        Me.AddFolderButton.Name = "AddFolderButton"
        Me.AddFolderButton.Size = New System.Drawing.Size(107, 23)
        Me.AddFolderButton.TabIndex = 3
        Me.AddFolderButton.Text = "Upload Folder"
        Me.AddFolderButton.UseVisualStyleBackColor = True
        '
        'Button_removefolder
        '
        Me.Button_removefolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_removefolder.Image = CType(resources.GetObject("Button_removefolder.Image"), System.Drawing.Image)
        Me.Button_removefolder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button_removefolder.Location = New System.Drawing.Point(3, 195)
        Me.Button_removefolder.Name = "Button_removefolder"
        Me.Button_removefolder.Size = New System.Drawing.Size(107, 23)
        Me.Button_removefolder.TabIndex = 4
        Me.Button_removefolder.Text = "      Remove Folder"
        Me.Button_removefolder.UseVisualStyleBackColor = True
        '
        'Exit_Button6
        '
        Me.Exit_Button6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Exit_Button6.Location = New System.Drawing.Point(5, 292)
        Me.Exit_Button6.Name = "Exit_Button6"
        Me.Exit_Button6.Size = New System.Drawing.Size(105, 23)
        Me.Exit_Button6.TabIndex = 9
        Me.Exit_Button6.Text = "Exit"
        Me.Exit_Button6.UseVisualStyleBackColor = True
        '
        'Button_AddFilesToCaltaTor
        '
        Me.Button_AddFilesToCaltaTor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_AddFilesToCaltaTor.Image = CType(resources.GetObject("Button_AddFilesToCaltaTor.Image"), System.Drawing.Image)
        Me.Button_AddFilesToCaltaTor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button_AddFilesToCaltaTor.Location = New System.Drawing.Point(3, 224)
        Me.Button_AddFilesToCaltaTor.Name = "Button_AddFilesToCaltaTor"
        Me.Button_AddFilesToCaltaTor.Size = New System.Drawing.Size(107, 23)
        Me.Button_AddFilesToCaltaTor.TabIndex = 5
        Me.Button_AddFilesToCaltaTor.Text = "Upload File"
        Me.Button_AddFilesToCaltaTor.UseVisualStyleBackColor = True
        '
        'Button_CheckInFile
        '
        Me.Button_CheckInFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_CheckInFile.Image = CType(resources.GetObject("Button_CheckInFile.Image"), System.Drawing.Image)
        Me.Button_CheckInFile.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button_CheckInFile.Location = New System.Drawing.Point(3, 137)
        Me.Button_CheckInFile.Name = "Button_CheckInFile"
        Me.Button_CheckInFile.Size = New System.Drawing.Size(107, 23)
        Me.Button_CheckInFile.TabIndex = 7
        Me.Button_CheckInFile.Text = "Check-in File"
        Me.Button_CheckInFile.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(3, 50)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(107, 23)
        Me.Button1.TabIndex = 47
        Me.Button1.Text = "Check-out File"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'SyncNow_Button
        '
        Me.SyncNow_Button.Location = New System.Drawing.Point(3, 21)
        Me.SyncNow_Button.Name = "SyncNow_Button"
        Me.SyncNow_Button.Size = New System.Drawing.Size(107, 23)
        Me.SyncNow_Button.TabIndex = 64
        Me.SyncNow_Button.Text = "Sync Now"
        Me.SyncNow_Button.UseVisualStyleBackColor = True
        Me.SyncNow_Button.Visible = False
        '
        'MultiFunction_Button
        '
        Me.MultiFunction_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MultiFunction_Button.Location = New System.Drawing.Point(5, 263)
        Me.MultiFunction_Button.Name = "MultiFunction_Button"
        Me.MultiFunction_Button.Size = New System.Drawing.Size(105, 23)
        Me.MultiFunction_Button.TabIndex = 8
        Me.MultiFunction_Button.Text = "Logout"
        Me.MultiFunction_Button.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(3, 79)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(107, 23)
        Me.Button2.TabIndex = 48
        Me.Button2.Text = "Cancel Check-out"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button_RemoveFilesFromCaltaTor
        '
        Me.Button_RemoveFilesFromCaltaTor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_RemoveFilesFromCaltaTor.Image = CType(resources.GetObject("Button_RemoveFilesFromCaltaTor.Image"), System.Drawing.Image)
        Me.Button_RemoveFilesFromCaltaTor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button_RemoveFilesFromCaltaTor.Location = New System.Drawing.Point(3, 108)
        Me.Button_RemoveFilesFromCaltaTor.Name = "Button_RemoveFilesFromCaltaTor"
        Me.Button_RemoveFilesFromCaltaTor.Size = New System.Drawing.Size(107, 23)
        Me.Button_RemoveFilesFromCaltaTor.TabIndex = 6
        Me.Button_RemoveFilesFromCaltaTor.Text = "Remove File"
        Me.Button_RemoveFilesFromCaltaTor.UseVisualStyleBackColor = True
        '
        'LiveTicker_Audit_Trail
        '
        Me.LiveTicker_Audit_Trail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LiveTicker_Audit_Trail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LiveTicker_Audit_Trail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LiveTicker_Audit_Trail.Location = New System.Drawing.Point(64, 53)
        Me.LiveTicker_Audit_Trail.Name = "LiveTicker_Audit_Trail"
        Me.LiveTicker_Audit_Trail.Size = New System.Drawing.Size(430, 20)
        Me.LiveTicker_Audit_Trail.TabIndex = 63
        Me.LiveTicker_Audit_Trail.Text = "Welcome to CaltaTor"
        Me.LiveTicker_Audit_Trail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LiveTicker_Audit_Trail.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.ImageIndex = 15
        Me.TabPage2.Location = New System.Drawing.Point(4, 44)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1101, 640)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Health"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage11
        '
        Me.TabPage11.ImageIndex = 12
        Me.TabPage11.Location = New System.Drawing.Point(4, 44)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Size = New System.Drawing.Size(1101, 640)
        Me.TabPage11.TabIndex = 2
        Me.TabPage11.Text = "Backup"
        Me.TabPage11.UseVisualStyleBackColor = True
        '
        'TabPage12
        '
        Me.TabPage12.ImageIndex = 10
        Me.TabPage12.Location = New System.Drawing.Point(4, 44)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Size = New System.Drawing.Size(1101, 640)
        Me.TabPage12.TabIndex = 3
        Me.TabPage12.Text = "User"
        Me.TabPage12.UseVisualStyleBackColor = True
        '
        'TabPage13
        '
        Me.TabPage13.ImageIndex = 17
        Me.TabPage13.Location = New System.Drawing.Point(4, 44)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.Size = New System.Drawing.Size(1101, 640)
        Me.TabPage13.TabIndex = 4
        Me.TabPage13.Text = "Audit"
        Me.TabPage13.UseVisualStyleBackColor = True
        '
        'TabPage15
        '
        Me.TabPage15.ImageIndex = 11
        Me.TabPage15.Location = New System.Drawing.Point(4, 44)
        Me.TabPage15.Name = "TabPage15"
        Me.TabPage15.Size = New System.Drawing.Size(1101, 640)
        Me.TabPage15.TabIndex = 6
        Me.TabPage15.Text = "Setup"
        Me.TabPage15.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PictureBox9)
        Me.TabPage3.Controls.Add(Me.PictureBox8)
        Me.TabPage3.ImageIndex = 14
        Me.TabPage3.Location = New System.Drawing.Point(4, 44)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1101, 640)
        Me.TabPage3.TabIndex = 7
        Me.TabPage3.Text = "Lock"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = CType(resources.GetObject("PictureBox9.Image"), System.Drawing.Image)
        Me.PictureBox9.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(1101, 212)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox9.TabIndex = 1
        Me.PictureBox9.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox8.Image = CType(resources.GetObject("PictureBox8.Image"), System.Drawing.Image)
        Me.PictureBox8.Location = New System.Drawing.Point(836, 571)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(261, 64)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox8.TabIndex = 0
        Me.PictureBox8.TabStop = False
        '
        'TabPage14
        '
        Me.TabPage14.ImageIndex = 13
        Me.TabPage14.Location = New System.Drawing.Point(4, 44)
        Me.TabPage14.Name = "TabPage14"
        Me.TabPage14.Size = New System.Drawing.Size(1101, 640)
        Me.TabPage14.TabIndex = 5
        Me.TabPage14.Text = "Help"
        Me.TabPage14.UseVisualStyleBackColor = True
        '
        'Form_CaltaTor_Win7BAK
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(1114, 693)
        Me.Controls.Add(Me.Main_TabControl)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1130, 617)
        Me.Name = "Form_CaltaTor_Win7BAK"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "(see Code for Text)"
        Me.Main_TabControl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Main_TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Button_removefolder As System.Windows.Forms.Button
    Friend WithEvents AddFolderButton As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button_CheckInFile As System.Windows.Forms.Button
    Friend WithEvents MultiFunction_Button As System.Windows.Forms.Button
    Friend WithEvents Exit_Button6 As System.Windows.Forms.Button
    Friend WithEvents Button_AddFilesToCaltaTor As System.Windows.Forms.Button
    Friend WithEvents Button_RemoveFilesFromCaltaTor As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents LiveTicker_Audit_Trail As System.Windows.Forms.Label
    Friend WithEvents Search_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents SyncNow_Button As System.Windows.Forms.Button
    Friend WithEvents TabPage11 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage12 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage13 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage15 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage14 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class

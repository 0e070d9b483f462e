<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_InformationPanel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_InformationPanel))
        Me.FilePanel = New System.Windows.Forms.Panel()
        Me.Panel_StoragePerformance = New System.Windows.Forms.Panel()
        Me.ProgressBar_Server2 = New System.Windows.Forms.ProgressBar()
        Me.kbsec3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.kbsec2 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.kbsec1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ProgressBar_Server3 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar_Server1 = New System.Windows.Forms.ProgressBar()
        Me.InfoPanel_ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.info_Label3 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Info_Label2 = New System.Windows.Forms.Label()
        Me.Info_Label1 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.InfoPanel_Titel = New System.Windows.Forms.Label()
        Me.Infopanel_ListView = New System.Windows.Forms.ListView()
        Me.FilePanel.SuspendLayout()
        Me.Panel_StoragePerformance.SuspendLayout()
        Me.SuspendLayout()
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.Panel_StoragePerformance)
        Me.FilePanel.Controls.Add(Me.InfoPanel_ProgressBar)
        Me.FilePanel.Controls.Add(Me.Cancel_Button)
        Me.FilePanel.Controls.Add(Me.info_Label3)
        Me.FilePanel.Controls.Add(Me.Label17)
        Me.FilePanel.Controls.Add(Me.Info_Label2)
        Me.FilePanel.Controls.Add(Me.Info_Label1)
        Me.FilePanel.Controls.Add(Me.Label18)
        Me.FilePanel.Controls.Add(Me.Label19)
        Me.FilePanel.Location = New System.Drawing.Point(12, 36)
        Me.FilePanel.Name = "FilePanel"
        Me.FilePanel.Size = New System.Drawing.Size(463, 209)
        Me.FilePanel.TabIndex = 21
        '
        'Panel_StoragePerformance
        '
        Me.Panel_StoragePerformance.Controls.Add(Me.ProgressBar_Server2)
        Me.Panel_StoragePerformance.Controls.Add(Me.kbsec3)
        Me.Panel_StoragePerformance.Controls.Add(Me.Label1)
        Me.Panel_StoragePerformance.Controls.Add(Me.kbsec2)
        Me.Panel_StoragePerformance.Controls.Add(Me.Label2)
        Me.Panel_StoragePerformance.Controls.Add(Me.kbsec1)
        Me.Panel_StoragePerformance.Controls.Add(Me.Label3)
        Me.Panel_StoragePerformance.Controls.Add(Me.ProgressBar_Server3)
        Me.Panel_StoragePerformance.Controls.Add(Me.ProgressBar_Server1)
        Me.Panel_StoragePerformance.Location = New System.Drawing.Point(19, 108)
        Me.Panel_StoragePerformance.Name = "Panel_StoragePerformance"
        Me.Panel_StoragePerformance.Size = New System.Drawing.Size(419, 63)
        Me.Panel_StoragePerformance.TabIndex = 31
        '
        'ProgressBar_Server2
        '
        Me.ProgressBar_Server2.Location = New System.Drawing.Point(59, 25)
        Me.ProgressBar_Server2.Name = "ProgressBar_Server2"
        Me.ProgressBar_Server2.Size = New System.Drawing.Size(279, 14)
        Me.ProgressBar_Server2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar_Server2.TabIndex = 26
        '
        'kbsec3
        '
        Me.kbsec3.AutoSize = True
        Me.kbsec3.Location = New System.Drawing.Point(344, 43)
        Me.kbsec3.Name = "kbsec3"
        Me.kbsec3.Size = New System.Drawing.Size(30, 13)
        Me.kbsec3.TabIndex = 30
        Me.kbsec3.Text = "kB/s"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Storage 1"
        '
        'kbsec2
        '
        Me.kbsec2.AutoSize = True
        Me.kbsec2.Location = New System.Drawing.Point(344, 27)
        Me.kbsec2.Name = "kbsec2"
        Me.kbsec2.Size = New System.Drawing.Size(30, 13)
        Me.kbsec2.TabIndex = 29
        Me.kbsec2.Text = "kB/s"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Storage 2"
        '
        'kbsec1
        '
        Me.kbsec1.AutoSize = True
        Me.kbsec1.Location = New System.Drawing.Point(344, 10)
        Me.kbsec1.Name = "kbsec1"
        Me.kbsec1.Size = New System.Drawing.Size(30, 13)
        Me.kbsec1.TabIndex = 28
        Me.kbsec1.Text = "kB/s"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Storage 3"
        '
        'ProgressBar_Server3
        '
        Me.ProgressBar_Server3.Location = New System.Drawing.Point(59, 42)
        Me.ProgressBar_Server3.Name = "ProgressBar_Server3"
        Me.ProgressBar_Server3.Size = New System.Drawing.Size(279, 13)
        Me.ProgressBar_Server3.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar_Server3.TabIndex = 27
        '
        'ProgressBar_Server1
        '
        Me.ProgressBar_Server1.Location = New System.Drawing.Point(59, 9)
        Me.ProgressBar_Server1.Name = "ProgressBar_Server1"
        Me.ProgressBar_Server1.Size = New System.Drawing.Size(279, 13)
        Me.ProgressBar_Server1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar_Server1.TabIndex = 25
        '
        'InfoPanel_ProgressBar
        '
        Me.InfoPanel_ProgressBar.Location = New System.Drawing.Point(18, 79)
        Me.InfoPanel_ProgressBar.Name = "InfoPanel_ProgressBar"
        Me.InfoPanel_ProgressBar.Size = New System.Drawing.Size(382, 23)
        Me.InfoPanel_ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.InfoPanel_ProgressBar.TabIndex = 23
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(244, 177)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(156, 23)
        Me.Cancel_Button.TabIndex = 22
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'info_Label3
        '
        Me.info_Label3.AutoSize = True
        Me.info_Label3.Location = New System.Drawing.Point(87, 58)
        Me.info_Label3.Name = "info_Label3"
        Me.info_Label3.Size = New System.Drawing.Size(22, 13)
        Me.info_Label3.TabIndex = 21
        Me.info_Label3.Text = "OK"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(16, 58)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(40, 13)
        Me.Label17.TabIndex = 20
        Me.Label17.Text = "Status:"
        '
        'Info_Label2
        '
        Me.Info_Label2.Location = New System.Drawing.Point(87, 36)
        Me.Info_Label2.Name = "Info_Label2"
        Me.Info_Label2.Size = New System.Drawing.Size(333, 22)
        Me.Info_Label2.TabIndex = 19
        Me.Info_Label2.Text = "Filename:"
        '
        'Info_Label1
        '
        Me.Info_Label1.AutoSize = True
        Me.Info_Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info_Label1.Location = New System.Drawing.Point(254, 8)
        Me.Info_Label1.Name = "Info_Label1"
        Me.Info_Label1.Size = New System.Drawing.Size(15, 16)
        Me.Info_Label1.TabIndex = 18
        Me.Info_Label1.Text = "0"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(15, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(171, 16)
        Me.Label18.TabIndex = 17
        Me.Label18.Text = "Number of Files to process:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(16, 36)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(52, 13)
        Me.Label19.TabIndex = 16
        Me.Label19.Text = "Filename:"
        '
        'InfoPanel_Titel
        '
        Me.InfoPanel_Titel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoPanel_Titel.Location = New System.Drawing.Point(134, 9)
        Me.InfoPanel_Titel.Name = "InfoPanel_Titel"
        Me.InfoPanel_Titel.Size = New System.Drawing.Size(421, 24)
        Me.InfoPanel_Titel.TabIndex = 19
        Me.InfoPanel_Titel.Text = "what am I doing here"
        '
        'Infopanel_ListView
        '
        Me.Infopanel_ListView.Location = New System.Drawing.Point(21, 8)
        Me.Infopanel_ListView.MultiSelect = False
        Me.Infopanel_ListView.Name = "Infopanel_ListView"
        Me.Infopanel_ListView.ShowGroups = False
        Me.Infopanel_ListView.Size = New System.Drawing.Size(81, 49)
        Me.Infopanel_ListView.TabIndex = 0
        Me.Infopanel_ListView.TabStop = False
        Me.Infopanel_ListView.UseCompatibleStateImageBehavior = False
        Me.Infopanel_ListView.View = System.Windows.Forms.View.List
        Me.Infopanel_ListView.Visible = False
        '
        'Form_InformationPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(486, 248)
        Me.ControlBox = False
        Me.Controls.Add(Me.FilePanel)
        Me.Controls.Add(Me.InfoPanel_Titel)
        Me.Controls.Add(Me.Infopanel_ListView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_InformationPanel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "(see code for title)"
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.Panel_StoragePerformance.ResumeLayout(False)
        Me.Panel_StoragePerformance.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents InfoPanel_ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents info_Label3 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Info_Label2 As System.Windows.Forms.Label
    Friend WithEvents Info_Label1 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents InfoPanel_Titel As System.Windows.Forms.Label
    Friend WithEvents Infopanel_ListView As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar_Server3 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar_Server2 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar_Server1 As System.Windows.Forms.ProgressBar
    Friend WithEvents kbsec3 As System.Windows.Forms.Label
    Friend WithEvents kbsec2 As System.Windows.Forms.Label
    Friend WithEvents kbsec1 As System.Windows.Forms.Label
    Friend WithEvents Panel_StoragePerformance As System.Windows.Forms.Panel
End Class

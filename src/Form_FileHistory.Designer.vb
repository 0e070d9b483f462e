<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_FileHistory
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_FileHistory))
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.ListView_Versions = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip_versions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Restore_Version_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip_versions.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(1, 236)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(284, 23)
        Me.Cancel_Button.TabIndex = 0
        Me.Cancel_Button.Text = "Close"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'ListView_Versions
        '
        Me.ListView_Versions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListView_Versions.ContextMenuStrip = Me.ContextMenuStrip_versions
        Me.ListView_Versions.Location = New System.Drawing.Point(1, 2)
        Me.ListView_Versions.Name = "ListView_Versions"
        Me.ListView_Versions.Size = New System.Drawing.Size(284, 228)
        Me.ListView_Versions.TabIndex = 48
        Me.ListView_Versions.UseCompatibleStateImageBehavior = False
        Me.ListView_Versions.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Version"
        Me.ColumnHeader1.Width = 280
        '
        'ContextMenuStrip_versions
        '
        Me.ContextMenuStrip_versions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Restore_Version_ToolStripMenuItem})
        Me.ContextMenuStrip_versions.Name = "ContextMenuStrip_Filename"
        Me.ContextMenuStrip_versions.Size = New System.Drawing.Size(211, 26)
        '
        'Restore_Version_ToolStripMenuItem
        '
        Me.Restore_Version_ToolStripMenuItem.Name = "Restore_Version_ToolStripMenuItem"
        Me.Restore_Version_ToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.Restore_Version_ToolStripMenuItem.Text = "Restore to current Version"
        '
        'Form_FileHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.ListView_Versions)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_FileHistory"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CaltaTor - File History"
        Me.TopMost = True
        Me.ContextMenuStrip_versions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ListView_Versions As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip_versions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Restore_Version_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Consistency_Check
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Consistency_Check))
        Me.ConsistencyCheckFiles = New System.Windows.Forms.ListView()
        Me.cFilename = New System.Windows.Forms.ColumnHeader()
        Me.cStatus = New System.Windows.Forms.ColumnHeader()
        Me.Abort_button = New System.Windows.Forms.Button()
        Me.Close_form_Button = New System.Windows.Forms.Button()
        Me.Repair_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ConsistencyCheckFiles
        '
        Me.ConsistencyCheckFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConsistencyCheckFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cFilename, Me.cStatus})
        Me.ConsistencyCheckFiles.FullRowSelect = True
        Me.ConsistencyCheckFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ConsistencyCheckFiles.Location = New System.Drawing.Point(2, 1)
        Me.ConsistencyCheckFiles.Name = "ConsistencyCheckFiles"
        Me.ConsistencyCheckFiles.Size = New System.Drawing.Size(867, 409)
        Me.ConsistencyCheckFiles.TabIndex = 3
        Me.ConsistencyCheckFiles.UseCompatibleStateImageBehavior = False
        Me.ConsistencyCheckFiles.View = System.Windows.Forms.View.Details
        '
        'cFilename
        '
        Me.cFilename.Text = "Filename"
        Me.cFilename.Width = 643
        '
        'cStatus
        '
        Me.cStatus.Text = "Status"
        Me.cStatus.Width = 213
        '
        'Abort_button
        '
        Me.Abort_button.Enabled = False
        Me.Abort_button.Location = New System.Drawing.Point(522, 416)
        Me.Abort_button.Name = "Abort_button"
        Me.Abort_button.Size = New System.Drawing.Size(165, 23)
        Me.Abort_button.TabIndex = 4
        Me.Abort_button.Text = "Stop"
        Me.Abort_button.UseVisualStyleBackColor = True
        '
        'Close_form_Button
        '
        Me.Close_form_Button.Location = New System.Drawing.Point(693, 416)
        Me.Close_form_Button.Name = "Close_form_Button"
        Me.Close_form_Button.Size = New System.Drawing.Size(165, 23)
        Me.Close_form_Button.TabIndex = 5
        Me.Close_form_Button.Text = "Close"
        Me.Close_form_Button.UseVisualStyleBackColor = True
        '
        'Repair_Button
        '
        Me.Repair_Button.Location = New System.Drawing.Point(351, 416)
        Me.Repair_Button.Name = "Repair_Button"
        Me.Repair_Button.Size = New System.Drawing.Size(165, 23)
        Me.Repair_Button.TabIndex = 6
        Me.Repair_Button.Text = "Analyze and Rebuild"
        Me.Repair_Button.UseVisualStyleBackColor = True
        '
        'Form_Consistency_Check
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(870, 451)
        Me.ControlBox = False
        Me.Controls.Add(Me.Repair_Button)
        Me.Controls.Add(Me.Close_form_Button)
        Me.Controls.Add(Me.Abort_button)
        Me.Controls.Add(Me.ConsistencyCheckFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Consistency_Check"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "(Text siehe Code)"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ConsistencyCheckFiles As System.Windows.Forms.ListView
    Friend WithEvents cFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents cStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents Abort_button As System.Windows.Forms.Button
    Friend WithEvents Close_form_Button As System.Windows.Forms.Button
    Friend WithEvents Repair_Button As System.Windows.Forms.Button
End Class

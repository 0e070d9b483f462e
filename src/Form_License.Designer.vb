<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_License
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
        Me.FreeVersionRadioButton = New System.Windows.Forms.RadioButton()
        Me.HaveLicenseRadioButton = New System.Windows.Forms.RadioButton()
        Me.LicenseTextBox = New System.Windows.Forms.TextBox()
        Me.ContinueButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'FreeVersionRadioButton
        '
        Me.FreeVersionRadioButton.AutoSize = True
        Me.FreeVersionRadioButton.Checked = True
        Me.FreeVersionRadioButton.Location = New System.Drawing.Point(13, 29)
        Me.FreeVersionRadioButton.Name = "FreeVersionRadioButton"
        Me.FreeVersionRadioButton.Size = New System.Drawing.Size(176, 17)
        Me.FreeVersionRadioButton.TabIndex = 0
        Me.FreeVersionRadioButton.TabStop = True
        Me.FreeVersionRadioButton.Text = "Continue with the FREE Version"
        Me.FreeVersionRadioButton.UseVisualStyleBackColor = True
        '
        'HaveLicenseRadioButton
        '
        Me.HaveLicenseRadioButton.AutoSize = True
        Me.HaveLicenseRadioButton.Location = New System.Drawing.Point(13, 64)
        Me.HaveLicenseRadioButton.Name = "HaveLicenseRadioButton"
        Me.HaveLicenseRadioButton.Size = New System.Drawing.Size(120, 17)
        Me.HaveLicenseRadioButton.TabIndex = 1
        Me.HaveLicenseRadioButton.Text = "I have a license key"
        Me.HaveLicenseRadioButton.UseVisualStyleBackColor = True
        '
        'LicenseTextBox
        '
        Me.LicenseTextBox.Location = New System.Drawing.Point(31, 88)
        Me.LicenseTextBox.MaxLength = 2000
        Me.LicenseTextBox.Name = "LicenseTextBox"
        Me.LicenseTextBox.Size = New System.Drawing.Size(430, 20)
        Me.LicenseTextBox.TabIndex = 2
        Me.LicenseTextBox.Visible = False
        '
        'ContinueButton
        '
        Me.ContinueButton.Location = New System.Drawing.Point(297, 135)
        Me.ContinueButton.Name = "ContinueButton"
        Me.ContinueButton.Size = New System.Drawing.Size(163, 23)
        Me.ContinueButton.TabIndex = 3
        Me.ContinueButton.Text = "Continue"
        Me.ContinueButton.UseVisualStyleBackColor = True
        '
        'Form_License
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 172)
        Me.ControlBox = False
        Me.Controls.Add(Me.ContinueButton)
        Me.Controls.Add(Me.LicenseTextBox)
        Me.Controls.Add(Me.HaveLicenseRadioButton)
        Me.Controls.Add(Me.FreeVersionRadioButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_License"
        Me.Text = "... see code"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FreeVersionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents HaveLicenseRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LicenseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContinueButton As System.Windows.Forms.Button
End Class

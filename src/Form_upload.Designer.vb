<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_upload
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
        Me.RadioButton_1h = New System.Windows.Forms.RadioButton()
        Me.RadioButton_12h = New System.Windows.Forms.RadioButton()
        Me.RadioButton_24h = New System.Windows.Forms.RadioButton()
        Me.RadioButton_1week = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button_upload = New System.Windows.Forms.Button()
        Me.Button_cancel = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBox_LinkTitle = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioButton_1h
        '
        Me.RadioButton_1h.AutoSize = True
        Me.RadioButton_1h.Location = New System.Drawing.Point(6, 20)
        Me.RadioButton_1h.Name = "RadioButton_1h"
        Me.RadioButton_1h.Size = New System.Drawing.Size(55, 17)
        Me.RadioButton_1h.TabIndex = 0
        Me.RadioButton_1h.Text = "1 hour"
        Me.RadioButton_1h.UseVisualStyleBackColor = True
        '
        'RadioButton_12h
        '
        Me.RadioButton_12h.AutoSize = True
        Me.RadioButton_12h.Checked = True
        Me.RadioButton_12h.Location = New System.Drawing.Point(6, 43)
        Me.RadioButton_12h.Name = "RadioButton_12h"
        Me.RadioButton_12h.Size = New System.Drawing.Size(66, 17)
        Me.RadioButton_12h.TabIndex = 1
        Me.RadioButton_12h.TabStop = True
        Me.RadioButton_12h.Text = "12 hours"
        Me.RadioButton_12h.UseVisualStyleBackColor = True
        '
        'RadioButton_24h
        '
        Me.RadioButton_24h.AutoSize = True
        Me.RadioButton_24h.Location = New System.Drawing.Point(6, 66)
        Me.RadioButton_24h.Name = "RadioButton_24h"
        Me.RadioButton_24h.Size = New System.Drawing.Size(66, 17)
        Me.RadioButton_24h.TabIndex = 2
        Me.RadioButton_24h.Text = "24 hours"
        Me.RadioButton_24h.UseVisualStyleBackColor = True
        '
        'RadioButton_1week
        '
        Me.RadioButton_1week.AutoSize = True
        Me.RadioButton_1week.Location = New System.Drawing.Point(6, 89)
        Me.RadioButton_1week.Name = "RadioButton_1week"
        Me.RadioButton_1week.Size = New System.Drawing.Size(60, 17)
        Me.RadioButton_1week.TabIndex = 3
        Me.RadioButton_1week.Text = "1 week"
        Me.RadioButton_1week.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton_1week)
        Me.GroupBox1.Controls.Add(Me.RadioButton_1h)
        Me.GroupBox1.Controls.Add(Me.RadioButton_24h)
        Me.GroupBox1.Controls.Add(Me.RadioButton_12h)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 90)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(394, 119)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Download expires after  ..."
        '
        'Button_upload
        '
        Me.Button_upload.Location = New System.Drawing.Point(212, 215)
        Me.Button_upload.Name = "Button_upload"
        Me.Button_upload.Size = New System.Drawing.Size(194, 23)
        Me.Button_upload.TabIndex = 5
        Me.Button_upload.Text = "Generate link now"
        Me.Button_upload.UseVisualStyleBackColor = True
        '
        'Button_cancel
        '
        Me.Button_cancel.Location = New System.Drawing.Point(12, 215)
        Me.Button_cancel.Name = "Button_cancel"
        Me.Button_cancel.Size = New System.Drawing.Size(194, 23)
        Me.Button_cancel.TabIndex = 6
        Me.Button_cancel.Text = "Cancel"
        Me.Button_cancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBox_LinkTitle)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(394, 57)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Link Title"
        '
        'TextBox_LinkTitle
        '
        Me.TextBox_LinkTitle.Location = New System.Drawing.Point(6, 21)
        Me.TextBox_LinkTitle.Name = "TextBox_LinkTitle"
        Me.TextBox_LinkTitle.Size = New System.Drawing.Size(375, 20)
        Me.TextBox_LinkTitle.TabIndex = 0
        '
        'Form_upload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 244)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Button_cancel)
        Me.Controls.Add(Me.Button_upload)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_upload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CaltaTor - Generate download link"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadioButton_1h As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_12h As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_24h As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_1week As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button_upload As System.Windows.Forms.Button
    Friend WithEvents Button_cancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_LinkTitle As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Password_CPW_change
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Password_CPW_change))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_Password_new1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_Password_new2 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox_SMS_PW = New System.Windows.Forms.TextBox()
        Me.TextBox_Username_current = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_Password_current = New System.Windows.Forms.TextBox()
        Me.Button_get_SMS_Code = New System.Windows.Forms.Button()
        Me.Button1_keyfiles = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Login_OK = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TextBox_Password_new1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.TextBox_Password_new2)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 169)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(389, 136)
        Me.GroupBox2.TabIndex = 28
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "New"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Password"
        '
        'TextBox_Password_new1
        '
        Me.TextBox_Password_new1.Location = New System.Drawing.Point(82, 33)
        Me.TextBox_Password_new1.Name = "TextBox_Password_new1"
        Me.TextBox_Password_new1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_Password_new1.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_Password_new1.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Confirm"
        '
        'TextBox_Password_new2
        '
        Me.TextBox_Password_new2.Location = New System.Drawing.Point(82, 59)
        Me.TextBox_Password_new2.Name = "TextBox_Password_new2"
        Me.TextBox_Password_new2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_Password_new2.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_Password_new2.TabIndex = 7
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(82, 85)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(256, 23)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Add Keyfiles"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox_SMS_PW)
        Me.GroupBox1.Controls.Add(Me.TextBox_Username_current)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBox_Password_current)
        Me.GroupBox1.Controls.Add(Me.Button_get_SMS_Code)
        Me.GroupBox1.Controls.Add(Me.Button1_keyfiles)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(389, 150)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Current"
        '
        'TextBox_SMS_PW
        '
        Me.TextBox_SMS_PW.Enabled = False
        Me.TextBox_SMS_PW.Location = New System.Drawing.Point(82, 75)
        Me.TextBox_SMS_PW.Name = "TextBox_SMS_PW"
        Me.TextBox_SMS_PW.Size = New System.Drawing.Size(125, 20)
        Me.TextBox_SMS_PW.TabIndex = 3
        '
        'TextBox_Username_current
        '
        Me.TextBox_Username_current.Location = New System.Drawing.Point(82, 22)
        Me.TextBox_Username_current.Name = "TextBox_Username_current"
        Me.TextBox_Username_current.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_Username_current.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Password"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Username"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(22, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "mTAN"
        '
        'TextBox_Password_current
        '
        Me.TextBox_Password_current.Location = New System.Drawing.Point(82, 48)
        Me.TextBox_Password_current.Name = "TextBox_Password_current"
        Me.TextBox_Password_current.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_Password_current.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_Password_current.TabIndex = 2
        '
        'Button_get_SMS_Code
        '
        Me.Button_get_SMS_Code.Enabled = False
        Me.Button_get_SMS_Code.Location = New System.Drawing.Point(213, 74)
        Me.Button_get_SMS_Code.Name = "Button_get_SMS_Code"
        Me.Button_get_SMS_Code.Size = New System.Drawing.Size(125, 23)
        Me.Button_get_SMS_Code.TabIndex = 4
        Me.Button_get_SMS_Code.Text = "Request mTAN"
        Me.Button_get_SMS_Code.UseVisualStyleBackColor = True
        '
        'Button1_keyfiles
        '
        Me.Button1_keyfiles.Enabled = False
        Me.Button1_keyfiles.Location = New System.Drawing.Point(82, 103)
        Me.Button1_keyfiles.Name = "Button1_keyfiles"
        Me.Button1_keyfiles.Size = New System.Drawing.Size(256, 23)
        Me.Button1_keyfiles.TabIndex = 5
        Me.Button1_keyfiles.Text = "Add Keyfiles"
        Me.Button1_keyfiles.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(145, 311)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(125, 23)
        Me.Cancel_Button.TabIndex = 30
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'Login_OK
        '
        Me.Login_OK.Location = New System.Drawing.Point(276, 311)
        Me.Login_OK.Name = "Login_OK"
        Me.Login_OK.Size = New System.Drawing.Size(125, 23)
        Me.Login_OK.TabIndex = 9
        Me.Login_OK.Text = "OK"
        Me.Login_OK.UseVisualStyleBackColor = True
        '
        'Form_Password_CPW_change
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(420, 345)
        Me.ControlBox = False
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.Login_OK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Password_CPW_change"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "(see Code for Text)"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Password_new1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Password_new2 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_SMS_PW As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_Username_current As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Password_current As System.Windows.Forms.TextBox
    Friend WithEvents Button_get_SMS_Code As System.Windows.Forms.Button
    Friend WithEvents Button1_keyfiles As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Login_OK As System.Windows.Forms.Button
End Class

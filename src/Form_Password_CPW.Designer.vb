<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Password_CPW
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Password_CPW))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_Password = New System.Windows.Forms.TextBox()
        Me.TextBox_SMS_PW = New System.Windows.Forms.TextBox()
        Me.Button1_keyfiles = New System.Windows.Forms.Button()
        Me.Login_OK = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Button_get_SMS_Code = New System.Windows.Forms.Button()
        Me.TextBox_Username = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PW_Conform_Label = New System.Windows.Forms.Label()
        Me.TextBox_ConfirmPassword = New System.Windows.Forms.TextBox()
        Me.SetupPassword_Panel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(58, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Password"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(74, 115)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "mTAN"
        '
        'TextBox_Password
        '
        Me.TextBox_Password.Location = New System.Drawing.Point(126, 53)
        Me.TextBox_Password.Name = "TextBox_Password"
        Me.TextBox_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_Password.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_Password.TabIndex = 2
        '
        'TextBox_SMS_PW
        '
        Me.TextBox_SMS_PW.Enabled = False
        Me.TextBox_SMS_PW.Location = New System.Drawing.Point(126, 116)
        Me.TextBox_SMS_PW.Name = "TextBox_SMS_PW"
        Me.TextBox_SMS_PW.Size = New System.Drawing.Size(125, 20)
        Me.TextBox_SMS_PW.TabIndex = 5
        '
        'Button1_keyfiles
        '
        Me.Button1_keyfiles.Enabled = False
        Me.Button1_keyfiles.Location = New System.Drawing.Point(126, 144)
        Me.Button1_keyfiles.Name = "Button1_keyfiles"
        Me.Button1_keyfiles.Size = New System.Drawing.Size(256, 23)
        Me.Button1_keyfiles.TabIndex = 5
        Me.Button1_keyfiles.Text = "Keyfiles"
        Me.Button1_keyfiles.UseVisualStyleBackColor = True
        '
        'Login_OK
        '
        Me.Login_OK.Location = New System.Drawing.Point(257, 173)
        Me.Login_OK.Name = "Login_OK"
        Me.Login_OK.Size = New System.Drawing.Size(125, 23)
        Me.Login_OK.TabIndex = 6
        Me.Login_OK.Text = "OK"
        Me.Login_OK.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(126, 173)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(125, 23)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "Exit CaltaTor"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'Button_get_SMS_Code
        '
        Me.Button_get_SMS_Code.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_get_SMS_Code.Enabled = False
        Me.Button_get_SMS_Code.Location = New System.Drawing.Point(257, 115)
        Me.Button_get_SMS_Code.Name = "Button_get_SMS_Code"
        Me.Button_get_SMS_Code.Size = New System.Drawing.Size(125, 23)
        Me.Button_get_SMS_Code.TabIndex = 4
        Me.Button_get_SMS_Code.Text = "Request mTAN"
        Me.Button_get_SMS_Code.UseVisualStyleBackColor = True
        '
        'TextBox_Username
        '
        Me.TextBox_Username.Location = New System.Drawing.Point(126, 18)
        Me.TextBox_Username.Name = "TextBox_Username"
        Me.TextBox_Username.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_Username.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(56, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Username"
        '
        'PW_Conform_Label
        '
        Me.PW_Conform_Label.AutoSize = True
        Me.PW_Conform_Label.Location = New System.Drawing.Point(20, 88)
        Me.PW_Conform_Label.Name = "PW_Conform_Label"
        Me.PW_Conform_Label.Size = New System.Drawing.Size(91, 13)
        Me.PW_Conform_Label.TabIndex = 35
        Me.PW_Conform_Label.Text = "Confirm Password"
        '
        'TextBox_ConfirmPassword
        '
        Me.TextBox_ConfirmPassword.Location = New System.Drawing.Point(126, 85)
        Me.TextBox_ConfirmPassword.Name = "TextBox_ConfirmPassword"
        Me.TextBox_ConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_ConfirmPassword.Size = New System.Drawing.Size(256, 20)
        Me.TextBox_ConfirmPassword.TabIndex = 3
        '
        'SetupPassword_Panel
        '
        Me.SetupPassword_Panel.BackColor = System.Drawing.Color.LightCoral
        Me.SetupPassword_Panel.Location = New System.Drawing.Point(116, 10)
        Me.SetupPassword_Panel.Name = "SetupPassword_Panel"
        Me.SetupPassword_Panel.Size = New System.Drawing.Size(275, 100)
        Me.SetupPassword_Panel.TabIndex = 37
        Me.SetupPassword_Panel.Visible = False
        '
        'Form_Password_CPW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(426, 225)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextBox_ConfirmPassword)
        Me.Controls.Add(Me.PW_Conform_Label)
        Me.Controls.Add(Me.TextBox_Username)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button_get_SMS_Code)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.Login_OK)
        Me.Controls.Add(Me.Button1_keyfiles)
        Me.Controls.Add(Me.TextBox_SMS_PW)
        Me.Controls.Add(Me.TextBox_Password)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SetupPassword_Panel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Password_CPW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "(see Code for Text)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Password As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_SMS_PW As System.Windows.Forms.TextBox
    Friend WithEvents Button1_keyfiles As System.Windows.Forms.Button
    Friend WithEvents Login_OK As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Button_get_SMS_Code As System.Windows.Forms.Button
    Friend WithEvents TextBox_Username As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PW_Conform_Label As System.Windows.Forms.Label
    Friend WithEvents TextBox_ConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents SetupPassword_Panel As System.Windows.Forms.Panel
End Class

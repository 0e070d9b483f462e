''' <summary>Starts the program's own main form and walks it through the steps a user takes.</summary>
Public Module Program

    ''' <summary>The forms' thread's main form (default forms are per thread: any other thread would get a hidden one).</summary>
    Public ReadOnly Property MainForm As Form_CaltaTor
        Get
            Dim main As Form_CaltaTor = Nothing
            UI.Run(Sub() main = CaltaTor.My.MyProject.Forms.Form_CaltaTor)
            Return main
        End Get
    End Property

    ''' <summary>A user with no settings: nothing stored, nobody logged in, no window open.</summary>
    Public Sub FreshUser()
        UI.ClearAnswers()
        ' A checked-out file starts no editor or browser (a test may put its own opener first).
        Sftp.Opener()
        EndSession()
        UI.Run(Sub()
                   Try
                       DefaultSettings()
                   Catch broken As System.Configuration.ConfigurationErrorsException
                       File.Delete(broken.Filename)
                       DefaultSettings()
                   End Try
               End Sub)
    End Sub

    ''' <summary>Ends the session as closing the program would: no window open, nobody logged in, no workspace held.</summary>
    Public Sub EndSession()
        UI.Run(Sub()
                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                       f.Dispose()
                   Next
                   ' The hidden default instances too (a dialog keeps its last choices), as in a new process.
                   Dim forms = CaltaTor.My.MyProject.Forms
                   For Each slot In forms.GetType().GetFields().Where(Function(x) GetType(Form).IsAssignableFrom(x.FieldType))
                       If slot.GetValue(forms) IsNot Nothing Then CType(slot.GetValue(forms), Form).Dispose()
                       slot.SetValue(forms, Nothing)
                   Next
                   GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing
                   GlobalVariables.ExitCaltaTor = False
                   Workspace.Workspace_Current_Index = 0
                   For Each slots In GetType(Workspace).GetFields().Where(Function(field) field.FieldType.IsArray)
                       Dim values = CType(slots.GetValue(Nothing), Array)
                       If values IsNot Nothing Then Array.Clear(values, 0, values.Length)
                   Next
               End Sub)
    End Sub

    ''' <summary>The main form's audit trail rows, as "action|status|file".</summary>
    Public Function AuditTrail() As List(Of String)
        Return MainForm.ListView_AuditTrail.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text & "|" & i.SubItems(3).Text & "|" & i.SubItems(4).Text).ToList()
    End Function

    Private Sub DefaultSettings()
        Dim settings = CaltaTor.My.MySettings.Default
        ' The program's calling-home threads may still be storing: take their lock.
        SyncLock settings
            settings.Reload()
            For Each p As System.Configuration.SettingsProperty In settings.Properties
                settings(p.Name) = p.DefaultValue
            Next
            settings.Save()
        End SyncLock
    End Sub

    Public Sub FillCPW(ByVal f As Form, ByVal user As String, ByVal password As String, ByVal confirmation As String)
        Dim cpw = CType(f, Form_Password_CPW)
        cpw.TextBox_Username.Text = user
        cpw.TextBox_Password.Text = password
        cpw.TextBox_ConfirmPassword.Text = confirmation
        cpw.Login_OK.PerformClick()
    End Sub

    ''' <summary>
    ''' Shows the main form, whose Load runs the start. A first start answers the zero-knowledge
    ''' notice with Yes, takes the free version and cancels the workspace set-up's password dialog, unless the test
    ''' queued other answers first.
    ''' </summary>
    Public Sub StartAndLogIn()
        UI.AnswerBox("CaltaTor®'s 'zero-knowledge-policy' ", "Yes")
        UI.Answer(Function(f) TypeOf f Is Form_License, Sub(f) UI.Click(f, CType(f, Form_License).ContinueButton.Text))
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f) CType(f, Form_Password_DPW).Cancel_Button.PerformClick())
        UI.Run(Sub()
                   MainForm.Show()
                   UI.Pump(300)
               End Sub)
        UI.ClearAnswers()
    End Sub
End Module

''' <summary>
''' Steps of the start, log-in and lock jobs, taken on the program's own dialogs. A click that may
''' bring up a message box is posted, so the dialog answerer keeps running while the box is open.
''' </summary>
Public Module LogInSteps

    ''' <summary>The texts of the message boxes answered by AnswerMessage, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>The text of a message box (Mono's MessageBoxForm keeps it in msgbox_text).</summary>
    Public Function BoxText(ByVal f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, "", CStr(field.GetValue(f)))
    End Function

    ''' <summary>Whether no message box is open (a dialog waits for its box to be answered first).</summary>
    Public Function NoMessageOpen() As Boolean
        Return Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
    End Function

    ''' <summary>Answers the next message box that says the text, by its button, and notes it.</summary>
    Public Sub AnswerMessage(ByVal text As String, ByVal button As String)
        UI.Answer(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso BoxText(f).StartsWith(text),
                  Sub(f)
                      Messages.Add(BoxText(f))
                      UI.Click(f, button)
                  End Sub)
    End Sub

    ''' <summary>Answers the next log-in (or set-up) dialog with these entries, noting its title and whether it asked for a confirmation.</summary>
    Public Sub AnswerLogIn(ByVal user As String, ByVal password As String, Optional ByVal confirmation As String = "", Optional ByVal seen As List(Of String) = Nothing)
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW AndAlso NoMessageOpen(),
                  Sub(f)
                      Dim cpw = CType(f, Form_Password_CPW)
                      If seen IsNot Nothing Then seen.Add(cpw.Text & If(cpw.TextBox_ConfirmPassword.Visible, " +confirmation", ""))
                      cpw.TextBox_Username.Text = user
                      cpw.TextBox_Password.Text = password
                      cpw.TextBox_ConfirmPassword.Text = confirmation
                      cpw.BeginInvoke(New Action(AddressOf cpw.Login_OK.PerformClick))
                  End Sub)
    End Sub

    ''' <summary>Answers the next change-of-password dialog with these entries.</summary>
    Public Sub AnswerChange(ByVal user As String, ByVal current As String, ByVal new1 As String, ByVal new2 As String)
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW_change AndAlso NoMessageOpen(),
                  Sub(f)
                      Dim change = CType(f, Form_Password_CPW_change)
                      change.TextBox_Username_current.Text = user
                      change.TextBox_Password_current.Text = current
                      change.TextBox_Password_new1.Text = new1
                      change.TextBox_Password_new2.Text = new2
                      change.BeginInvoke(New Action(AddressOf change.Login_OK.PerformClick))
                  End Sub)
    End Sub

    ''' <summary>A new user's first start: set-up of the client password, then the program's own first-start dialogs.</summary>
    Public Sub FirstStart(ByVal user As String, ByVal password As String)
        Program.FreshUser()
        Messages.Clear()
        AnswerLogIn(user, password, password)
        Program.StartAndLogIn()
    End Sub

    ''' <summary>Ends this run's windows (settings stay) so that showing the main form starts the program again.</summary>
    Public Sub CloseProgramWindows()
        UI.ClearAnswers()
        Messages.Clear()
        UI.Run(Sub()
                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                       f.Dispose()
                   Next
                   CaltaTor.My.MyProject.Forms.Form_Password_CPW = Nothing
                   GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing
                   GlobalVariables.ExitCaltaTor = False
               End Sub)
    End Sub

    ''' <summary>Clicks a main-window tab (0 Workspaces, 1 Setup, 2 Lock, 3 Tools, 4 Help, 5 Upgrade).</summary>
    Public Sub ClickTab(ByVal index As Integer)
        UI.Run(Sub()
                   Program.MainForm.SuperTabControl1.SelectedTabIndex = index
                   UI.Pump(200)
               End Sub)
    End Sub

    Public Function MainTab() As Integer
        Dim index As Integer = -1
        UI.Run(Sub() index = Program.MainForm.SuperTabControl1.SelectedTabIndex)
        Return index
    End Function

    ''' <summary>Whether the main window is shown and takes input.</summary>
    Public Function MainWindowUsable() As Boolean
        Dim usable As Boolean
        UI.Run(Sub() usable = Program.MainForm.Visible AndAlso Program.MainForm.Enabled AndAlso Program.MainForm.SuperTabControl1.Enabled)
        Return usable
    End Function
End Module

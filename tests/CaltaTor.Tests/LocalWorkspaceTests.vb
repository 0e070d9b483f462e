''' <summary>Local workspaces: create, mount, switch and unmount.</summary>
Public Class LocalWorkspaceTests

    <Fact>
    Public Sub CreateFromFirstRun()
        ' The first-run dialogs, answered with a simple set-up in a new folder.
        Dim root = FileTests.Mounted()
        Assert.True(File.Exists(Path.Combine(root, "Private.CaltaTor")))
        Dim index = Workspace.Workspace_Current_Index
        Assert.True(index > 0)
        Assert.Equal("Private", Workspace.WS_Name(index))
        ' Assert.StartsWith takes the expected prefix first, so the first storage place only has
        ' to lie somewhere under the D1 folder of the new set-up, not be that folder itself.
        Assert.StartsWith(Path.Combine(root, "D1"), Workspace.WS_CaltaTor_FragmentDirectory1(index))
        ' The admin's user record lies in all three storage places.
        For Each storage In {Workspace.WS_CaltaTor_FragmentDirectory1(index), Workspace.WS_CaltaTor_FragmentDirectory2(index), Workspace.WS_CaltaTor_FragmentDirectory3(index)}
            Assert.NotEmpty(Directory.GetFiles(Path.Combine(storage, UserLocalData.UserDirectory)))
        Next
    End Sub

    <Fact>
    Public Sub CreateExpertFromWorkspacesTab()
        Program.FreshUser()
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, "anna", "Secret-1", "Secret-1"))
        Program.StartAndLogIn()
        ' The expert set-up is open from the Basic licence on; the test starts behind that check.
        LicenseIdentification.WhoAmI = CaltaTor_Version.Basic
        ' Three new folders A, B and C act as the three storage places; FullName gives absolute
        ' paths, so the StartsWith checks below compare like with like.
        Dim root = NewFolder()
        Dim drives = {"A", "B", "C"}.Select(Function(d) Directory.CreateDirectory(Path.Combine(root, d)).FullName).ToArray()
        ' Name and matching passwords are filled in, but the expert button is clicked instead of
        ' OK, so the dialog leads on to the expert set-up form rather than creating a workspace.
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f)
                                                                 Dim d = CType(f, Form_Password_DPW)
                                                                 d.TextBox_workspacename.Text = "Work"
                                                                 d.TextBox_Password.Text = "Wsp-pass1"
                                                                 d.TextBox_Password2.Text = "Wsp-pass1"
                                                                 d.GoToExpert_Button.PerformClick()
                                                             End Sub)
        ' Mono shows the set-up form while its Load still waits for the password dialog.
        UI.Answer(Function(f) TypeOf f Is Form_Setup_Workspace AndAlso Not Application.OpenForms.OfType(Of Form_Password_DPW)().Any(Function(d) d.Visible), Sub(f)
                                                                    Dim s = CType(f, Form_Setup_Workspace)
                                                                    ' Switches the expert set-up form to its second tab
                                                                    ' before any drive button is pressed.
                                                                    s.expertTabControl.SelectedIndex = 1
                                                                    For i = 0 To 2
                                                                        ' The folder answer is queued before each click
                                                                        ' because the click opens the folder dialog; for i =
                                                                        ' 0 the name is GetDrive1_Button and it receives
                                                                        ' folder A, so drive n gets drives(n - 1).
                                                                        FileDialogs.AnswerFolderDialog(drives(i))
                                                                        CType(UI.AllControls(s).First(Function(c) c.Name = "GetDrive" & (i + 1) & "_Button"), Button).PerformClick()
                                                                    Next
                                                                    ' Answered by its title, so the save dialog opened
                                                                    ' by the Save button stores the workspace file as
                                                                    ' Work.CaltaTor in the test's root folder.
                                                                    FileDialogs.AnswerFileDialog("CaltaTor - Save the Workspace File", Path.Combine(root, "Work.CaltaTor"))
                                                                    s.Button_Save.PerformClick()
                                                                End Sub)
        ' The click runs on the forms' thread and Pump(300) gives the dialogs time to open and be
        ' answered; the Finally drops any answer left over, so a failed run cannot answer a later
        ' test's dialogs.
        Try
            UI.Run(Sub()
                       Program.MainForm.Button_Setup.PerformClick()
                       UI.Pump(300)
                   End Sub)
        Finally
            UI.ClearAnswers()
        End Try
        Assert.True(File.Exists(Path.Combine(root, "Work.CaltaTor")))
        Dim index = Workspace.Workspace_Current_Index
        Assert.Equal("Work", Workspace.WS_Name(index))
        ' The three chosen folders must appear in order as fragment directories 1 to 3, matching
        ' the order of the GetDrive buttons.
        Assert.StartsWith(drives(0), Workspace.WS_CaltaTor_FragmentDirectory1(index))
        Assert.StartsWith(drives(1), Workspace.WS_CaltaTor_FragmentDirectory2(index))
        Assert.StartsWith(drives(2), Workspace.WS_CaltaTor_FragmentDirectory3(index))
        Assert.Equal(GlobalVariables.CaltaTor_RootTextWorkspace & "Work", TreeRoot())
    End Sub

    <Fact>
    Public Sub CreateRefusesEmptyNameDifferentPasswordsAndNameInUse()
        FirstRunWithWorkspace("Private", "Wsp-pass1")
        Dim other = NewFolder()
        ' Matched by StartsWith, one answer per refusal text; each message box is closed with OK
        ' so the same password dialog stays open for the next attempt.
        Dim refusals = {"Please enter a workspace name.", "Both Passwords must match.", "'Private' exists already as a Workspace Name."}
        For Each refusal In refusals
            ' A copy per pass, so each registered predicate keeps its own refusal text.
            Dim t = refusal
            UI.Answer(Function(f) UI.MessageText(f).StartsWith(t), Sub(f) UI.Click(f, "OK"))
        Next
        ' One dialog goes through all three refusals in turn: an empty name, a second password
        ' that differs, and finally the name already in use, this time with a folder chosen so
        ' that only the name can be refused.
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f)
                                                                 Dim d = CType(f, Form_Password_DPW)
                                                                 d.TextBox_Password.Text = "Wsp-pass1"
                                                                 d.TextBox_Password2.Text = "Wsp-pass1"
                                                                 d.Login_OK.PerformClick()
                                                                 d.TextBox_workspacename.Text = "Other"
                                                                 d.TextBox_Password2.Text = "Wsp-pass2"
                                                                 d.Login_OK.PerformClick()
                                                                 d.TextBox_workspacename.Text = "Private"
                                                                 d.TextBox_Password2.Text = "Wsp-pass1"
                                                                 FileDialogs.AnswerFolderDialog(other)
                                                                 d.SelectDrive_Button.PerformClick()
                                                                 d.Login_OK.PerformClick()
                                                             End Sub)
        ' The next password dialog that appears is cancelled, so the set-up ends without a second
        ' workspace.
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f) CType(f, Form_Password_DPW).Cancel_Button.PerformClick())
        Try
            UI.Run(Sub()
                       Program.MainForm.Button_Setup.PerformClick()
                       UI.Pump(300)
                   End Sub)
            ' No answer may be left unused, so every refusal message and both password dialogs
            ' really appeared.
            Assert.Equal(0, UI.Pending())
        Finally
            UI.ClearAnswers()
        End Try
        Assert.Equal(1, Code_Base.Workspace_Count())
        ' The folder picked for the refused name must stay empty, so a refused set-up writes
        ' nothing to disk.
        Assert.Empty(Directory.GetFileSystemEntries(other))
    End Sub

    <Fact>
    Public Sub MountButtonAfterRestart()
        Dim file = Path.Combine(FirstRunWithWorkspace("Private", "Wsp-pass1"), "Private.CaltaTor")
        Restart()
        ' The last used workspaces survive the restart, so no set-up opens; nothing is mounted yet.
        Assert.Contains(file, Code_FileOperations.Workspace_lastused(""))
        ' Before the mount the tree shows the plain root text and the workspace list is empty.
        Assert.Equal(GlobalVariables.CaltaTor_RootText, TreeRoot())
        Assert.Equal(0, Program.MainForm.Workspace_ComboBox.Items.Count)
        MountBy(Sub() Program.MainForm.Mount_Workspace_Button.PerformClick(), file, "Wsp-pass1")
        Dim index = Workspace.Workspace_Current_Index
        Assert.Equal("Private", Workspace.WS_Name(index))
        Dim shown As String = Nothing
        ' Controls are read through UI.Run, so the value is taken on the forms' thread.
        UI.Run(Sub() shown = Program.MainForm.Workspace_ComboBox.Text)
        Assert.Equal("Private", shown)
        Assert.Equal(GlobalVariables.CaltaTor_RootTextWorkspace & "Private", TreeRoot())
    End Sub

    <Fact>
    Public Sub WrongPasswordMountsNothing()
        Dim file = Path.Combine(FirstRunWithWorkspace("Private", "Wsp-pass1"), "Private.CaltaTor")
        Restart()
        ' With nothing mounted, a click on the tree root opens the workspace file.
        MountBy(Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Program.MainForm.Tv1, {EventArgs.Empty}), file, "Wrong-pass")
        ' MountBy puts its Seen texts back after clearing the answers, which is why the message
        ' about the wrong password can still be found here.
        Assert.Contains(UI.Seen, Function(s) s.Contains("[Password incorrect.]"))
        ' An index of 0 stands for nothing mounted, and no workspace is counted either.
        Assert.Equal(0, Workspace.Workspace_Current_Index)
        Assert.Equal(0, Code_Base.Workspace_Count())
        Assert.Equal(0, Program.MainForm.Workspace_ComboBox.Items.Count)
        Assert.Equal(GlobalVariables.CaltaTor_RootText, TreeRoot())
    End Sub

    <Fact>
    Public Sub SwitchThroughTheComboBox()
        FirstRunWithWorkspace("Private", "Wsp-pass1")
        Dim first = Workspace.Workspace_Current_Index
        Dim second = NewFolder()
        ' The second workspace gets its own new folder, and its file is saved there as
        ' Second.CaltaTor.
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f) FillDPW(f, "Second", "Wsp-pass2", second))
        FileDialogs.AnswerFileDialog("CaltaTor - Save the Workspace File", Path.Combine(second, "Second.CaltaTor"))
        Try
            UI.Run(Sub()
                       Program.MainForm.Button_Setup.PerformClick()
                       UI.Pump(300)
                   End Sub)
            ' A workspace just set up becomes the current one, so the switch below has something
            ' to switch away from.
            Assert.Equal("Second", Workspace.WS_Name(Workspace.Workspace_Current_Index))
            UI.Run(Sub()
                       ' FindStringExact finds the list entry named Private; selecting it has to
                       ' make the first workspace current again.
                       Program.MainForm.Workspace_ComboBox.SelectedIndex = Program.MainForm.Workspace_ComboBox.FindStringExact("Private")
                       UI.Pump(300)
                   End Sub)
        Finally
            UI.ClearAnswers()
        End Try
        Assert.Equal(first, Workspace.Workspace_Current_Index)
        Assert.Equal(GlobalVariables.CaltaTor_RootTextWorkspace & "Private", TreeRoot())
        ' The Free licence allows one workspace: with two mounted the Mount button is switched off.
        Dim enabled As Boolean = True
        UI.Run(Sub() enabled = Program.MainForm.Mount_Workspace_Button.Enabled)
        Assert.False(enabled)
    End Sub

    <Fact>
    Public Sub UnmountWithTheStopButton()
        FirstRunWithWorkspace("Private", "Wsp-pass1")
        UI.Run(Sub()
                   ' The stop button unmounts the only workspace, so afterwards the index is 0,
                   ' the list is empty and the tree falls back to the plain root text.
                   Program.MainForm.Workspace_stop_Button.PerformClick()
                   UI.Pump(200)
               End Sub)
        Assert.Equal(0, Workspace.Workspace_Current_Index)
        Assert.Equal(0, Program.MainForm.Workspace_ComboBox.Items.Count)
        Assert.Equal(GlobalVariables.CaltaTor_RootText, TreeRoot())
    End Sub

    ''' <summary>The text of the tree's root, read on the forms' thread.</summary>
    Private Shared Function TreeRoot() As String
        Dim text As String = Nothing
        ' Reads the first node, so the tree is expected to have at least one node.
        UI.Run(Sub() text = Program.MainForm.Tv1.Nodes(0).Text)
        Return text
    End Function

    Private Shared Function NewFolder() As String
        ' The "N" format gives 32 hex digits without hyphens and the first 6 are kept, for example
        ' ct-3f9a1c in the temp folder; FullName returns the absolute path of the created folder.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ct-" & Guid.NewGuid().ToString("N").Substring(0, 6))).FullName
    End Function

    Private Shared Sub FillDPW(ByVal f As Form, ByVal name As String, ByVal password As String, ByVal folder As String)
        Dim d = CType(f, Form_Password_DPW)
        d.TextBox_workspacename.Text = name
        d.TextBox_Password.Text = password
        d.TextBox_Password2.Text = password
        ' The folder answer has to be queued before the click, because the drive button opens the
        ' folder dialog; OK comes last, after name, both passwords and folder are set.
        FileDialogs.AnswerFolderDialog(folder)
        d.SelectDrive_Button.PerformClick()
        d.Login_OK.PerformClick()
    End Sub

    ''' <summary>A new user whose first run creates a workspace in a new folder; returns the folder.</summary>
    Private Shared Function FirstRunWithWorkspace(ByVal name As String, ByVal password As String) As String
        Program.FreshUser()
        Dim root = NewFolder()
        ' All answers are registered before StartAndLogIn, because the dialogs open while the
        ' start is still running; the client log-in is answered first, then the workspace set-up
        ' in the new folder.
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, "anna", "Secret-1", "Secret-1"))
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f) FillDPW(f, name, password, root))
        ' The workspace file is saved in the same folder as its storage, named after the
        ' workspace, which is the path callers build from the returned folder.
        FileDialogs.AnswerFileDialog("CaltaTor - Save the Workspace File", Path.Combine(root, name & ".CaltaTor"))
        Program.StartAndLogIn()
        ' Checks that the first run really mounted the new workspace as the current one.
        Assert.Equal(name, Workspace.WS_Name(Workspace.Workspace_Current_Index))
        Return root
    End Function

    ''' <summary>Ends the session as closing the program would, keeps the settings, starts again and logs in.</summary>
    Private Shared Sub Restart()
        Program.EndSession()
        ' After EndSession the restart asks for the client log-in again, answered with the same
        ' user and password.
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, "anna", "Secret-1", "Secret-1"))
        Program.StartAndLogIn()
    End Sub

    ''' <summary>Mounts through the click: the workspace file in the open dialog, then its password.</summary>
    Private Shared Sub MountBy(ByVal click As Action, ByVal file As String, ByVal password As String)
        ' The open dialog receives the workspace file, so the password dialog that follows only
        ' needs the password and not a name.
        FileDialogs.AnswerFileDialog("CaltaTor - Please Select a Workspace File", file)
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f)
                                                                 Dim d = CType(f, Form_Password_DPW)
                                                                 d.TextBox_Password.Text = password
                                                                 d.Login_OK.PerformClick()
                                                             End Sub)
        ' With a wrong password the incorrect-password box is closed with OK, so the run goes on
        ' instead of waiting on it; with the right password this answer is simply never used.
        UI.Answer(Function(f) UI.MessageText(f) = "Password incorrect.", Sub(f) UI.Click(f, "OK"))
        Try
            UI.Run(Sub()
                       click()
                       UI.Pump(300)
                   End Sub)
        Finally
            ' The Seen texts are copied before the answers are cleared and then added back, so the
            ' caller can still check which messages appeared.
            Dim seen = UI.Seen.ToList()
            UI.ClearAnswers()
            UI.Seen.AddRange(seen)
        End Try
    End Sub
End Class

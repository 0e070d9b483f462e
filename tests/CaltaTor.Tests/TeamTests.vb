''' <summary>Team (multi-user) workspaces of the licensed version: users, rights, activation, master record, audit trail.</summary>
Public Class TeamTests

    ''' <summary>The licensed version, set as the program sets it after a good licence, then the program's own GUI setting.</summary>
    Friend Shared Sub Licensed()
        ' Both steps run on the forms' thread in one UI.Run call, with the licence value set
        ' before the GUI setting is run.
        UI.Run(Sub()
                   LicenseIdentification.WhoAmI = CaltaTor_Version.Enterprise
                   LicenseHandling.GUISettingForLicenseAndWorkspaceType(False, -1)
               End Sub)
    End Sub

    ''' <summary>
    ''' This holds the name of the user whose session is open, or Nothing when there is none. LogIn
    ''' uses it to know whose settings to keep before the next user starts.
    ''' </summary>
    Private Shared LoggedIn As String
    ''' <summary>
    ''' This maps each user name to a snapshot of every setting (name to value), taken when that
    ''' user's session ends. The snapshot is put back at that user's next LogIn, and CreateTeam
    ''' clears it so each test starts without kept settings.
    ''' </summary>
    Private Shared ReadOnly KeptSettings As New Dictionary(Of String, Dictionary(Of String, Object))

    ''' <summary>
    ''' A log-in of that user on the licensed version, with the settings that user had at the last log-out (none at the first).
    ''' </summary>
    Friend Shared Sub LogIn(ByVal user As String)
        Dim settings = CaltaTor.My.MySettings.Default
        If LoggedIn IsNot Nothing Then
            ' The snapshot is built on the forms' thread from every SettingsProperty of the
            ' default settings, reading each value by its name.
            UI.Run(Sub() KeptSettings(LoggedIn) = settings.Properties.Cast(Of System.Configuration.SettingsProperty)().ToDictionary(Function(p) p.Name, Function(p) settings(p.Name)))
        End If
        ' This is called only after the previous user's values have been copied out above.
        Program.FreshUser()
        ' A user logging in for the first time has no entry, so nothing is restored for that user.
        If KeptSettings.ContainsKey(user) Then
            UI.Run(Sub()
                       For Each kept In KeptSettings(user)
                           settings(kept.Key) = kept.Value
                       Next
                       ' The settings are saved once, after every kept value is put back and
                       ' before the program is started below.
                       settings.Save()
                   End Sub)
        End If
        ' The name is recorded before the start, so the next LogIn snapshots this user's settings.
        LoggedIn = user
        ' The password form is answered for whichever user is given, always with the same password
        ' twice. The answer must be queued before StartAndLogIn opens the form.
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, user, "Secret#1", "Secret#1"))
        Program.StartAndLogIn()
        ' Another account on this machine has another device ID (it holds the account name); without it both users' records get one file name.
        If user <> "anna" Then UserLocalData.ThisComputerMACCPU = "7" & UserLocalData.ThisComputerMACCPU.Substring(1)
        ' This runs last, so every LogIn ends on the licensed version with its GUI setting
        ' applied.
        Licensed()
    End Sub

    ''' <summary>Anna creates the team workspace "Team" in three folders of the expert set-up; gives its folder.</summary>
    Friend Shared Function CreateTeam() As String
        ' A fresh temporary folder is made for each call, named "team-" plus the first six hex
        ' digits of a new GUID, so tests never share workspace files.
        Dim root = Path.Combine(Path.GetTempPath(), "team-" & Guid.NewGuid().ToString("N").Substring(0, 6))
        For Each d In {"S1", "S2", "S3"}
            Directory.CreateDirectory(Path.Combine(root, d))
        Next
        ' Both are reset so the LogIn below snapshots no earlier user and restores no settings for
        ' anna.
        LoggedIn = Nothing
        KeptSettings.Clear()
        LogIn("anna")
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f)
                                                                 Dim d = CType(f, Form_Password_DPW)
                                                                 d.TextBox_workspacename.Text = "Team"
                                                                 d.TextBox_Password.Text = "Wsp-pass1"
                                                                 d.TextBox_Password2.Text = "Wsp-pass1"
                                                                 ' The set-up answer is queued from inside this
                                                                 ' handler, just before the click that opens the
                                                                 ' set-up form.
                                                                 AnswerExpertSetUp(root)
                                                                 d.GoToExpert_Button.PerformClick()
                                                             End Sub)
        ' These answers are queued before the Setup click and each matches its dialog by title.
        ' The box answer needs the exact title and a message box, so it never takes the file
        ' dialog whose title begins with the same words.
        FileDialogs.AnswerFileDialog("CaltaTor - Save the Workspace File", Path.Combine(root, "Team.CaltaTor"))
        UI.AnswerBox("CaltaTor - Save the Masterrecord", "OK")
        FileDialogs.AnswerFileDialog("CaltaTor - Save the Masterrecord in a SAFE place", Path.Combine(root, "Team.MxCaltaTor"))
        ' The Finally clears the answers even when the assertion fails, so no leftover answer can
        ' be used by a dialog in the next test.
        Try
            UI.Run(Sub()
                       Program.MainForm.Button_Setup.PerformClick()
                       ' Messages are pumped for 300 ms after the click, so dialogs that open late
                       ' are answered before the pending check.
                       UI.Pump(300)
                   End Sub)
            ' On failure, the message lists the titles seen, the program's audit trail, and the
            ' third column of each row in the system audit trail list.
            Assert.True(0 = UI.Pending(), "unanswered: " & String.Join(" | ", UI.Seen) & String.Join(vbLf, Program.AuditTrail()) & vbLf & String.Join(vbLf, Program.MainForm.ListView_SystemAuditTrail.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text)))
        Finally
            UI.ClearAnswers()
        End Try
        ' The caller gets the folder that holds S1 to S3, Team.CaltaTor and Team.MxCaltaTor.
        Return root
    End Function

    ''' <summary>The expert set-up (queued once name and password are given): three folders, team functions on, Save.</summary>
    Private Shared Sub AnswerExpertSetUp(ByVal root As String)
        UI.Answer(Function(f) TypeOf f Is Form_Setup_Workspace, Sub(f)
                                                                    Dim s = CType(f, Form_Setup_Workspace)
                                                                    ' The expert tab is selected before the drive
                                                                    ' buttons are clicked.
                                                                    s.expertTabControl.SelectedIndex = 1
                                                                    ' All three folder answers match any folder dialog,
                                                                    ' so they are used in queue order: S1 for the first
                                                                    ' GetDrive click, then S2, then S3.
                                                                    For Each n In {1, 2, 3}
                                                                        FileDialogs.AnswerFolderDialog(Path.Combine(root, "S" & n))
                                                                    Next
                                                                    s.GetDrive1_Button.PerformClick()
                                                                    s.GetDrive2_Button.PerformClick()
                                                                    s.GetDrive3_Button.PerformClick()
                                                                    s.TeamFunctionsEnabledRadioButton.Checked = True
                                                                    ' Save is clicked last, after the three folders and
                                                                    ' the team switch are set.
                                                                    s.Button_Save.PerformClick()
                                                                End Sub)
    End Sub
    <Fact>
    Public Sub CreateTeamWorkspaceMakesTheCreatorAdmin()
        Dim root = CreateTeam()
        Dim index = Workspace.Workspace_Current_Index
        Assert.Equal("Team", Workspace.WS_Name(index))
        Assert.Equal(Workspace_Type.MultiUser, Workspace.WS_Type(index))
        Assert.Equal(CaltaTor_UserRoles.Admin, UserIdentityRecord.LocalUser.UIR_Role)
        Assert.True(UserIdentityRecord.LocalUser.UIR_Activated)
        Assert.True(File.Exists(Path.Combine(root, "Team.MxCaltaTor")))
    End Sub
    ''' <summary>The user logs in and mounts the team workspace file through Mount workspace.</summary>
    Friend Shared Sub Mounts(ByVal root As String, ByVal user As String)
        ' LogIn runs first, so the mount happens in that user's session with that user's kept
        ' settings.
        LogIn(user)
        FileDialogs.AnswerFileDialog("CaltaTor - Please Select a Workspace File", Path.Combine(root, "Team.CaltaTor"))
        ' The OK answer only keeps the run from blocking on this box. The assertion below still
        ' fails if the refusal number was seen.
        UI.AnswerBox("CaltaTor - User", "OK") ' a refused user record (#1140) fails the mount, not the run
        Try
            UI.Run(Sub()
                       Program.MainForm.Mount_Workspace_Button.PerformClick()
                       UI.Pump(300)
                   End Sub)
            ' Seen is checked here because the Finally then empties it.
            Assert.False(UI.Seen.Any(Function(t) t.Contains("#1140")), user & ": " & String.Join(" | ", UI.Seen))
        Finally
            UI.ClearAnswers()
        End Try
    End Sub
    <Fact>
    Public Sub SecondUserWaitsForActivation()
        Dim root = CreateTeam()
        ' bert mounts a workspace that anna created, so his record is expected to be a User who is
        ' not yet activated.
        Mounts(root, "bert")
        Assert.Equal("Team", Workspace.WS_Name(Workspace.Workspace_Current_Index))
        Assert.Equal("bert", UserIdentityRecord.LocalUser.UIR_Username)
        Assert.Equal(CaltaTor_UserRoles.User, UserIdentityRecord.LocalUser.UIR_Role)
        Assert.False(UserIdentityRecord.LocalUser.UIR_Activated)
        UI.Run(Sub()
                   Assert.True(Program.MainForm.Panel_UserActivated.Visible, "waiting picture")
                   Assert.False(Program.MainForm.TabControl_Files.Enabled, "files closed")
               End Sub)
    End Sub

    ''' <summary>The User tab's rows as "name|role|state", after its Refresh button.</summary>
    Friend Shared Function RefreshedUsers() As List(Of String)
        Dim rows As List(Of String) = Nothing
        UI.Run(Sub()
                   ' Index 3 selects the User tab. Refresh is clicked before the rows are read, so
                   ' changes made by earlier calls show up.
                   Program.MainForm.SuperTabControl3.SelectedTabIndex = 3
                   Program.MainForm.UserRefreshButton.PerformClick()
                   ' Each row is its text and sub-items 1 and 2 joined by "|", for example
                   ' "bert|User|Waiting".
                   rows = Program.MainForm.UserListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(2).Text).ToList()
               End Sub)
        Return rows
    End Function

    ''' <summary>Selects the user's row and runs the main form's handler of that button (Edit privileges, Delete user).</summary>
    Friend Shared Sub OnUserRow(ByVal user As String, ByVal handler As String)
        UI.Run(Sub()
                   ' First throws when no row has that name, and UI.Run then rethrows the
                   ' exception to the test.
                   Dim row = Program.MainForm.UserListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = user)
                   row.Selected = True
                   Program.MainForm.UserListView.FocusedItem = row
                   ' The handler is not public, so it is found by reflection and called with the
                   ' main form as sender and empty event args, as a click would pass them.
                   GetType(Form_CaltaTor).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Program.MainForm, {Program.MainForm, EventArgs.Empty})
                   ' Messages are pumped for 200 ms so the dialogs the handler opens are answered
                   ' before the pending check.
                   UI.Pump(200)
               End Sub)
        ' A pending answer means an expected dialog never appeared. The message lists the titles
        ' that were seen.
        Assert.True(0 = UI.Pending(), "unanswered: " & String.Join(" | ", UI.Seen))
        UI.ClearAnswers()
    End Sub

    ''' <summary>The admin activates the user as User with those rights (Form_UserRights, Save).</summary>
    Friend Shared Sub Activate(ByVal user As String, ByVal ParamArray rights() As String)
        UI.Answer(Function(f) TypeOf f Is Form_UserRights, Sub(f)
                                                               Dim r = CType(f, Form_UserRights)
                                                               r.CheckBox_Activate.Checked = True
                                                               r.RadioButton_User.Checked = True
                                                               ' Every check box other than Activate is set from
                                                               ' the rights list by its control name, so any right
                                                               ' not named is unticked. A name that matches no box
                                                               ' has no effect.
                                                               For Each box In UI.AllControls(r).OfType(Of CheckBox)().Where(Function(c) c IsNot r.CheckBox_Activate)
                                                                   box.Checked = rights.Contains(box.Name)
                                                               Next
                                                               r.Button_Save.PerformClick()
                                                           End Sub)
        OnUserRow(user, "UserPrivilegesButton_Click")
    End Sub

    <Fact>
    Public Sub AdminActivatesUserWhoThenOpensFiles()
        Dim root = CreateTeam()
        ' The password is kept before bert mounts, so it can be compared with the key bert gets
        ' later.
        Dim workspacePassword = Workspace.WS_DPW(Workspace.Workspace_Current_Index)
        Mounts(root, "bert")
        ' anna mounts again so that the admin's session is current while the User tab is used.
        Mounts(root, "anna")
        ' Sorting makes the comparison independent of the list's row order.
        Assert.Equal({"anna|Admin|Active", "bert|User|Waiting"}, RefreshedUsers().OrderBy(Function(r) r))
        ' Cancel changes nothing.
        UI.Answer(Function(f) TypeOf f Is Form_UserRights, Sub(f)
                                                               CType(f, Form_UserRights).CheckBox_Activate.Checked = True
                                                               CType(f, Form_UserRights).Button_Cancel.PerformClick()
                                                           End Sub)
        ' With Cancel, bert's row must stay Waiting, as checked below.
        OnUserRow("bert", "UserPrivilegesButton_Click")
        Assert.Contains("bert|User|Waiting", RefreshedUsers())
        Activate("bert", "CheckBox_checkout", "CheckBox_checkin")
        Assert.Contains("bert|User|Active", RefreshedUsers())

        ' bert mounts again so that his activation takes effect in his own session.
        Mounts(root, "bert")
        Assert.True(UserIdentityRecord.LocalUser.UIR_Activated)
        ' This is the rights string expected when only check-out and check-in are ticked.
        Assert.Equal("110100", UserIdentityRecord.LocalUser.UIR_UserRights)
        UI.Run(Sub()
                   Assert.False(Program.MainForm.Panel_UserActivated.Visible, "no waiting picture")
                   Assert.True(Program.MainForm.TabControl_Files.Enabled, "files open")
                   ' The key exchange gave bert the workspace's file key.
                   Assert.Equal(workspacePassword, Code_UserHandling.GetPassword(CaltaTor_FileType.File_ContentData, String.Empty))
               End Sub)
    End Sub

    <Fact>
    Public Sub AuditExportMergesTheStoragePlacesLogs()
        Dim root = CreateTeam()
        Mounts(root, "anna")
        Dim index = Workspace.Workspace_Current_Index
        ' Each of the three storage places has a .CaltaTor.Logfiles subfolder, and the probe entry
        ' must reach all three.
        Dim logs = {Workspace.WS_CaltaTor_FragmentDirectory1(index), Workspace.WS_CaltaTor_FragmentDirectory2(index), Workspace.WS_CaltaTor_FragmentDirectory3(index)}.Select(Function(d) Path.Combine(d, ".CaltaTor.Logfiles")).ToList()
        UI.Run(Sub() LogFileAddEntry_main("Team audit probe", 1, "plan.pdf", index))
        ' The copies to the storage places are written by threads.
        HostedStorage.WaitFor(Function() logs.All(Function(d) Directory.Exists(d) AndAlso Directory.GetFiles(d).Any(Function(f) File.ReadAllText(f).Contains("Team audit probe"))))
        Assert.Equal({"anna|Admin|Active"}, RefreshedUsers())
        Dim exported As String = Nothing
        ' The export's confirmation box is matched by its message text, not its title.
        UI.Answer(Function(f) UI.MessageText(f) = "Report pasted to Clipboard", Sub(f) UI.Click(f, "OK"))
        UI.Run(Sub()
                   Program.MainForm.SuperTabControl3.SelectedTabIndex = 4
                   Program.MainForm.Audit_Export_Button.PerformClick()
                   exported = Clipboard.GetText()
               End Sub)
        Assert.True(0 = UI.Pending(), "unanswered: " & String.Join(" | ", UI.Seen))
        UI.ClearAnswers()
        Dim lines = exported.Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("Date Time;User Name;Origin;Client Account Name;Workspace;Client ID;Action;Document", lines(0))
        ' Single checks that the probe, which is written to three log folders, appears only once
        ' in the merged export.
        Assert.Single(lines.Where(Function(l) l.Contains(";Team audit probe;plan.pdf")))
        Assert.Contains(lines, Function(l) l.Contains(";Mounting workspace;"))
    End Sub

    <Fact>
    Public Sub RightsAreEnforcedForUsersNotForTheAdmin()
        Dim root = CreateTeam()
        Mounts(root, "anna")
        Assert.Equal({"anna|Admin|Active"}, RefreshedUsers())
        ' An admin must be granted each of these four permission codes.
        For Each code In {"120", "140", "310", "490"}
            Assert.True(UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, code, True, False), "admin refused " & code)
        Next
        ' Anna gives up the admin role: a user with check-out and check-in only.
        Activate("anna", "CheckBox_checkout", "CheckBox_checkin")
        Assert.Equal(CaltaTor_UserRoles.User, UserIdentityRecord.LocalUser.UIR_Role)
        Dim dropped = Path.Combine(root, "plan.txt")
        File.WriteAllText(dropped, "plan")
        ' Two OK answers are queued, one for each expected refusal: the dropped file and the
        ' export.
        UI.AnswerBox("CaltaTor - User Permissions", "OK")
        UI.AnswerBox("CaltaTor - User Permissions", "OK")
        UI.Run(Sub()
                   ' DragDropHandle returning False means the dropped file was not added.
                   Assert.False(DragDropHandle({dropped}, False), "files added")
                   Assert.False(Program.MainForm.DeleteToolStripMenuItem.Enabled, "delete offered")
                   Assert.False(Program.MainForm.Audit_Export_Button.Enabled, "export offered")
                   ' The export is called directly, even though its button is disabled, so its
                   ' refusal message appears.
                   LogfileExport()
               End Sub)
        ' Both refusals (add, export) answered with the code's message.
        Assert.Contains(UI.Seen, Function(s) s.Contains("You don't have permission to perform this action."))
        Assert.Equal(0, UI.Pending())
        UI.ClearAnswers()
    End Sub

    <Fact>
    Public Sub AdminDeletesAUserButNotHimself()
        Dim root = CreateTeam()
        Mounts(root, "bert")
        Mounts(root, "anna")
        Assert.Equal({"anna|Admin|Active", "bert|User|Waiting"}, RefreshedUsers().OrderBy(Function(r) r))
        ' Only one OK answer is queued, for the box refusing anna's self-deletion. Deleting bert
        ' must open no box, or the pending check in OnUserRow fails.
        UI.AnswerBox("CaltaTor - delete user", "OK")
        OnUserRow("anna", "DeleteUser_Button_Click") ' answered: "You can not delete yourself."
        OnUserRow("bert", "DeleteUser_Button_Click")
        Assert.Equal({"anna|Admin|Active"}, RefreshedUsers())
    End Sub

    <Fact>
    Public Sub ReestablishAdminFromTheMasterRecord()
        Dim root = CreateTeam()
        Mounts(root, "anna")
        Assert.Equal({"anna|Admin|Active"}, RefreshedUsers())
        ' Activating anna as a User with check-out only takes away her admin role.
        Activate("anna", "CheckBox_checkout")
        Assert.Equal({"anna|User|Active"}, RefreshedUsers())
        ' Here the workspace password form gets only the password twice and Login_OK.
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f)
                                                                 Dim d = CType(f, Form_Password_DPW)
                                                                 d.TextBox_Password.Text = "Wsp-pass1"
                                                                 d.TextBox_Password2.Text = "Wsp-pass1"
                                                                 d.Login_OK.PerformClick()
                                                             End Sub)
        FileDialogs.AnswerFileDialog("CaltaTor - Please select the Masterrecord file", Path.Combine(root, "Team.MxCaltaTor"))
        UI.AnswerBox("CaltaTor - Admin", "OK")
        UI.Run(Sub() Program.MainForm.ReestablisAdmin_Button.PerformClick())
        ' The welcome message must be among the seen titles before ClearAnswers empties them.
        Assert.True(UI.Seen.Any(Function(s) s.Contains("Welcome back.")), String.Join(" | ", UI.Seen))
        UI.ClearAnswers()
        Assert.Equal({"anna|Admin|Active"}, RefreshedUsers())
    End Sub
End Class

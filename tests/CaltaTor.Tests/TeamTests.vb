''' <summary>Team (multi-user) workspaces of the licensed version: users, rights, activation, master record, audit trail.</summary>
Public Class TeamTests

    ''' <summary>The licensed version, set as the program sets it after a good licence, then the program's own GUI setting.</summary>
    Friend Shared Sub Licensed()
        UI.Run(Sub()
                   LicenseIdentification.WhoAmI = CaltaTor_Version.Enterprise
                   LicenseHandling.GUISettingForLicenseAndWorkspaceType(False, -1)
               End Sub)
    End Sub

    ''' <summary>A fresh log-in of that user on the licensed version.</summary>
    Friend Shared Sub LogIn(ByVal user As String)
        Program.FreshUser()
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, user, "Secret#1", "Secret#1"))
        Program.StartAndLogIn()
        Licensed()
    End Sub

    ''' <summary>Anna creates the team workspace "Team" in three folders of the expert set-up; gives its folder.</summary>
    Friend Shared Function CreateTeam() As String
        Dim root = Path.Combine(Path.GetTempPath(), "team-" & Guid.NewGuid().ToString("N").Substring(0, 6))
        For Each d In {"S1", "S2", "S3"}
            Directory.CreateDirectory(Path.Combine(root, d))
        Next
        LogIn("anna")
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f)
                                                                 Dim d = CType(f, Form_Password_DPW)
                                                                 d.TextBox_workspacename.Text = "Team"
                                                                 d.TextBox_Password.Text = "Wsp-pass1"
                                                                 d.TextBox_Password2.Text = "Wsp-pass1"
                                                                 AnswerExpertSetUp(root)
                                                                 d.GoToExpert_Button.PerformClick()
                                                             End Sub)
        FileDialogs.AnswerFileDialog("CaltaTor - Save the Workspace File", Path.Combine(root, "Team.CaltaTor"))
        UI.AnswerBox("CaltaTor - Save the Masterrecord", "OK")
        FileDialogs.AnswerFileDialog("CaltaTor - Save the Masterrecord in a SAFE place", Path.Combine(root, "Team.MxCaltaTor"))
        Try
            UI.Run(Sub()
                       Program.MainForm.Button_Setup.PerformClick()
                       UI.Pump(300)
                   End Sub)
            Assert.True(0 = UI.Pending(), "unanswered: " & String.Join(" | ", UI.Seen) & String.Join(vbLf, Program.AuditTrail()) & vbLf & String.Join(vbLf, Program.MainForm.ListView_SystemAuditTrail.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text)))
        Finally
            UI.ClearAnswers()
        End Try
        Return root
    End Function

    ''' <summary>The expert set-up (queued once name and password are given): three folders, team functions on, Save.</summary>
    Private Shared Sub AnswerExpertSetUp(ByVal root As String)
        UI.Answer(Function(f) TypeOf f Is Form_Setup_Workspace, Sub(f)
                                                                    Dim s = CType(f, Form_Setup_Workspace)
                                                                    s.expertTabControl.SelectedIndex = 1
                                                                    For Each n In {1, 2, 3}
                                                                        FileDialogs.AnswerFolderDialog(Path.Combine(root, "S" & n))
                                                                    Next
                                                                    s.GetDrive1_Button.PerformClick()
                                                                    s.GetDrive2_Button.PerformClick()
                                                                    s.GetDrive3_Button.PerformClick()
                                                                    s.TeamFunctionsEnabledRadioButton.Checked = True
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
    ''' <summary>Another log-in (own settings) mounts the team workspace file through Mount workspace.</summary>
    Friend Shared Sub SecondUserMounts(ByVal root As String, ByVal user As String)
        LogIn(user)
        FileDialogs.AnswerFileDialog("CaltaTor - Please Select a Workspace File", Path.Combine(root, "Team.CaltaTor"))
        Try
            UI.Run(Sub()
                       Program.MainForm.Mount_Workspace_Button.PerformClick()
                       UI.Pump(300)
                   End Sub)
            Assert.True(0 = UI.Pending(), "unanswered: " & String.Join(" | ", UI.Seen))
        Finally
            UI.ClearAnswers()
        End Try
    End Sub

    <Fact>
    Public Sub SecondUserWaitsForActivation()
        Dim root = CreateTeam()
        SecondUserMounts(root, "bert")
        Assert.Equal("Team", Workspace.WS_Name(Workspace.Workspace_Current_Index))
        Assert.Equal("bert", UserIdentityRecord.LocalUser.UIR_Username)
        Assert.Equal(CaltaTor_UserRoles.User, UserIdentityRecord.LocalUser.UIR_Role)
        Assert.False(UserIdentityRecord.LocalUser.UIR_Activated)
        UI.Run(Sub()
                   Assert.True(Program.MainForm.Panel_UserActivated.Visible, "waiting picture")
                   Assert.False(Program.MainForm.TabControl_Files.Enabled, "files closed")
               End Sub)
    End Sub
End Class

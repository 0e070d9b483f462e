''' <summary>Start, log-in, change of client password, lock and the vendor's links, run in this process.</summary>
Public Class LogInTests

    ''' <summary>
    ''' AnswerLogIn records each dialog's title, with " +confirmation" added when the confirmation
    ''' box is visible, so the tests can tell a first-run set-up from a later log-in.
    ''' </summary>
    Private Const SetUpTitle As String = "CaltaTor® - Setup a username and password"
    Private Const LogInTitle As String = "CaltaTor® - Authentication"

    <Fact>
    Public Sub FirstStartSetsUpTheClientPasswordAndOffersAWorkspace()
        ' The windows of an earlier test are closed first, so that StartAndLogIn starts the
        ' program again for a fresh user.
        CloseProgramWindows()
        Program.FreshUser()
        Dim dialogs As New List(Of String)
        ' Answers are used in the order they are registered: a confirmation that differs, its
        ' refusal box, then a matching pair.
        AnswerLogIn("anna", "Secret#1", "Secret#2", dialogs)
        AnswerMessage("Passwords do not match. Try again.", "OK")
        AnswerLogIn("anna", "Secret#1", "Secret#1", dialogs)
        AnswerMessage("CaltaTor® implements a 'zero-knowledge-policy'.", "Yes")
        Dim freeChosen As Boolean = False
        ' Records whether the free licence is already selected when the licence form opens, then
        ' continues with that choice.
        UI.Answer(Function(f) TypeOf f Is Form_License, Sub(f)
                                                            freeChosen = CType(f, Form_License).FreeVersionRadioButton.Checked
                                                            UI.Click(f, CType(f, Form_License).ContinueButton.Text)
                                                        End Sub)
        Dim workspaceSetUp As Boolean = False
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f)
                                                                 ' Records whether the workspace dialog came up in
                                                                 ' set-up mode, then cancels it so the start finishes
                                                                 ' without a workspace.
                                                                 workspaceSetUp = GlobalVariables.CaltaTorFormHeaderSetup = f.Text
                                                                 CType(f, Form_Password_DPW).Cancel_Button.PerformClick()
                                                             End Sub)
        Program.StartAndLogIn()

        Assert.Equal({SetUpTitle & " +confirmation", SetUpTitle & " +confirmation"}, dialogs)
        Assert.Equal(2, Messages.Count)
        Assert.True(freeChosen)
        Assert.Equal(CaltaTor_Version.Free_for_personal_use, LicenseIdentification.WhoAmI)
        Assert.True(workspaceSetUp)
        ' The pattern calls for 20 groups of 1 to 3 digits joined by hyphens: one group, then 19
        ' more each with a leading hyphen.
        Assert.Matches("^\d{1,3}(-\d{1,3}){19}$", UserLocalData.ThisComputerMACCPU)
        Assert.True(MainWindowUsable())
        Assert.Equal(0, MainTab())
    End Sub

    <Fact>
    Public Sub LaterStartRefusesAWrongPairAndOpensOnWorkspaces()
        FirstStart("anna", "Secret#1")
        CloseProgramWindows()
        Dim dialogs As New List(Of String)
        ' The skipped argument leaves the confirmation empty, since a later start only asks for
        ' the name and the password.
        AnswerLogIn("anna", "Secret#2", , dialogs)
        AnswerMessage("Password incorrect.", "OK")
        AnswerLogIn("bert", "Secret#1", , dialogs)
        AnswerMessage("Password incorrect.", "OK")
        AnswerLogIn("anna", "Secret#1", , dialogs)
        Program.StartAndLogIn()

        ' All three dialogs are log-in dialogs with no confirmation box: a wrong password and a
        ' wrong name are each refused with a box before the right pair is accepted.
        Assert.Equal({LogInTitle, LogInTitle, LogInTitle}, dialogs)
        Assert.Equal(2, Messages.Count)
        Assert.Equal(GlobalVariables.CPW_AllowAccess_FullClient, GlobalVariables.CPW_AllowAccess_Status)
        Assert.Equal("anna", UserLocalData.Username)
        Assert.True(MainWindowUsable())
        Assert.Equal(0, MainTab())
    End Sub

    <Fact>
    Public Sub ChangeOfClientPasswordRefusesWrongEntriesAndTheNextLogInNeedsTheNewOne()
        FirstStart("anna", "Secret#1")
        ' Four change answers are queued; the first three fail on the current password, on new
        ' passwords that differ, and on a new password equal to the current one, each followed by
        ' its box, and the fourth is valid.
        AnswerChange("anna", "Wrong#1", "Secret#9", "Secret#9")
        AnswerMessage("Password incorrect.", "OK")
        AnswerChange("anna", "Secret#1", "Secret#9", "Secret#8")
        AnswerMessage("New Passwords must match.", "OK")
        AnswerChange("anna", "Secret#1", "Secret#1", "Secret#1")
        AnswerMessage("Current and new Passwords must not match.", "OK")
        AnswerChange("anna", "Secret#1", "Secret#9", "Secret#9")
        ClickTab(1)
        UI.Run(Sub() Program.MainForm.Password_Button.PerformClick())
        ' Only the three refusals raise a box, and no answer is left over, so the valid change
        ' went through without a message.
        Assert.Equal(3, Messages.Count)
        Assert.Equal(0, UI.Pending())

        Messages.Clear()
        ' The Lock tab asks for the log-in again: the old password must now be refused and the new
        ' one accepted.
        AnswerLogIn("anna", "Secret#1")
        AnswerMessage("Password incorrect.", "OK")
        AnswerLogIn("anna", "Secret#9")
        ClickTab(2)
        Assert.Equal(1, Messages.Count)
        Assert.Equal(0, UI.Pending())
        Assert.Equal(GlobalVariables.CPW_AllowAccess_FullClient, GlobalVariables.CPW_AllowAccess_Status)
    End Sub

    <Fact>
    Public Sub LockLogsOutAndLogInReturnsToWorkspaces()
        FirstStart("anna", "Secret#1")
        ClickTab(1)
        Dim dialogs As New List(Of String)
        Dim lockedTab As Integer = -1
        Dim lockedTabsEnabled As Boolean = True
        ' Registered before AnswerLogIn, this answer only notes which tab is selected and whether
        ' the tabs take input while the log-in dialog is open.
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f)
                                                                 lockedTab = Program.MainForm.SuperTabControl1.SelectedTabIndex
                                                                 lockedTabsEnabled = Program.MainForm.SuperTabControl1.Enabled
                                                             End Sub)
        AnswerLogIn("anna", "Secret#1", , dialogs)
        ClickTab(2)

        Assert.Equal({LogInTitle}, dialogs)
        ' While locked the main window shows tab 4 with its tabs switched off; after the log-in
        ' the Workspaces tab is shown again.
        Assert.Equal(4, lockedTab)
        Assert.False(lockedTabsEnabled)
        Assert.True(MainWindowUsable())
        Assert.Equal(0, MainTab())
    End Sub

    <Fact>
    Public Sub HelpAndUpgradeLinksOpenTheVendorsAddress()
        FirstStart("anna", "Secret#1")
        Dim opened As String = FileTests.Opener()
        ' The Upgrade tab opens the address and falls back to the Workspaces tab; with the two
        ' link clicks on the Help tab, three openings are expected in all.
        ClickTab(5)
        Assert.Equal(0, MainTab())
        ClickTab(4)
        UI.Run(Sub()
                   UI.ClickLink(Program.MainForm.CaltaTor_LinkLabel)
                   UI.ClickLink(Program.MainForm.LinkLabel1)
               End Sub)
        Assert.Equal({"http://www.vendor.example", "http://www.vendor.example", "http://www.vendor.example"}, FileTests.Opened(opened, 3))
    End Sub

    <Fact>
    Public Sub AUserNameOutsideTheRulesIsRefusedWithTheRulesMessage()
        CloseProgramWindows()
        Program.FreshUser()
        ' The doubled quote in the literal is one quote character, so the name ends in a character
        ' outside the rules; the empty name below is refused with the same message.
        AnswerLogIn("anna""", "Secret#1", "Secret#1")
        AnswerMessage("Usernames and Passwords may contain letters (a-z), numbers (0-9) and special characters such as -_'.=", "OK")
        AnswerLogIn("", "Secret#1", "Secret#1")
        AnswerMessage("Usernames and Passwords may contain letters (a-z), numbers (0-9) and special characters such as -_'.=", "OK")
        AnswerLogIn("anna", "Secret#1", "Secret#1")
        Program.StartAndLogIn()

        Assert.Equal(2, Messages.Count)
        Assert.Equal("anna", UserLocalData.Username)
        ' The stored value is the hash of the user name and password joined, with no separator.
        Assert.Equal(Code_Password.Password_CalculateHash("anna" & "Secret#1"), CustomMySettings.Retrieve("CPW_Hash"))
    End Sub

    <Fact>
    Public Sub SettingsKeepTheirValuesWhileTheCallingHomeThreadsWriteToo()
        Program.FreshUser()
        Dim writers As New List(Of Threading.Thread)
        For i As Integer = 1 To 4
            ' Four threads each write and read other keys 15 times while this thread writes
            ' CPW_Hash and reads each value straight back, so each read must return what was just
            ' written.
            Dim t As New Threading.Thread(Sub()
                                              For j As Integer = 1 To 15
                                                  CustomMySettings.Store("ServerLastCall", Now.ToString())
                                                  CustomMySettings.Retrieve("ServerLastCommunication")
                                              Next
                                          End Sub)
            t.Start()
            writers.Add(t)
        Next
        For j As Integer = 1 To 15
            CustomMySettings.Store("CPW_Hash", "hash" & j)
            Assert.Equal("hash" & j, CustomMySettings.Retrieve("CPW_Hash"))
        Next
        ' Joining first means the final checks run after all writers have finished;
        ' LicenseDaystogo is written by none of them and must still read "-1".
        writers.ForEach(Sub(t) t.Join())
        Assert.Equal("hash15", CustomMySettings.Retrieve("CPW_Hash"))
        Assert.Equal("-1", CustomMySettings.Retrieve("LicenseDaystogo"))
    End Sub
End Class

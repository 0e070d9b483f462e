Imports System.Threading

''' <summary>The licence dialog, the free version and calling home to the licence-server stand-in, which refuses every licence.</summary>
Public Class LicenseTests

    ''' <summary>
    ''' Queues the answer for the password dialog, which fills in user "anna" with the same password
    ''' twice. It must be queued before Program.StartAndLogIn, because the dialog is answered as it
    ''' opens.
    ''' </summary>
    Private Shared Sub LogInAnna()
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, "anna", "Secret#1", "Secret#1"))
    End Sub

    ''' <summary>Calls home as the program's calling-home thread does and tells whether the call ended in time.</summary>
    Private Shared Function CallHomeEnds(ByVal action As String) As Boolean
        ' Builds the calling-home worker from the current user, machine id and licence key, and
        ' runs it on a thread of its own. Join returns False if the thread still runs after 10 s,
        ' so a hanging call fails the assert instead of holding the test.
        Dim caller As New LicenseHandling.CallingHomeThread(UserLocalData.Username, UserLocalData.ThisComputerMACCPU, LicenseIdentification.LicenseKey, action)
        Dim t As New Thread(AddressOf caller.CallingHome)
        t.Start()
        Return t.Join(TimeSpan.FromSeconds(10))
    End Function

    ''' <summary>
    ''' Accepts a stored value only if it reads as a date no earlier than started. With started at
    ''' 10:00:00, "10:00:03" passes, while an older stamp or text that is not a date fails.
    ''' </summary>
    Private Shared Function StoredAfter(ByVal started As Date) As Func(Of String, Boolean)
        Return Function(v) IsDate(v) AndAlso CDate(v) >= started
    End Function

    <Fact>
    Public Sub FreeVersionChosenAtStartRunsAsFree()
        LicenseServerStandIn.EnsureRunning()
        Program.FreshUser()
        ' Set before start-up, so ending on Free can only come from the choice made in the licence
        ' dialog.
        LicenseIdentification.WhoAmI = CaltaTor_Version.Enterprise
        Dim licenceDialogShown As Boolean = False
        ' The flag proves that the licence dialog opened at start-up and was answered there.
        UI.Answer(Function(f) TypeOf f Is Form_License, Sub(f)
                                                            licenceDialogShown = True
                                                            CType(f, Form_License).FreeVersionRadioButton.Checked = True
                                                            CType(f, Form_License).ContinueButton.PerformClick()
                                                        End Sub)
        LogInAnna()
        Program.StartAndLogIn()
        ' Opened(opened, 1) at the end reads this opener and expects one page, the one from the
        ' upgrade link clicked below.
        Dim opened = FileTests.Opener()

        Assert.True(licenceDialogShown)
        Assert.Equal(CaltaTor_Version.Free_for_personal_use, LicenseIdentification.WhoAmI)
        ' Tab and form state is read on the forms' thread.
        UI.Run(Sub()
                   Assert.StartsWith("Version: Free", MainForm.ThisVersion_label.Text)
                   Assert.True(MainForm.SuperTabControl1.Tabs(5).Visible, "Upgrade tab shown")
                   Assert.False(MainForm.SuperTabControl3.Tabs(3).Enabled, "User tab off")
                   Assert.False(MainForm.SuperTabControl3.Tabs(4).Enabled, "Audit tab off")
                   Assert.False(CaltaTor.My.MyProject.Forms.Form_Setup_Workspace.TeamFunctions_GroupBox.Enabled, "single-user workspaces only")
                   Assert.False(CaltaTor.My.MyProject.Forms.Form_Setup_Workspace.expertTabControl.TabPages(1).Enabled, "no expert storage set-up")
                   UI.ClickLink(CaltaTor.My.MyProject.Forms.Form_Setup_Workspace.SetupUpgradeLinkLabel2)
               End Sub)
        Assert.Equal({"http://www.vendor-site.example"}, FileTests.Opened(opened, 1))
    End Sub

    <Fact>
    Public Sub KeyThatDoesNotVerifyLeavesTheProgramOnFree()
        LicenseServerStandIn.EnsureRunning()
        Program.FreshUser()
        LogInAnna()
        Program.StartAndLogIn()
        ' Set after log-in, so a Free result below comes from the key that did not verify.
        LicenseIdentification.WhoAmI = CaltaTor_Version.Enterprise
        UI.Answer(Function(f) TypeOf f Is Form_License, Sub(f)
                                                            Dim dialog = CType(f, Form_License)
                                                            dialog.HaveLicenseRadioButton.Checked = True
                                                            ' This text does not verify as a key.
                                                            dialog.LicenseTextBox.Text = "QUJDREVGR0g-not-a-key"
                                                            dialog.ContinueButton.PerformClick()
                                                        End Sub)

        UI.Run(Sub()
                   MainForm.SuperTabControl1.SelectedTabIndex = 1
                   MainForm.LicenseButton.PerformClick()
               End Sub)

        ' No answer is left pending, so the licence dialog did open and took the text.
        Assert.Equal(0, UI.Pending())
        Assert.Equal(CaltaTor_Version.Free_for_personal_use, LicenseIdentification.WhoAmI)
        UI.Run(Sub()
                   Assert.StartsWith("Version: Free", MainForm.ThisVersion_label.Text)
                   Assert.True(MainForm.SuperTabControl1.Tabs(5).Visible, "Upgrade tab shown")
                   Assert.False(MainForm.SuperTabControl3.Tabs(3).Enabled, "User tab off")
               End Sub)
    End Sub

    <Fact>
    Public Sub CallingHomeIsRefusedAndTheRefusalIsStored()
        LicenseServerStandIn.EnsureRunning()
        Program.FreshUser()
        ' Taken one second back, so a reply stored within the same second as the log-in still
        ' counts.
        Dim started As Date = Now.AddSeconds(-1)
        LogInAnna()
        Program.StartAndLogIn()

        ' WaitForSetting polls up to 100 times, 100 ms apart, and returns the last value even if
        ' it was not accepted. The next assert then shows that value.
        Dim lastCommunication = LicenseServerStandIn.WaitForSetting("ServerLastCommunication", StoredAfter(started))
        Assert.True(StoredAfter(started)(lastCommunication), "the server's reply is stored: " & lastCommunication)
        Assert.Equal("-30", CStr(CustomMySettings.Retrieve("LicenseDaystogo")))
        Assert.Equal("14.10.2803", CStr(CustomMySettings.Retrieve("LicenseCurrentVersion")))
        Assert.Equal(CaltaTor_Version.Free_for_personal_use, LicenseIdentification.WhoAmI)
        Assert.True(CallHomeEnds("logout"), "calling home ends after quit")
    End Sub

    <Fact>
    Public Sub WithNoServerCallingHomeFailsQuietly()
        LicenseServerStandIn.WithoutServer(
            Sub()
                Program.FreshUser()
                Dim started As Date = Now.AddSeconds(-1)
                LogInAnna()
                Program.StartAndLogIn()

                ' Without a server, the log-in still gives full client access.
                Assert.Equal(GlobalVariables.CPW_AllowAccess_FullClient, GlobalVariables.CPW_AllowAccess_Status)
                Assert.Equal(CaltaTor_Version.Free_for_personal_use, LicenseIdentification.WhoAmI)
                Assert.True(CallHomeEnds("logout"), "calling home gives up at once")
                ' Nothing was stored after start-up, since no reply arrived.
                Assert.False(StoredAfter(started)(CStr(CustomMySettings.Retrieve("ServerLastCommunication"))))
            End Sub)
    End Sub

    <Fact>
    Public Sub CallingHomesLogEntryReachesTheShownSystemAuditTrail()
        ' Counts the system audit rows whose third column reads "DecryptAES failed".
        Dim failures As Func(Of Integer) = Function() MainForm.ListView_SystemAuditTrail.Items.Cast(Of ListViewItem)().Count(Function(i) i.SubItems(2).Text = "DecryptAES failed")
        Dim before, after As Integer
        LicenseServerStandIn.WithoutServer(
            Sub()
                Program.FreshUser()
                LogInAnna()
                Program.StartAndLogIn()
                ' The count is taken while the server is still down, before the call that is
                ' expected to add one entry.
                UI.Run(Sub() before = failures())
            End Sub)
        ' With the server back, the call reads the last communication, still the plain default: it fails to decrypt and is logged.
        Assert.True(CallHomeEnds("login"))
        UI.Run(Sub()
                   ' Pumping lets queued form work add the log entry to the list before it is
                   ' counted.
                   UI.Pump(200)
                   after = failures()
               End Sub)
        Assert.Equal(before + 1, after)
    End Sub

    <Fact>
    Public Sub SettingsStayReadableWhileCallingHomeStoresTheReplies()
        LicenseServerStandIn.EnsureRunning()
        Program.FreshUser()
        LogInAnna()
        Program.StartAndLogIn()
        ' Six calling-home threads are started in a row. The 200 reads below run while these
        ' threads may be storing replies, and any value that is not numeric is counted.
        For i = 1 To 6
            LicenseHandling.Thread_CallingHome("login")
        Next
        Dim unreadable As Integer = 0
        For i = 1 To 200
            If Not IsNumeric(CustomMySettings.Retrieve("LicenseDaystogo")) Then unreadable += 1
        Next
        Assert.Equal(0, unreadable)
    End Sub

    <Fact>
    Public Sub FreeVersionAllowsOneWorkspace()
        ' This test does not call EnsureRunning, so it does not depend on the licence server.
        Program.FreshUser()
        LogInAnna()
        Program.StartAndLogIn()
        Dim mountWithNone, mountWithOne As Boolean
        UI.Run(Sub()
                   mountWithNone = MainForm.Mount_Workspace_Button.Enabled
                   ' Naming slot 1 stands for one existing workspace. The GUI settings call then
                   ' recomputes the button, and the Finally clears the slot so later checks start
                   ' with none.
                   Workspace.WS_Name(1) = "Mine"
                   Try
                       LicenseHandling.GUISettingForLicenseAndWorkspaceType(False, -1)
                       mountWithOne = MainForm.Mount_Workspace_Button.Enabled
                   Finally
                       Workspace.WS_Name(1) = Nothing
                   End Try
               End Sub)
        Assert.True(mountWithNone, "a first workspace may be mounted")
        Assert.False(mountWithOne, "no second workspace on the free version")
    End Sub
End Class

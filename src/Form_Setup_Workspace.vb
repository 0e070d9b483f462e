''' <summary>
''' Form where the user sets up where a workspace is stored. On load it clears the drive, workspace
''' name and SFTP fields and disables the SFTP and CaltaTor tabs, then takes one of two routes. For
''' a new workspace it calls Workspace_add and acts on the choice left in
''' Global_TemporaryWorkspaceVariables: commit straight away, cancel, or stay open for expert setup.
''' For any other action it mounts the current workspace and closes if the mount fails. While open,
''' the Save button commits the license and selected tab through Workspace_add_Button, and the drive
''' buttons pass a numbered slot to Settings_Workspace_set_Directory.
''' </summary>
Public Class Form_Setup_Workspace

#Region "Buttons"
    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
        ' Create Workspace Now Button pressed.
        Dim License As String = Trim(TextBox_StorageLicense.Text)
        Dim WhichTab As StorageTabTypeSelectionValues
        ' The selected storage tab decides which kind of storage Workspace_add_Button sets up.
        WhichTab = tabs_StorageWhichTabIsSelected()
        Dim CreatedSuccessfully As Boolean = Workspace_add_Button(WhichTab, License) ' adds this workspace to the memory
        ' On failure the form stays open so the user can correct the input and press Save again.
        If CreatedSuccessfully = True Then
            Me.Close()
        End If
    End Sub
#End Region

#Region "Form Functions"

    Private Sub Form_Setup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CaltaTorFormHeaderSetup
        ' The pair (False, -1) is the same one the tab-change handlers pass, so start-up and tab
        ' switching leave the license and workspace-type controls in the same state.
        GUISettingForLicenseAndWorkspaceType(False, -1)
        CaltaTor_Drive1_Label.Text = String.Empty
        CaltaTor_Drive2_Label.Text = String.Empty
        CaltaTor_Drive3_Label.Text = String.Empty
        ' Unlike the three drive labels, the temp drive label is filled with the local temp
        ' working directory rather than cleared.
        CaltaTor_TempDrive_Label.Text = CaltaTorLocalTempWorkingDirectory
        WorkspaceName_Label.Text = String.Empty
        SFTPIP_TextBox1.Text = String.Empty
        SFTPIP_TextBox2.Text = String.Empty
        SFTPIP_TextBox3.Text = String.Empty
        SFTPPort_TextBox1.Text = String.Empty
        SFTPPort_TextBox2.Text = String.Empty
        SFTPPort_TextBox3.Text = String.Empty
        SFTPPassword_TextBox1.Text = String.Empty
        SFTPPassword_TextBox2.Text = String.Empty
        SFTPPassword_TextBox3.Text = String.Empty
        SFTPUser_TextBox1.Text = String.Empty
        SFTPUser_TextBox2.Text = String.Empty
        SFTPUser_TextBox3.Text = String.Empty
        tabs_StorageTabEnable(StorageTabTypeSelectionValues.SFTP, False)
        tabs_StorageTabEnable(StorageTabTypeSelectionValues.CaltaTor, False)
        GUISettingForLicenseAndWorkspaceType(False, -1)
        tabs_StorageTabSetFocus(StorageTabTypeSelectionValues.WindowsShare)
        tabs_StorageExpertTabSetFocus(StorageTabExpertSelectionValues.Simple)
        SimpleDrive_Label.Text = String.Empty
        ' Update and Refresh repaint the cleared controls before the add or mount steps below run.
        Me.Update()
        Me.Refresh()

        Dim CreatedSuccessfully As Boolean
        Dim MountSuccessfully As Boolean
        Dim MountAdditionalResult As Boolean
        Dim TemporaryWorkspaceIterator As Integer

        If Workspace.Workspace_Action = WorkspaceAction.CreateNew Then
            'Initialization for work
            TemporaryWorkspaceIterator = Workspace.Workspace_Current_Index
            Workspace_add()
            WorkspaceName_Label.Text = Global_TemporaryWorkspaceVariables.NameOfWorkspace

            Dim WhichTab As StorageTabTypeSelectionValues

            ' These fields are read only after Workspace_add returns, so the branch follows
            ' whatever Workspace_add left in them.
            Select Case Global_TemporaryWorkspaceVariables.ButtonPressed
                Case WorkspaceSetupActions.Cancel
                    Me.Close()
                    ' Close does not leave the Sub, so the index is still restored after the form
                    ' is told to close.
                    Workspace.Workspace_Current_Index = TemporaryWorkspaceIterator
                Case WorkspaceSetupActions.OK
                    ' myOwnStorage uses the Windows share tab with the simple folder, and every
                    ' other storage type uses the CaltaTor tab with the stored license.
                    If Global_TemporaryWorkspaceVariables.Storagetype = WorkspaceSetupStorageType.myOwnStorage Then
                        SimpleDrive_Label.Text = Global_TemporaryWorkspaceVariables.StorageFolderSimpleSetup
                        WhichTab = StorageTabTypeSelectionValues.WindowsShare
                    Else
                        TextBox_StorageLicense.Text = Global_TemporaryWorkspaceVariables.CaltaTorStorageLicense
                        WhichTab = StorageTabTypeSelectionValues.CaltaTor
                    End If
                    ' The result is not checked here, so the form closes whether or not the
                    ' workspace was added, unlike the Save button.
                    CreatedSuccessfully = Workspace_add_Button(WhichTab, Global_TemporaryWorkspaceVariables.CaltaTorStorageLicense) ' adds this workspace to the memory
                    Me.Close()
                ' No statement runs here, so the form stays open for the expert tabs.
                Case WorkspaceSetupActions.TakeMeToExpertSetup
                    ' let the setup form open then

                Case Else
                    Me.Close()
                    Workspace.Workspace_Current_Index = TemporaryWorkspaceIterator

            End Select
        Else
            'Initialization for work
            TemporaryWorkspaceIterator = Workspace.Workspace_Current_Index

            ' The form closes only when Workspace_Mount returns False, but the saved index is
            ' restored in both cases.
            If Workspace_Mount("", "", True, True, False, String.Empty, MountSuccessfully, False, False, MountAdditionalResult) = False Then
                Me.Close()
            End If
            Workspace.Workspace_Current_Index = TemporaryWorkspaceIterator
        End If
    End Sub

    Private Sub GetDrive1_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetDrive1_Button.Click
        ' The first argument selects the slot: 1 to 3 for the drives, 0 for the temp drive and 99
        ' for the simple drive, each for the current workspace's name.
        Settings_Workspace_set_Directory(1, Workspace.WS_Name(Workspace.Workspace_Current_Index))
    End Sub

    Private Sub GetDrive2_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetDrive2_Button.Click
        Settings_Workspace_set_Directory(2, Workspace.WS_Name(Workspace.Workspace_Current_Index))
    End Sub

    Private Sub GetDrive3_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetDrive3_Button.Click
        Settings_Workspace_set_Directory(3, Workspace.WS_Name(Workspace.Workspace_Current_Index))
    End Sub

    Private Sub GetTempDrive_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetTempDrive_Button.Click
        Settings_Workspace_set_Directory(0, Workspace.WS_Name(Workspace.Workspace_Current_Index))
    End Sub

    Private Sub Password_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Form_Password_CPW_change.ShowDialog()
    End Sub

    Private Sub Select_SimpleDrive_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Select_SimpleDrive_Button.Click
        Settings_Workspace_set_Directory(99, Workspace.WS_Name(Workspace.Workspace_Current_Index))
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("www.vendor-site.example")
    End Sub

    Private Sub SetupUpgradeLinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SetupUpgradeLinkLabel2.LinkClicked
        OpenWithSystem("http://www.vendor-site.example")
    End Sub
#End Region

#Region "Tab control handlers related to buttons"

    Private Sub TabControl_storagetype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl_storagetype.SelectedIndexChanged
        ' Each storage-tab change reapplies the start-up GUI setting, so switching tabs resets the
        ' license and workspace-type controls.
        GUISettingForLicenseAndWorkspaceType(False, -1)
    End Sub

    Private Sub SetupTabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles expertTabControl.SelectedIndexChanged
        GUISettingForLicenseAndWorkspaceType(False, -1)
    End Sub
#End Region

End Class

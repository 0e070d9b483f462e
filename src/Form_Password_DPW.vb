''' <summary>
''' A dialog that collects a workspace name, password (entered twice for verify or set actions),
''' dropped key files and a storage choice. The Load handler shows or hides controls according to
''' Workspace_DPW_Action. OK and expert setup copy trimmed control values into shared variables and
''' close the form only when VerifyCreateWorkspaceInput returns True. ButtonPressed records which
''' button ended the dialog so the caller can branch on it.
''' </summary>
Public Class Form_Password_DPW

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' Cancel also clears the shared workspace values, so the caller sees none of the typed
        ' input.
        TextBox_Password.Text = String.Empty
        Clear_TemporaryWorkspaceVariables()
        ButtonPressed = WorkspaceSetupActions.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every field starts empty before the action-dependent layout is applied.
    ''' </summary>
    Private Sub Form_Password_DPW_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox_Password.Text = String.Empty
        TextBox_Password2.Text = String.Empty
        TextBox_workspacename.Text = String.Empty

        Workspacefolder_TextBox.Text = String.Empty
        StorageLicense_TextBox.Text = String.Empty
        KeyfilesListBox.Items.Clear()

        ' For any other action the confirmation box stays empty and hidden, so OK stores an empty
        ' Password2.
        If (Workspace_DPW_Action = PasswordAction.DPWVerify) Or (Workspace_DPW_Action = PasswordAction.DPWSet) Then
            TextBox_Password2.Visible = True
            PW_Conform_Label.Visible = True
        Else
            TextBox_Password2.Visible = False
            PW_Conform_Label.Visible = False
        End If

        If Workspace_DPW_Action = PasswordAction.DPWJustInput Then
            Me.Text = GlobalVariables.CaltaTorFormHeaderEncryptionPassword
            StorageGroupBox.Visible = False 'if the encryption PW is just used for input then there is no need for the storage settings
            ' The name comes from the shared variable and is locked, so OK writes the same name
            ' back.
            TextBox_workspacename.Text = NameOfWorkspace
            TextBox_workspacename.Enabled = False
        Else
            Me.Text = CaltaTorFormHeaderSetup
            StorageGroupBox.Visible = True
            TextBox_workspacename.Enabled = True
        End If

    End Sub

    Private Sub Login_OK_Click(sender As Object, e As EventArgs) Handles Login_OK.Click
        ' The shared values are cleared first and then refilled from the controls. Trim makes "
        ' abc " and "abc" the same password.
        Clear_TemporaryWorkspaceVariables()
        ButtonPressed = WorkspaceSetupActions.OK
        ListOfKeyFiles = KeyfilesListBox.Items.OfType(Of String).ToArray()
        Password1 = Trim(TextBox_Password.Text)
        Password2 = Trim(TextBox_Password2.Text)
        NameOfWorkspace = Trim(TextBox_workspacename.Text)
        StorageFolderSimpleSetup = Trim(Workspacefolder_TextBox.Text)
        CaltaTorStorageLicense = Trim(StorageLicense_TextBox.Text)

        ' Any state other than the dedicated-storage button being checked maps to own storage.
        If CaltaTorStorage_RadioButton.Checked Then
            Storagetype = WorkspaceSetupStorageType.CaltaTorStorage
        Else
            Storagetype = WorkspaceSetupStorageType.myOwnStorage
        End If

        ' If validation fails, the dialog stays open with the user's entries intact so they can be
        ' corrected.
        If VerifyCreateWorkspaceInput() = True Then
            Me.Close()
        End If
    End Sub

    Private Sub KeyfilesListBox_DragDrop(sender As Object, e As DragEventArgs) Handles KeyfilesListBox.DragDrop

        Dim data = TryCast(e.Data, DataObject)
        Dim FileListArray As String() = data.GetFileDropList().Cast(Of String)().ToArray()
        Dim FileName, FilePath As String
        If FileListArray.Length > 0 Then
            FilePath = FileListArray(0)
            ' Paths are added in drop order without filtering duplicates. The count check runs
            ' before each add, so at most 31 entries end up listed.
            For Each FileName In FileListArray
                If KeyfilesListBox.Items.Count <= 30 Then
                    KeyfilesListBox.Items.Add(FileName)
                End If

            Next

        End If
    End Sub
    Private Sub KeyfilesListBox_DragOver(sender As Object, e As DragEventArgs) Handles KeyfilesListBox.DragOver
        Dim data = TryCast(e.Data, DataObject)

        'now you can check the dropped files.
        If data IsNot Nothing AndAlso data.ContainsFileDropList() Then
            ' The copy effect is set only for file-drop data, which is the data the DragDrop
            ' handler reads.
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub GoToExpert_Button_Click(sender As Object, e As EventArgs) Handles GoToExpert_Button.Click
        Clear_TemporaryWorkspaceVariables()

        ButtonPressed = WorkspaceSetupActions.TakeMeToExpertSetup
        ' The expert path stores the name, key files and passwords but not the storage folder,
        ' license or type. It passes the same validation before closing.
        NameOfWorkspace = Trim(TextBox_workspacename.Text)
        ListOfKeyFiles = KeyfilesListBox.Items.OfType(Of String).ToArray()
        Password1 = Trim(TextBox_Password.Text)
        Password2 = Trim(TextBox_Password2.Text)

        If VerifyCreateWorkspaceInput() = True Then
            Me.Close()
        End If
    End Sub

    Private Sub ownStorage_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ownStorage_RadioButton.CheckedChanged
        ' The license box follows whichever radio button last raised CheckedChanged.
        StorageLicense_TextBox.Enabled = False
    End Sub

    Private Sub CaltaTorStorage_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CaltaTorStorage_RadioButton.CheckedChanged
        StorageLicense_TextBox.Enabled = True
    End Sub

    Private Sub SelectDrive_Button_Click(sender As Object, e As EventArgs) Handles SelectDrive_Button.Click
        ' This call uses the shared NameOfWorkspace, which may differ from the text currently
        ' typed in the name box.
        StorageFolderSimpleSetup = Settings_Workspace_set_Directory(99, NameOfWorkspace)
        Workspacefolder_TextBox.Text = StorageFolderSimpleSetup
    End Sub

    Private Sub SetupUpgradeLinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles SetupUpgradeLinkLabel2.LinkClicked
        OpenWithSystem("http://www.caltator.example")
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Both link labels open the same address.
        OpenWithSystem("http://www.caltator.example")
    End Sub
End Class

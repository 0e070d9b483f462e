' Starts and configures the application, and keeps a snippet's files in step across the three
' storage directories. Each snippet is split into three files by extension, and each file is kept
' in two of the three directories, so any one directory can be lost and the missing copy restored
' from the other. Startup runs a fixed sequence: a single-instance check, reading settings,
' hashing a machine ID, a password loop, the temporary directory, the tree and then workspace
' setup. Workspace names live in the shared WS_Name array, where slot 0 is not counted as a
' workspace and holds a new name while it is being set up, and real workspaces use slots 1 and up.
' Setup dialogs fill labels on Form_Setup_Workspace, which the directory chooser later reads back
' to keep the paths unique.
#Region "·Imports"
Imports System.Windows.Forms
Imports System.IO
Imports System.Management
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web.HttpUtility
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.Net.Sockets
Imports MySql.Data.MySqlClient
#End Region

Partial Module Code_Base
#Region "Check and deal with non-identical Snippet File"
    ''' <summary>
    ''' Checks the three files of one snippet pair by pair: extension 1 in directories 1 and 2,
    ''' extension 2 in directories 1 and 3, extension 3 in directories 2 and 3. When only one copy
    ''' of a pair is present and Auto_Repair is set, the helper copies it over and res_Repair_flag
    ''' turns True. When both copies of a pair are missing, it returns False at once and skips the
    ''' later pairs. It returns True only when all six copies exist at the end. Example: extension 1
    ''' only in directory 2 → it is copied to directory 1, and the result is True if the other pairs
    ''' are complete.
    ''' </summary>
    Private Function ConsistencyCheckSnippets(ByVal relative_fn As String, ByVal Auto_Repair As Boolean, ByVal FileType As CaltaTor_FileType, ByRef res_Repair_flag As Boolean) As Boolean

        ' Arrays are sized 0..3 so indices 1 to 3 can match the directory numbers, and slot 0 is
        ' left unused.
        Dim CaltaTorDirectory(3) As String
        Dim CaltaTorExtension(3) As String
        ' Each flag records one copy: disk_1 and disk_2 are extension 1 in directories 1 and 2,
        ' disk_3 and disk_6 are extension 2 in directories 1 and 3, and disk_5 and disk_4 are
        ' extension 3 in directories 2 and 3.
        Dim res_vol_snippet_disk_1 As Boolean = True
        Dim res_vol_snippet_disk_2 As Boolean = True
        Dim res_vol_snippet_disk_3 As Boolean = True
        Dim res_vol_snippet_disk_4 As Boolean = True
        Dim res_vol_snippet_disk_5 As Boolean = True
        Dim res_vol_snippet_disk_6 As Boolean = True
        Dim res_Consistency As Boolean = True

        CaltaTorDirectory(1) = CaltaTorDirectory1
        CaltaTorDirectory(2) = CaltaTorDirectory2
        CaltaTorDirectory(3) = CaltaTorDirectory3

        CaltaTorExtension(1) = Extension(FileType, 1)
        CaltaTorExtension(2) = Extension(FileType, 2)
        CaltaTorExtension(3) = Extension(FileType, 3)

        ' Cleared first, so the caller sees True only if a repair in this call produced a copy.
        res_Repair_flag = False

        Dim CaltaTorPathFile As String = IO.Path.Combine(CaltaTorDirectory(1), relative_fn + CaltaTorExtension(1))
        ' Existence is checked against the current workspace, not against a workspace passed in by
        ' the caller.
        If (Not FAC.FileAccessController_FileExists(CaltaTorPathFile, False, Workspace.Workspace_Current_Index)) Then
            res_vol_snippet_disk_1 = False
        End If

        CaltaTorPathFile = IO.Path.Combine(CaltaTorDirectory(2), relative_fn + CaltaTorExtension(1))
        If (Not FAC.FileAccessController_FileExists(CaltaTorPathFile, False, Workspace.Workspace_Current_Index)) Then
            res_vol_snippet_disk_2 = False
        End If
        'Diagnose which file is present
        If (res_vol_snippet_disk_1 = True) And (res_vol_snippet_disk_2 = False) And Auto_Repair = True Then
            ConsistencyCheckSnippetsHelper(CaltaTorDirectory(1), relative_fn, CaltaTorExtension(1), CaltaTorDirectory(2), res_vol_snippet_disk_2, res_Repair_flag, Workspace.Workspace_Current_Index)
        End If
        ' Without Auto_Repair, a single missing copy is not repaired, and its flag stays False, so
        ' the final result is False even though the pair passes the both-missing test.
        If (res_vol_snippet_disk_1 = False) And (res_vol_snippet_disk_2 = True) And Auto_Repair = True Then
            ConsistencyCheckSnippetsHelper(CaltaTorDirectory(2), relative_fn, CaltaTorExtension(1), CaltaTorDirectory(1), res_vol_snippet_disk_1, res_Repair_flag, Workspace.Workspace_Current_Index)
        End If
        ' With no copy left in either directory there is nothing to repair from, so the snippet
        ' counts as inconsistent and the later pairs are not checked.
        If (res_vol_snippet_disk_1 = False) And (res_vol_snippet_disk_2 = False) Then
            ConsistencyCheckSnippets = False
            Exit Function
        End If

        CaltaTorPathFile = IO.Path.Combine(CaltaTorDirectory(1), relative_fn + CaltaTorExtension(2))
        If (Not FAC.FileAccessController_FileExists(CaltaTorPathFile, False, Workspace.Workspace_Current_Index)) Then
            res_vol_snippet_disk_3 = False
        End If

        CaltaTorPathFile = IO.Path.Combine(CaltaTorDirectory(3), relative_fn + CaltaTorExtension(2))
        If (Not FAC.FileAccessController_FileExists(CaltaTorPathFile, False, Workspace.Workspace_Current_Index)) Then
            res_vol_snippet_disk_6 = False
        End If
        'Reversed Auto-Repair: If the file does not exist on the primary drive but it does on the secondary location.
        If (res_vol_snippet_disk_3 = True) And (res_vol_snippet_disk_6 = False) And Auto_Repair = True Then
            ConsistencyCheckSnippetsHelper(CaltaTorDirectory(1), relative_fn, CaltaTorExtension(2), CaltaTorDirectory(3), res_vol_snippet_disk_6, res_Repair_flag, Workspace.Workspace_Current_Index)
        End If
        If (res_vol_snippet_disk_3 = False) And (res_vol_snippet_disk_6 = True) And Auto_Repair = True Then
            ConsistencyCheckSnippetsHelper(CaltaTorDirectory(3), relative_fn, CaltaTorExtension(2), CaltaTorDirectory(1), res_vol_snippet_disk_3, res_Repair_flag, Workspace.Workspace_Current_Index)
        End If
        If (res_vol_snippet_disk_3 = False) And (res_vol_snippet_disk_6 = False) Then
            ConsistencyCheckSnippets = False
            Exit Function
        End If

        CaltaTorPathFile = IO.Path.Combine(CaltaTorDirectory(2), relative_fn + CaltaTorExtension(3))
        If (Not FAC.FileAccessController_FileExists(CaltaTorPathFile, False, Workspace.Workspace_Current_Index)) Then
            res_vol_snippet_disk_5 = False
        End If

        CaltaTorPathFile = IO.Path.Combine(CaltaTorDirectory(3), relative_fn + CaltaTorExtension(3))
        If (Not FAC.FileAccessController_FileExists(CaltaTorPathFile, False, Workspace.Workspace_Current_Index)) Then
            res_vol_snippet_disk_4 = False
        End If
        'Reversed Auto-Repair: If the file does not exist on the primary drive but it does on the secondary location.
        If (res_vol_snippet_disk_5 = True) And (res_vol_snippet_disk_4 = False) And Auto_Repair = True Then
            ConsistencyCheckSnippetsHelper(CaltaTorDirectory(2), relative_fn, CaltaTorExtension(3), CaltaTorDirectory(3), res_vol_snippet_disk_4, res_Repair_flag, Workspace.Workspace_Current_Index)
        End If
        If (res_vol_snippet_disk_5 = False) And (res_vol_snippet_disk_4 = True) And Auto_Repair = True Then
            ConsistencyCheckSnippetsHelper(CaltaTorDirectory(3), relative_fn, CaltaTorExtension(3), CaltaTorDirectory(2), res_vol_snippet_disk_5, res_Repair_flag, Workspace.Workspace_Current_Index)
        End If
        If (res_vol_snippet_disk_5 = False) And (res_vol_snippet_disk_4 = False) Then
            ConsistencyCheckSnippets = False
            Exit Function
        End If
        ' Repairs set their flags back to True, so a snippet whose missing copies were all
        ' restored still returns True here.
        ConsistencyCheckSnippets = (res_vol_snippet_disk_1 = True) And (res_vol_snippet_disk_2 = True) And (res_vol_snippet_disk_3 = True) And (res_vol_snippet_disk_4 = True) And (res_vol_snippet_disk_5 = True) And (res_vol_snippet_disk_6 = True)

    End Function

    ''' <summary>
    ''' Copies relative_fn plus the extension from the source directory to the destination
    ''' directory. SnippetDisk becomes True only if the target file exists afterwards, which is the
    ''' success test the caller relies on instead of a return value.
    ''' </summary>
    Private Sub ConsistencyCheckSnippetsHelper(ByVal CaltaTorPathFile_Source As String, ByVal relative_fn As String, ByVal CaltaTorExtension As String, ByVal CaltaTorPathFile_Dest As String, ByRef SnippetDisk As Boolean, ByRef res_Repair_flag As Boolean, ByVal workspaceindex As Integer)
        Dim VolumeToBeCopiedPath As String
        Dim VolumeToBeCopiedTargetPath As String
        Dim RealCaltaTorTargetFileDirectory As String
        ' Reset first, so an early exit after a failed directory creation leaves the copy marked
        ' missing.
        SnippetDisk = False

        'Build up Paths
        VolumeToBeCopiedPath = IO.Path.Combine(CaltaTorPathFile_Source, relative_fn + CaltaTorExtension)
        VolumeToBeCopiedTargetPath = IO.Path.Combine(CaltaTorPathFile_Dest, relative_fn + CaltaTorExtension)

        ' relative_fn may contain subfolders, so the directory to create is taken from the full
        ' target path, not from CaltaTorPathFile_Dest.
        RealCaltaTorTargetFileDirectory = IO.Path.GetDirectoryName(VolumeToBeCopiedTargetPath)
        'Make sure the directory structure exists. Because empty directories are not preserved.
        Try
            FAC.FileAccessController_DirectoryCreate(RealCaltaTorTargetFileDirectory, workspaceindex)
        Catch ex As Exception
            AuditTrailAddEvent("Repair missing Snippet", "Failed - Drive offline?", RealCaltaTorTargetFileDirectory)
            Exit Sub
        End Try
        ' The copy is not inside the Try, so only a failure to create the directory is logged and
        ' swallowed here.
        FAC.FileAccessController_FileCopy(VolumeToBeCopiedPath, VolumeToBeCopiedTargetPath, workspaceindex)
        ChecksumWrite(VolumeToBeCopiedPath, RealCaltaTorTargetFileDirectory, workspaceindex, False, -1)
        ' Success is confirmed by the target file actually existing, checked in the current
        ' workspace.
        If FAC.FileAccessController_FileExists(VolumeToBeCopiedTargetPath, False, Workspace.Workspace_Current_Index) Then
            SnippetDisk = True
            res_Repair_flag = True
        End If
        Exit Sub
    End Sub

#End Region

#Region "CaltaTor Startup and Initialization"

    ''' <summary>
    ''' Runs the whole startup. The instance check and a failed settings read both end the process
    ''' with End. The main form is shown before the password dialog, so the dialog opens over it.
    ''' Work that needs the user's access (temporary directory, drives, tree, licence) runs only
    ''' after the password loop grants full access.
    ''' </summary>
    Public Sub CaltaTor_Start()


        Dim base64bytes() As Byte
        Dim sha As New System.Security.Cryptography.SHA1CryptoServiceProvider

        ' Instances are matched by process name only, so any other process with the same
        ' executable name counts. Mono gives only its own process the program's name and names
        ' the others it runs mono-sgen; of those, the ones whose command line names this file count.
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length + Process.GetProcessesByName("mono-sgen").Count(AddressOf RunsThisProgram) > 1 Then
            ' End stops the process right away, so nothing after Application.Exit runs in this
            ' case.
            MessageBox.Show("Another Instance of CaltaTor is already running. Only operate one Instance at a time.", "Multiple Instances of CaltaTor detected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Application.Exit()
            End
        End If
        'Set the global variable that only allows access to the password screen.
        CPW_AllowAccess_Status = CPW_AllowAccess_Nothing
        Password_SetGUI()
        'Set the title Version.Revision
        Form_CaltaTor.Text = CaltaTorFormHeader + VersionText + VersionNumber

        ' Without readable settings the application stops before any machine ID is made or any
        ' window is shown.
        If Not Settings_Security_Read() Then End

        'Generate a MAC and CPU ID.
        ThisComputerMACCPU = GetUniqueID()
        ThisComputerMAC = getMacAddress()
        ' The raw ID is turned into ASCII bytes, so any non-ASCII character becomes "?" before
        ' hashing.
        base64bytes = System.Text.Encoding.ASCII.GetBytes(ThisComputerMACCPU)
        base64bytes = sha.ComputeHash(base64bytes)
        ' String.Join(Of Byte) writes each of the 20 SHA-1 bytes in decimal, so the ID looks like
        ' "12-255-0-…" with 20 numbers, not hex.
        ThisComputerMACCPU = String.Join(Of Byte)("-", base64bytes)
        Thread_CallingHome("Start")

        Form_CaltaTor.Show()
        ' Before login the main form shows tab 4, and the file tabs and tree are revealed only
        ' after access is granted.
        Form_CaltaTor.SuperTabControl1.SelectedTabIndex = 4
        Form_CaltaTor.PictureBox_NukeFile.AllowDrop = True
        Form_CaltaTor.PictureBoxMD5.AllowDrop = True
        ' The password dialog reopens until full client access is granted or ExitCaltaTor is set,
        ' so closing it any other way shows it again.
        Do
            Form_Password_CPW.ShowDialog()
        Loop Until (CPW_AllowAccess_Status = CPW_AllowAccess_FullClient Or ExitCaltaTor = True)
        If (ExitCaltaTor = True) Then
            CaltaTor_End()
        End If
        ' A second guard, in case the loop ended through ExitCaltaTor without full access.
        If (CPW_AllowAccess_Status <> CPW_AllowAccess_FullClient) Then
            CaltaTor_End()
        End If

        'First stage initialization after the password has been successfully validated
        'Set up the temporary working directory
        If Not SetUpTemporaryWorkingDirectory(False, False) Then 'Setup the temp directory here.
            MsgBox("Setting up the secure temporary working directory failed. Contact your admin with this error code #1600. CaltaTor will be closed.", MsgBoxStyle.Critical, "CaltaTor")
            AuditTrailAddEvent("Temp Directory setup (#1600)", "Failed", CaltaTorLocalTempWorkingDirectory)
            End
        End If
        Form_CaltaTor.TabControl_Files.Visible = True
        Form_CaltaTor.Tv1.Visible = True
        Form_CaltaTor.SuperTabControl1.SelectedTabIndex = 0
        Form_CaltaTor.GetDrives(CaltaTor_RootText)
        ' Before any workspace is mounted, the current index is normally 0, so TreeView_Populate
        ' only clears the tree here.
        TreeView_Populate(RootText.Show_ClickToMountWorkspace)
        GetSetCaltaTorDriveStatistics(True, True)
        ' Tag -1 is the same marker Workspace_remove sets, telling the combo handler not to mount
        ' on a selection change.
        Form_CaltaTor.Workspace_ComboBox.Tag = -1
        If Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP Then Demo.CaltaTor_SFTP_InitializeSFTPComponent()
        LicenseHandling.License_Active(False)
        LicenseHandling.NewVersionHandling()
        Form_CaltaTor.Show()
        ' With no workspace on record, the setup dialog opens in create mode so the first
        ' workspace can be made.
        If Workspace_lastused("").Count = 0 Then
            Workspace_Action = WorkspaceAction.CreateNew
            Form_Setup_Workspace.ShowDialog()
        End If


    End Sub

    ''' <summary>Whether another process runs this program's file, read from its command line (Linux).</summary>
    Private Function RunsThisProgram(ByVal OtherProcess As Process) As Boolean
        ' /proc/<id>/cmdline holds the arguments separated by NUL characters. A match on the file
        ' name alone counts, so the same file name in another folder also matches. Any read error,
        ' such as a process that has already exited or no /proc on Windows, gives False.
        Try
            Return IO.File.ReadAllText("/proc/" & OtherProcess.Id & "/cmdline").Split(ChrW(0)).Any(Function(Argument) IO.Path.GetFileName(Argument) = IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().Location))
        Catch
            Return False
        End Try
    End Function

#End Region

#Region "TreeView Handling"
    ''' <summary>
    ''' Writes the text of the first root node. The two workspace cases give the same text, the
    ''' workspace name from the current slot, and any other value falls back to a fixed label.
    ''' </summary>
    Public Sub TreeView_SetRootText(root_text As CaltaTor.RootText)
        Select Case root_text
            Case RootText.Show_ClickToMountWorkspace
                Form_CaltaTor.Tv1.Nodes(0).Text = CaltaTor_RootText
            Case RootText.Show_WorkspaceLoadedButUserNotActivated
                Form_CaltaTor.Tv1.Nodes(0).Text = CaltaTor_RootTextWorkspace + WS_Name(Workspace_Current_Index)
            Case RootText.Show_WorkspaceRootname
                Form_CaltaTor.Tv1.Nodes(0).Text = CaltaTor_RootTextWorkspace + WS_Name(Workspace_Current_Index)
            Case Else
                Form_CaltaTor.Tv1.Nodes(0).Text = "CaltaTor - Root"
        End Select
    End Sub

    ''' <summary>
    ''' Clears the child nodes of every top-level node before the index check. With no mounted
    ''' workspace (index 0 or less) the tree stays empty and the root text is not changed.
    ''' </summary>
    Public Sub TreeView_Populate(root_text As CaltaTor.RootText)
        For Each Node As TreeNode In Form_CaltaTor.Tv1.Nodes
            Node.Nodes.Clear()
        Next
        If Workspace_Current_Index <= 0 Then
            Exit Sub
        End If
        TreeView_SetRootText(root_text)
        ' An empty tag on the root matches the empty relative path passed to GetFiles, so the root
        ' stands for the workspace's top folder.
        Form_CaltaTor.Tv1.Nodes(0).Tag = ""
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, False, False, True, True)
        ' Checked-out documents are loaded before files and folders are listed.
        FillListOfCheckedOutDocuments(True)
        GetFiles("", True)
        GetFolders(Form_CaltaTor.Tv1.Nodes(0))
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True)

    End Sub

#End Region

#Region "Workspace Relevant Functions"

    ''' <summary>
    ''' Counts workspaces in slots 1 and up, so the staging slot 0 is not counted. In VB, comparing
    ''' a String with Nothing treats Nothing as "", so the first test skips both Nothing and empty
    ''' names, and Trim also skips blank ones. Example: slots 1 to 4 holding "A", "", "  ", "B" give
    ''' 2.
    ''' </summary>
    Public Function Workspace_Count() As Integer
        Dim temp As Integer = 0
        For i = 1 To WS_Name.Count - 1
            If WS_Name(i) <> Nothing Then
                If (Trim(WS_Name(i)) <> String.Empty) Then
                    temp += 1
                End If
            End If
        Next i

        Return temp
    End Function

    ''' <summary>
    ''' Removes the current workspace and then either mounts the first remaining workspace in the
    ''' combo box or, if none is left, resets to index 0 and clears the interface and tree.
    ''' </summary>
    Public Sub Workspace_remove()
        Dim ws_found As Boolean
        Dim ws_mount_flag As Boolean
        Dim ws_number_local As Integer
        Dim res_mount As Boolean
        Dim Ws_Name_Act As String

        ' Clearing the name frees the slot. The selected combo item is taken to be the current
        ' workspace. Tag -1 keeps the combo handler from mounting when the removal clears the
        ' selection (Mono raises SelectedIndexChanged there).
        WS_Name(Workspace_Current_Index) = Nothing
        Form_CaltaTor.Workspace_ComboBox.Tag = -1
        Form_CaltaTor.Workspace_ComboBox.Items.Remove(Form_CaltaTor.Workspace_ComboBox.SelectedItem)

        ' The count is taken after the slot has been cleared, so it already excludes the removed
        ' workspace.
        ws_number_local = Workspace_Count()
        ws_found = False
        If (ws_number_local > 0) Then
            ' Combo item 0 is mounted by name, which assumes the combo entries match the names
            ' stored in WS_Name.
            Ws_Name_Act = Form_CaltaTor.Workspace_ComboBox.Items(0).ToString
            Form_CaltaTor.Workspace_ComboBox.SelectedIndex = 0
            res_mount = Workspace_Mount(Ws_Name_Act, "", False, False, True, String.Empty, ws_found, False, False, ws_mount_flag)
        Else
            ' Index 0 means no workspace is mounted, the same state TreeView_Populate treats as
            ' empty.
            Workspace_Current_Index = 0
            UserInitializeInterfaceNoWorkspace()
            Form_CaltaTor.GetDrives(CaltaTor_RootText)
            FillListOfCheckedOutDocuments(True)
            GetFiles("", True)
            For Each Node As TreeNode In Form_CaltaTor.Tv1.Nodes
                Node.Nodes.Clear()
            Next
            GlobalForceCacheUpdate = True
            Form_CaltaTor.Refresh()
            ShowWorkspaceTypeAndSecurity()
        End If
        GUISettingForLicenseAndWorkspaceType(False, -1)
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, True, False, False)
    End Sub

    ''' <summary>
    ''' Finds a slot by name, ignoring case, in slots 1 and up, and returns 0 when the name is not
    ''' found or is empty. With Set_If_non_Existent it claims the first empty or Nothing slot it
    ''' meets and returns it at once. Otherwise next_available_index ends on the last empty slot.
    ''' Example: slots 1 to 4 = "Work", Nothing, "Home", Nothing; looking up "home" without setting
    ''' returns 3 with next_available_index 4.
    ''' </summary>
    Public Function Workspace_Get_Index(ByVal ws_name As String, ByVal Set_If_non_Existent As Boolean, ByRef next_available_index As Integer) As Integer
        Dim i As Integer
        Dim temp As Integer = 0
        next_available_index = 0
        ' In VB, ws_name = Nothing is also True for "", so an empty name skips the search and
        ' returns 0.
        If Not (ws_name = Nothing) Then
            For i = 1 To Workspace.WS_Name.Count - 1
                If Workspace.WS_Name(i) <> Nothing Then
                    If (Workspace.WS_Name(i).ToLower = ws_name.ToLower) Then
                        ' A later match overwrites an earlier one, so duplicate names yield the
                        ' highest matching slot.
                        temp = i
                    End If
                    If (Workspace.WS_Name(i) = String.Empty And Set_If_non_Existent = True) Then
                        Workspace.WS_Name(i) = ws_name
                        temp = i
                    End If
                Else
                    If Set_If_non_Existent = True Then
                        Workspace.WS_Name(i) = ws_name
                        Return i
                    Else
                        next_available_index = i
                    End If
                End If
            Next i
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Runs the modal name-and-password dialog while the current index is temporarily 0, the
    ''' staging slot. It returns True when a valid, unique name was kept for the next setup step. It
    ''' returns False on cancel, on an invalid name, or when the name already belongs to a slot. The
    ''' original index is restored on every return.
    ''' </summary>
    Public Function Workspace_add() As Boolean
        'Return value tells the caller function if the user wants to set up next
        Dim password_1 As String
        Dim workspace_name As String
        Dim result As Boolean = False
        Dim ComboBoxIndex As Integer
        Dim TempIndex As Integer
        Dim temp_orignial_WS_index As Integer
        Dim NextAvailableWorkspaceIndex As Integer
        Dim res_workspace_SetUP As Boolean = False
        Dim CaltaTor_Storage_Key As String
        Workspace_DPW_Action = PasswordAction.DPWSet
        temp_orignial_WS_index = Workspace_Current_Index
        ' TempIndex has not been assigned yet, so it is 0 and the dialog works on staging slot 0.
        Workspace_Current_Index = TempIndex

        'Work up the dialog to set up a Workspace. It's modal!
        Do

            Form_Password_DPW.ShowDialog()
            password_1 = Password1
            workspace_name = NameOfWorkspace

            ' Only OK and the expert button continue, and any other button empties the name, which
            ' ends the loop with False.
            If (ButtonPressed = WorkspaceSetupActions.OK) Or (ButtonPressed = WorkspaceSetupActions.TakeMeToExpertSetup) Then
                'If the User is happy Step 1 of the setup Form should be closed and the Settings Form to specify the Directories to be used should be called.
                'Change this to a Settings Form if we support more Drives than 3.
                If (workspace_name <> String.Empty) Then
                    If Not (UsernamePasswordValidation(workspace_name, False, True)) Then
                        MsgBox("A Workspace Name may contain letters (a-z), numbers (0-9) and special characters such as -_'.=")
                        ' Clearing the name here ends the loop rather than asking again, so an
                        ' invalid name closes the dialog with False.
                        workspace_name = String.Empty
                        NameOfWorkspace = String.Empty
                    End If
                End If
                If Not (workspace_name = String.Empty) Then
                    'Check if the workspace name is unique.
                    ComboBoxIndex = Form_CaltaTor.Workspace_ComboBox.FindStringExact(workspace_name)
                    If ComboBoxIndex < 0 Then
                        'Study if the Workspace already exists as a potential one
                        TempIndex = Workspace_Get_Index(workspace_name, False, NextAvailableWorkspaceIndex)
                        If TempIndex > 0 Then
                            MsgBox("'" + workspace_name + "' exists already as a Workspace Name. Choose a different Name like 'Private', 'Pictures' or 'Work Team A'.")
                            AuditTrailAddEvent("Add Workspace", "Failed", "")
                            Workspace_Current_Index = temp_orignial_WS_index
                            Return result
                        Else
                            'Set the workspace name already here otherwise this fails.
                            WS_Name(0) = workspace_name
                            ' TempIndex is 0 here, so the check reads the password hash stored for
                            ' the staging slot.
                            If Trim(WS_DPWHASH(TempIndex)) <> String.Empty Then res_workspace_SetUP = True
                            If (password_1 = String.Empty) Or (ButtonPressed = WorkspaceSetupActions.Cancel) Then
                                res_workspace_SetUP = False
                            End If
                        End If
                    Else
                        'Else, send a messagebox saying to select a different name!
                        MsgBox("'" + workspace_name + "' exists already as a Workspace Name. Choose a different Name like 'Private', 'Pictures' or 'Work Team A'.")
                    End If
                    ' The expert button moves on to setup whenever the name is new, even without a
                    ' password.
                    If ButtonPressed = WorkspaceSetupActions.TakeMeToExpertSetup AndAlso ComboBoxIndex < 0 Then
                        res_workspace_SetUP = True
                    End If


                End If

            Else
                workspace_name = String.Empty
            End If

        Loop Until ((workspace_name = String.Empty) Or (res_workspace_SetUP = True))

        ' Any name that survived the loop counts as success, whatever the password state.
        If Not (workspace_name = String.Empty) Then result = True
        Workspace_Current_Index = temp_orignial_WS_index
        CaltaTor_Storage_Key = String.Empty
        Return result

    End Function

    ''' <summary>
    ''' Saves the settings of the workspace whose name is staged in WS_Name(0), after the setup
    ''' wizard's OK. Edit mode returns False and saves nothing. For the CaltaTor storage type the
    ''' licence must first yield access coordinates. SFTP and Windows share are saved the same way,
    ''' as PrivateUser with no coordinates. Any other action returns False.
    ''' </summary>
    Public Function Workspace_add_Button(ByVal action As StorageTabTypeSelectionValues, ByVal CaltaTor_StorageLicense As String) As Boolean
        'does some stuff after the OK Button of the workspace setup wizard has been pressed.
        Dim CaltaTor_StorageAccessCoordinates As String
        Dim Workspace_Hoster_Entity As Workspace_Hoster
        Dim out As Boolean = False
        CaltaTor_StorageAccessCoordinates = Nothing
        If Workspace.Workspace_Action = WorkspaceAction.Edit Then
            Return out
        End If

        Select Case action
            Case StorageTabTypeSelectionValues.CaltaTor
                Workspace_Hoster_Entity = Workspace_Hoster.CaltaTor
                out = LicenseVerify_GetCaltaTorStorageAccessCoordinates(CaltaTor_StorageLicense, True, CaltaTor_StorageAccessCoordinates)
                ' Saves only when the licence check succeeds and actually returns coordinates, and
                ' otherwise keeps the check's result or False.
                If out And Not IsNothing(CaltaTor_StorageAccessCoordinates) Then out = Workspace_Write_Settings(WS_Name(0), Workspace_Hoster_Entity, action, CaltaTor_StorageLicense, CaltaTor_StorageAccessCoordinates)
            Case StorageTabTypeSelectionValues.SFTP
                Workspace_Hoster_Entity = Workspace_Hoster.PrivateUser
                out = Workspace_Write_Settings(WS_Name(0), Workspace_Hoster_Entity, action, CaltaTor_StorageLicense, Nothing)
            Case StorageTabTypeSelectionValues.WindowsShare
                Workspace_Hoster_Entity = Workspace_Hoster.PrivateUser
                out = Workspace_Write_Settings(WS_Name(0), Workspace_Hoster_Entity, action, CaltaTor_StorageLicense, Nothing)
        End Select

        Return out
    End Function

    ''' <summary>
    ''' Lets the user pick a folder for slot Dir_number (0 is the temporary directory, 1 to 3 the
    ''' drives, 99 one base folder split into D1 to D3). It returns the chosen path, or "" when the
    ''' user cancels, the path collides, is not accessible or not found, holds CaltaTor files, or
    ''' the user declines to reuse a folder with files in it.
    ''' </summary>
    Public Function Settings_Workspace_set_Directory(ByVal Dir_number As Integer, ByVal ws_name As String) As String
        Dim directory As String = ""
        Dim res_set_DIR_type As Boolean
        Dim local_files As List(Of String)
        Dim DirectoryPath As String
        ' The temporary directory needs an extra confirmation, and its browser starts at the
        ' current temporary directory.
        If Dir_number = 0 Then
            If (MessageBox.Show("Change this folder only if you know exactly what you are doing." + vbNewLine + vbNewLine + "Would you like to continue?", "CaltaTor - Directory Setup", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No) Then
                Return directory
            End If
            DirectoryPath = GetFolderBox(CaltaTorLocalTempWorkingDirectory)
        Else
            DirectoryPath = GetFolderBox("")
        End If

        ' A cancelled browser falls through here with nothing done, and the Trim test below then
        ' returns "", because VB's Trim turns Nothing into "".
        If (DirectoryPath = Nothing) Then

        Else
            Select Case Dir_number
                Case 0
                    ' Paths are compared as lowercased strings, so "C:\Data" clashes with
                    ' "c:\data" but not with "C:\Data\". Case 99 skips this check.
                    If (DirectoryPath.ToLower = Form_Setup_Workspace.CaltaTor_Drive1_Label.Text.ToLower Or DirectoryPath.ToLower = Form_Setup_Workspace.CaltaTor_Drive2_Label.Text.ToLower Or DirectoryPath.ToLower = Form_Setup_Workspace.CaltaTor_Drive3_Label.Text.ToLower) Then
                        MsgBox("The selected Path is in use already. A Path must be unique. Select a different Drive or Directory.")
                        AuditTrailAddEvent("Path in use", "Workspace Temp Setup failed", "")
                        Return directory
                    End If
                Case 1
                    If (DirectoryPath.ToLower = Form_Setup_Workspace.CaltaTor_Drive2_Label.Text.ToLower Or DirectoryPath.ToLower = Form_Setup_Workspace.CaltaTor_Drive3_Label.Text.ToLower) Then
                        MsgBox("The selected Path is in use already. A Path must be unique. Select a different Drive or Directory.")
                        AuditTrailAddEvent("Path in use", "Workspace Path 1 Setup failed", "")
                        Return directory
                    End If
                Case 2
                    If (DirectoryPath.ToLower = Form_Setup_Workspace.CaltaTor_Drive1_Label.Text.ToLower Or DirectoryPath.ToLower = Form_Setup_Workspace.CaltaTor_Drive3_Label.Text.ToLower) Then
                        MsgBox("The selected Path is in use already. A Path must be unique. Select a different Drive or Directory.")
                        AuditTrailAddEvent("Path in use", "Workspace Path 2 Setup failed", "")
                        Return directory
                    End If
                Case 3
                    If (DirectoryPath.ToLower = Form_Setup_Workspace.CaltaTor_Drive1_Label.Text.ToLower Or DirectoryPath.ToLower = Form_Setup_Workspace.CaltaTor_Drive2_Label.Text.ToLower) Then
                        MsgBox("The selected Path is in use already. A Path must be unique. Select a different Drive or Directory.")
                        AuditTrailAddEvent("Path in use", "Workspace Path 3 Setup failed", "")
                        Return directory
                    End If
            End Select
        End If


        If (Trim(DirectoryPath) = String.Empty) Then
            Return directory
        End If

        ' The path must pass the drive-ready test before its contents are inspected.
        res_set_DIR_type = DrivesReady_helper(DirectoryPath, Workspace_Current_Index)

        If Not (res_set_DIR_type) Then
            MsgBox("The selected Path is not accessible. Make sure the Drive is ready and that you have access rights.")
            AuditTrailAddEvent("Path not accessible", "Workspace Path Setup failed", "")
        Else
            ' Paths holding CaltaTor files are refused outright, while other files only need the
            ' user's confirmation.
            If Password_ExistsOnDrive_Helper(DirectoryPath) > 0 Then
                MsgBox("Path contains CaltaTor files. Make sure the selected Directory is not in use by another instance or user of CaltaTor. Multi-usage of Paths can lead to data loss.")
                AuditTrailAddEvent("Path contains CaltaTor files", "Workspace Path Setup failed", "")
            Else
                'Check if files of any type exist.
                local_files = GetFilesRecursive(DirectoryPath, "*")
                ' Nothing from GetFilesRecursive is read as a missing path, while an empty list
                ' means the folder is empty and is accepted without asking.
                If local_files Is Nothing Then
                    MsgBox("Path not found, try again.")
                    AuditTrailAddEvent("Path not found", "Workspace Path Setup failed", "")
                Else
                    If local_files.Count > 0 Then
                        AuditTrailAddEvent("Path contains files", "Workspace Path Setup questioned", "")
                        If (MessageBox.Show("Path contains files already. Make sure the selected Directory is not in use by another instance or user of CaltaTor. Make sure the Path does not contain any other data." + vbNewLine + vbNewLine + "Would you like to continue anyway?", "CaltaTor - Workspace Setup", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No) Then
                            Return directory
                        End If
                    End If
                    directory = DirectoryPath
                    Select Case Dir_number
                        Case 0
                            Form_Setup_Workspace.CaltaTor_TempDrive_Label.Text = DirectoryPath
                        Case 1
                            Form_Setup_Workspace.CaltaTor_Drive1_Label.Text = DirectoryPath
                        Case 2
                            Form_Setup_Workspace.CaltaTor_Drive2_Label.Text = DirectoryPath
                        Case 3
                            Form_Setup_Workspace.CaltaTor_Drive3_Label.Text = DirectoryPath
                        ' One base folder yields three drive paths, for example C:\Vault gives
                        ' C:\Vault\D1, C:\Vault\D2 and C:\Vault\D3, and the wizard then switches
                        ' to the Windows share tab.
                        Case 99
                            Form_Setup_Workspace.CaltaTor_Drive1_Label.Text = IO.Path.Combine(DirectoryPath, "D1")
                            Form_Setup_Workspace.CaltaTor_Drive2_Label.Text = IO.Path.Combine(DirectoryPath, "D2")
                            Form_Setup_Workspace.CaltaTor_Drive3_Label.Text = IO.Path.Combine(DirectoryPath, "D3")
                            Form_Setup_Workspace.SimpleDrive_Label.Text = DirectoryPath
                            tabs_StorageTabSetFocus(StorageTabTypeSelectionValues.WindowsShare)
                            GUISettingForLicenseAndWorkspaceType(False, -1)
                    End Select
                End If
            End If

        End If
        Return directory
    End Function

#End Region

#Region "Settings Read and Write"
    ''' <summary>
    ''' Reads the multi-factor flag, the auto-logout value and the licence key from the user's
    ''' settings. Any exception while retrieving or converting them makes it return False, and
    ''' CaltaTor_Start then ends the process.
    ''' </summary>
    Public Function Settings_Security_Read() As Boolean
        'This Settings File is readable by the User and contains global CaltaTor Settings and also User Settings.
        Dim Autologout_Text As String
        Try
            Form_CaltaTor.MultiStageAuth_CheckBox.Checked = CBool(CustomMySettings.Retrieve("MultiFactorLogIn"))
            Autologout_Text = CustomMySettings.Retrieve("AutoLogOut").ToString
            ' Only values above 0 and up to 60 are kept in the text box, which this code does not
            ' fill from the setting. Example: "30" leaves the box unchanged, while "75", "0" or
            ' "abc" clear it.
            If IsNumeric(Autologout_Text) Then
                If (CDbl(Autologout_Text) <= 0 Or CDbl(Autologout_Text) > 60) Then
                    Form_CaltaTor.Autologout_TextBox.Text = String.Empty
                End If
            Else
                Form_CaltaTor.Autologout_TextBox.Text = String.Empty
            End If
            LicenseKey = CustomMySettings.Retrieve("LicenseKey").ToString


            ' The function name is used as the result variable, so a value must be assigned on
            ' both the success path and the Catch path.
            Settings_Security_Read = True
            SystemLog("Read Settings OK", False)
        Catch ex As Exception
            Settings_Security_Read = False
            AuditTrailAddEvent("Read Settings", "Failed", "")
            SystemLog("Read Settings failed", False)
        End Try
    End Function


#End Region


End Module

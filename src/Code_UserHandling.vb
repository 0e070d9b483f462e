Imports System.IO
Imports System.Security
Imports System.Security.Principal
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Net
Imports DevComponents.DotNetBar
Imports KellermanSoftware.NetSFTPLibrary

Imports DevComponents.DotNetBar.Controls
Imports System.Threading

Imports System.ComponentModel
Imports CaltaTor.CaltaTor_FileAccessControl


Module Code_UserHandling


#Region "Login tab management"


    ''' <summary>
    ''' Maps the selected page index of the storage-type tab control to the enum. Index 0 gives
    ''' WindowsShare and 1 gives SFTP. Every other index falls into CaltaTor, including -1 when no
    ''' page is selected. The page order on the form must stay in step with this mapping and with
    ''' the two methods below, which use the same 0, 1 and "anything else is 2" layout.
    ''' </summary>
    Function tabs_StorageWhichTabIsSelected() As StorageTabTypeSelectionValues

        Dim CurrentTabIndex = Form_Setup_Workspace.TabControl_storagetype.SelectedIndex
        Select Case CurrentTabIndex
            Case 0
                Return StorageTabTypeSelectionValues.WindowsShare
            Case 1
                Return StorageTabTypeSelectionValues.SFTP
            Case Else
                Return StorageTabTypeSelectionValues.CaltaTor
        End Select

    End Function

    ''' <summary>
    ''' Inverse of tabs_StorageWhichTabIsSelected. Selecting WindowsShare also forces the expert tab
    ''' control back to its Simple page, and that call hides the team-functions group. SFTP and the
    ''' fallback page leave the expert control and the team group as they were.
    ''' </summary>
    Sub tabs_StorageTabSetFocus(ByVal index As StorageTabTypeSelectionValues)

        Select Case index
            Case StorageTabTypeSelectionValues.WindowsShare
                Form_Setup_Workspace.TabControl_storagetype.SelectedIndex = 0
                tabs_StorageExpertTabSetFocus(StorageTabExpertSelectionValues.Simple)

            Case StorageTabTypeSelectionValues.SFTP
                Form_Setup_Workspace.TabControl_storagetype.SelectedIndex = 1

            Case Else
                Form_Setup_Workspace.TabControl_storagetype.SelectedIndex = 2

        End Select

    End Sub

    ''' <summary>
    ''' Enables or disables one storage page, using the same index mapping as the selection methods.
    ''' Disabling a page does not move the selection off it, so a caller that needs another page
    ''' shown must also call tabs_StorageTabSetFocus.
    ''' </summary>
    Sub tabs_StorageTabEnable(ByVal index As StorageTabTypeSelectionValues, ByVal value As Boolean)

        Select Case index
            Case StorageTabTypeSelectionValues.WindowsShare
                Form_Setup_Workspace.TabControl_storagetype.TabPages(0).Enabled = value
            Case StorageTabTypeSelectionValues.SFTP
                Form_Setup_Workspace.TabControl_storagetype.TabPages(1).Enabled = value
            Case Else
                Form_Setup_Workspace.TabControl_storagetype.TabPages(2).Enabled = value
        End Select
    End Sub


    ''' <summary>
    ''' Expert selects page 1 and shows the team-functions group. Any other value selects page 0 and
    ''' hides the group, so team visibility always follows the last expert page set here.
    ''' </summary>
    Sub tabs_StorageExpertTabSetFocus(ByVal index As StorageTabExpertSelectionValues)

        Select Case index
            Case StorageTabExpertSelectionValues.Expert
                Form_Setup_Workspace.expertTabControl.SelectedIndex = 1
                tabs_StorageTeamFunctionsVisible(True)
            Case Else
                Form_Setup_Workspace.expertTabControl.SelectedIndex = 0
                tabs_StorageTeamFunctionsVisible(False)
        End Select

    End Sub

    ''' <summary>
    ''' Only page 1 is toggled. Page 0 is never disabled here, so the simple page stays usable
    ''' whatever value is passed.
    ''' </summary>
    Sub tabs_StorageExpertTabEnable(ByVal ExpertEnabled As Boolean)

        If ExpertEnabled = False Then
            Form_Setup_Workspace.expertTabControl.TabPages(1).Enabled = False
        Else
            Form_Setup_Workspace.expertTabControl.TabPages(1).Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Page 0 reads as Simple. Any other index, including -1 with nothing selected, reads as
    ''' Expert.
    ''' </summary>
    Function tabs_StorageExpertWhichTabIsSelected() As StorageTabExpertSelectionValues

        Dim CurrentTabIndex = Form_Setup_Workspace.expertTabControl.SelectedIndex
        Select Case CurrentTabIndex
            Case 0
                Return StorageTabExpertSelectionValues.Simple
            Case Else
                Return StorageTabExpertSelectionValues.Expert
        End Select

    End Function

    ''' <summary>
    ''' Visibility is also set by tabs_StorageExpertTabSetFocus, so a value set here holds only
    ''' until the expert page is changed through that method.
    ''' </summary>
    Sub tabs_StorageTeamFunctionsVisible(ByVal visible As Boolean)

        Form_Setup_Workspace.TeamFunctions_GroupBox.Visible = visible

    End Sub

    ''' <summary>
    ''' Enabled is set independently of Visible. A hidden group keeps whatever Enabled state was
    ''' last assigned and shows it again when made visible.
    ''' </summary>
    Sub tabs_StorageTeamFunctionsEnabled(ByVal enabled As Boolean)

        Form_Setup_Workspace.TeamFunctions_GroupBox.Enabled = enabled

    End Sub

#End Region
#Region "User List"
    ''' <summary>
    ''' Removes only the rows. UserInitialize calls this before it reads the local user, so a failed
    ''' initialization leaves an empty list rather than rows from the previous workspace.
    ''' </summary>
    Public Sub UserEmptyUserList()

        Form_CaltaTor.UserListView.Items.Clear()

    End Sub

#End Region

#Region "USER_Management"
    ''' <summary>
    ''' Flow: find the user folder on the first of three storage directories that answers, and keep
    ''' the files with a user-data extension. Then reduce them to distinct file stems and read each
    ''' record through UserRead. The record belonging to this computer also refreshes LocalUser and
    ''' the permission-based UI. ShowMessages controls only the "mount a workspace" message box; the
    ''' other failures are logged silently.
    ''' </summary>
    Public Sub UserGetList(ShowMessages As Boolean, workspaceindex As Integer)

        'Get the list of users and update the listview. If the file is a user file, the file will be opened to retrieve more information.

        Dim FileExtension As String
        Dim Filename As String
        Dim userfile As String
        Dim FileList As New List(Of String)
        Dim UserNameList As New List(Of String)
        Dim UserDataReadDirectory As String
        Dim FilePatternSearch As String = "*"
        ' listStr(6) declares seven slots, indices 0 to 6. Only 0 to 5 are filled, and the same
        ' array is reused for every row, so every filled slot is reassigned for each user before
        ' its ListViewItem is built.
        Dim listStr(6) As String

        Dim DS As New Code_FileOperations_ZIPSplitMerge.Security
        Dim lvi As ListViewItem
        Dim UserRecord As UserIdentityRecord_Structure

        ' Cleared up front so that either early exit (no workspace, or no drive answering) leaves
        ' an empty list instead of stale rows.
        Form_CaltaTor.UserListView.Items.Clear()

        If Not IsWorkspaceActive() Then
            If ShowMessages Then
                MessageBox.Show("Mount a workspace first", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
            SystemLog("Get User list: No workspace mounted", False)
            Exit Sub
        End If

        FileList.Clear()

        Dim Array_Of_Files() As String = Nothing
        ' The three directories are tried in order. A later one is consulted only when the
        ' previous listing returned Nothing, so the first drive that answers wins even if it lists
        ' fewer files. Example: drive 1 returns Nothing and drive 2 returns five files, so drive 3
        ' is never asked.
        UserDataReadDirectory = Path.Combine(CaltaTorDirectory1, ".CaltaTor.User")
        Array_Of_Files = FileAccessController_DirectoryGetFiles(UserDataReadDirectory, FilePatternSearch, SearchOption.TopDirectoryOnly, Workspace_Current_Index)
        If IsNothing(Array_Of_Files) Then
            UserDataReadDirectory = Path.Combine(CaltaTorDirectory2, ".CaltaTor.User")
            Array_Of_Files = FileAccessController_DirectoryGetFiles(UserDataReadDirectory, FilePatternSearch, SearchOption.TopDirectoryOnly, Workspace_Current_Index)
            If IsNothing(Array_Of_Files) Then
                UserDataReadDirectory = Path.Combine(CaltaTorDirectory3, ".CaltaTor.User")
                Array_Of_Files = FileAccessController_DirectoryGetFiles(UserDataReadDirectory, FilePatternSearch, SearchOption.TopDirectoryOnly, Workspace_Current_Index)
            End If
        End If
        ' No directory answered. The event goes to the audit trail and the method leaves, skipping
        ' the license slot update and the final forced record refresh done at the end.
        If IsNothing(Array_Of_Files) Then
            AuditTrailAddEvent("Retrieving User List", "no user found", "All Drives offline?")
            Exit Sub
        End If

        FileList.AddRange(Array_Of_Files)
        ' Removes repeated paths from the listing before filtering.
        FileList = FileList.Distinct.ToList

        UserNameList.Clear()
        'add user data files only
        For Each userfile In FileList
            FileExtension = Path.GetExtension(userfile)
            'add file to the list view
            If FileExtension.ToLower = FileExtension_Userdata_A.ToLower Or FileExtension.ToLower = FileExtension_Userdata_B.ToLower Or FileExtension.ToLower = FileExtension_Userdata_C.ToLower Then
                Filename = Path.GetFileNameWithoutExtension(userfile)
                UserNameList.Add(Filename)
            End If

        Next
        ' Files that share a stem but carry different user-data extensions collapse into one name
        ' here. There is then one UserRead and at most one row per stem; for example "x" plus
        ' extension A and "x" plus extension B give the single name "x".
        UserNameList = UserNameList.Distinct.ToList

        'update License Listview User Slots
        GUISettingForLicenseAndWorkspaceType(True, UserNameList.Count)

        Form_CaltaTor.UserListView.Items.Clear()
        For Each UserNameFile In UserNameList
            Dim UserNameFile_IDWordOnly = UserNameFile
            ' The current workspace ID is passed as the container ID. UserRead only requires it to
            ' be non-blank before it looks up the file.
            Dim UserName_IDWithContainer As String = Workspace.WS_ID(Workspace_Current_Index)
            ' Reset for each user because UserRead fills the record ByRef and can stop part way.
            ' Without the reset, a partial read could carry the previous user's fields into this
            ' row.
            UserRecord = Nothing
            If (UserRead(UserNameFile_IDWordOnly, UserName_IDWithContainer, UserRecord, False)) Then

                ' A matching device ID marks the record written from this computer. If the local
                ' settings hold no secret user key, the record is rebuilt through UserReInitiate
                ' before it replaces LocalUser. The interface is then re-gated at once, so the
                ' menus agree with the record just read.
                If UserRecord.UIR_DeviceID = UserIdentityRecord.LocalUser.UIR_DeviceID Then
                    'this is the logged in account, update permissions and remove key if not provided.
                    If UserCheckForValidPrivateKey() = False Then
                        UserRecord = UserReInitiate(UserRecord, Workspace_Current_Index)
                    End If
                    UserIdentityRecord.LocalUser = UserRecord

                    UserInitializeInterfacePermissionBased(UserIdentityRecord.LocalUser)

                End If

                ' Rows are added only for records with a non-blank user name. When UserReInitiate
                ' fails it returns an empty record, which is skipped here.
                If Not IsNothing(UserRecord) AndAlso (Trim(UserRecord.UIR_Username) <> String.Empty) Then
                    listStr(0) = UserRecord.UIR_Username
                    ' Role 10 is shown as Admin. Every other value, including 20, shows as User.
                    If UserRecord.UIR_Role = 10 Then
                        listStr(1) = "Admin"
                    Else
                        listStr(1) = "User"
                    End If
                    If UserRecord.UIR_Activated = True Then
                        listStr(2) = "Active"
                    Else
                        listStr(2) = "Waiting"
                    End If
                    Dim LoginDatetime As DateTime = UserRecord.UIR_LastLogin
                    ' The format gives a two-digit day and month, a four-digit year, and a 24-hour
                    ' hour without a leading zero.
                    listStr(3) = LoginDatetime.ToString("dd.MM.yyyy H:mm")
                    listStr(4) = UserRecord.UIR_DeviceID
                    ' The trust column stays blank for users who are not activated. For active
                    ' users only high and medium are named; any other trust level shows "not
                    ' confirmed".
                    If UserRecord.UIR_Activated = False Then
                        listStr(5) = String.Empty
                    Else
                        Select Case UserRecord.UIR_Trustlevel
                            Case CaltaTor_UserTrustLevel.high
                                listStr(5) = "high"
                            Case CaltaTor_UserTrustLevel.medium
                                listStr(5) = "medium"
                            Case Else
                                listStr(5) = "not confirmed"
                        End Select
                    End If

                    Dim lvis = New ListViewItem(listStr)
                    ' Colour rule: this computer's row is dark green when it is active. Any
                    ' inactive row, local or not, ends up dark red, because the check below runs
                    ' after this one and overrides it. Other active rows keep the default colour.
                    If UserRecord.UIR_DeviceID = UserIdentityRecord.LocalUser.UIR_DeviceID Then
                        If UserRecord.UIR_Activated = True Then
                            lvis.BackColor = Color.DarkOliveGreen
                        Else
                            lvis.BackColor = Color.DarkRed
                        End If
                    End If
                    If UserRecord.UIR_Activated = False Then
                        lvis.BackColor = Color.DarkRed
                    End If

                    'Add the item to the listControl
                    lvi = Form_CaltaTor.UserListView.Items.Add(lvis)
                    ' The Tag keeps the same stem that was passed to UserRead, so later actions on
                    ' a selected row can address that file directly.
                    lvi.Tag = UserNameFile_IDWordOnly
                End If

            End If

        Next

        ' A forced re-read of the local user's own file, ignoring the interval, followed by one
        ' more permission pass. The menus therefore reflect the stored record even when no listed
        ' row matched this device.
        UpdateUserRecord(True)
        UserInitializeInterfacePermissionBased(UserIdentityRecord.LocalUser)
        Form_CaltaTor.Cursor = Cursors.Arrow

    End Sub

    ''' <summary>
    ''' Recreates the given user's file by overwriting it through UserCreate, then reads it back. In
    ''' a single-user workspace the user is recreated as creator and admin, activated and with the
    ''' key exchange done. In a multi-user workspace the user comes back as an inactive plain user.
    ''' On any failure the structure is set to Nothing, which resets it to its default, empty
    ''' values.
    ''' </summary>
    Private Function UserReInitiate(UserIR As UserIdentityRecord_Structure, workspaceindex As Long) As UserIdentityRecord_Structure

        Dim IamTheCreator As Boolean
        ' Built from the same three inputs UserCreate uses for the user name passed to it, so the
        ' read-back addresses the file that was just written.
        Dim userfile As String = GetUserFileName(UserIR.UIR_Username, UserLocalData.ThisComputerMACCPU, UserLocalData.ThisComputerMAC)
        Dim UserRole As CaltaTor_UserRoles
        Dim UserName_IDWithContainer As String = Workspace.WS_ID(workspaceindex)
        If Workspace.WS_Type(Workspace_Current_Index) = Workspace_Type.SingleUser Then
            IamTheCreator = True
            UserRole = CaltaTor_UserRoles.Admin
        Else
            IamTheCreator = False
            UserRole = CaltaTor_UserRoles.User
        End If

        ' Overwrite is True, so an existing record file is replaced. TurnNewUserToLocalUser is
        ' True but only takes effect in UserCreate's creator branch. Messages are suppressed.
        If UserCreate(UserIR.UIR_Username, UserRole, UserName_IDWithContainer, IamTheCreator, True, workspaceindex, True, False) = True Then
            LogFileAddEntry_main("User re-initiated " & UserIR.UIR_Username, 2, String.Empty, workspaceindex)
            If UserRead(userfile, UserName_IDWithContainer, UserIR, False) = False Then
                LogFileAddEntry_main("User re-initiation failed (#1122a) " & UserIR.UIR_Username, 2, String.Empty, workspaceindex)
                UserIR = Nothing
            End If
            Return UserIR
        Else
            LogFileAddEntry_main("User re-initiation failed (#1122b) " & UserIR.UIR_Username, 2, String.Empty, workspaceindex)
            UserIR = Nothing
            Return UserIR
        End If

    End Function

    ''' <summary>
    ''' Returns True when the local settings return a non-empty "SecretUserKey" value. The value
    ''' itself is not examined.
    ''' </summary>
    Private Function UserCheckForValidPrivateKey() As Boolean

        If CustomMySettings.Retrieve("SecretUserKey") = String.Empty Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Builds a fresh identity record and writes it through UserWrite. A non-creator record is
    ''' inactive, has no rights, holds only the step-1 user public key, and has no encrypted
    ''' container. A creator record is activated by the local user, gets the full admin rights
    ''' string, and runs the three-step key exchange. In that case the record is written only if
    ''' decoding returns the workspace disk password again.
    ''' </summary>
    Public Function UserCreate(UserName As String, UserRole As CaltaTor_UserRoles, WorkspaceID As String, IamTheWSCreator As Boolean, Overwrite As Boolean, workspaceindex As Integer, TurnNewUserToLocalUser As Boolean, ShowMessages As Boolean) As Boolean

        'Create User tries to create the user
        'Depending of the action the Overwrite parameter determines if an existing user record can be overwritten
        'The function can be run to create the first user
        'The WSID is a container (ie it is CaltaTorStorage#1.Workspaceid.CaltaTorWorkspacev1) and not only the workspaceid.
        Dim UserFileName As String
        Dim TmpStr As String
        Dim EncodedDiskPassword As String = Nothing
        ' Filled field by field. Fields not set on a path, such as UIR_AdminPublicKey for a
        ' non-creator, keep their default values.
        Dim TempUserIdentityRecord As UserIdentityRecord_Structure
        Dim UserXMLFilename As String

        TempUserIdentityRecord.UIR_FilenameOfUIR = String.Empty
        ' The owner comes from the UserName argument, while UIR_Username below comes from
        ' UserLocalData.Username. The two differ when a caller passes another name; the file name
        ' is always derived from the argument.
        TempUserIdentityRecord.UIR_UIROwner = UserName                                    'UIROwner
        TempUserIdentityRecord.UIR_Role = UserRole                                          '10/20
        TempUserIdentityRecord.UIR_Version = 4711
        TempUserIdentityRecord.UIR_Date_created = Now()
        TempUserIdentityRecord.UIR_IP_created = GetIPv4Address()                            'created in
        TempUserIdentityRecord.UIR_Username = UserLocalData.Username        'username
        ' The device ID is the value UserGetList and UserPermissions_helper_confirmpermission
        ' compare against LocalUser to recognise this computer's own record.
        TempUserIdentityRecord.UIR_DeviceID = UserLocalData.ThisComputerMACCPU              'DeviceID
        TempUserIdentityRecord.UIR_IPv4 = GetIPv4Address() 'ipv4
        TempUserIdentityRecord.UIR_IPv6 = GetIPv4Address() 'ipv6
        TempUserIdentityRecord.UIR_MACAdress = getMacAddress()                              'macadress
        TempUserIdentityRecord.UIR_WorkspaceID_created = WorkspaceID                        'workspaceid
        TempUserIdentityRecord.UIR_LastLogin = Now()
        ' A non-creator must be activated later through UserPermissionsEdit. That method builds
        ' the encrypted container once a positive user public key from step 1 is present.
        If IamTheWSCreator = False Then
            TempUserIdentityRecord.UIR_Activated = False                '(must be set to true by admin to register the user)
            TempUserIdentityRecord.UIR_ActivatedBy = String.Empty
            TempUserIdentityRecord.UIR_ActivatedDate = String.Empty
            TempUserIdentityRecord.UIR_UserRights = String.Empty    '[10=add file rights][20=add folder] [30=]
            'Add Encrypted DiskPassword and add this user to the key list (a new container will be added for the new user)
            TempUserIdentityRecord.UIR_UserPublicKey = ExchangePrivateFileKey_User_Step1()
            TempUserIdentityRecord.UIR_EncryptedContainerWithFileKey = String.Empty
        Else
            TempUserIdentityRecord.UIR_Activated = True                'must be set to true by admin to register the user
            TempUserIdentityRecord.UIR_ActivatedBy = UserLocalData.Username
            TempUserIdentityRecord.UIR_ActivatedDate = Now()
            TempUserIdentityRecord.UIR_UserRights = UsergetAdminRights()    '[10=add file rights][20=add folder] [30=]

            'Add Encrypted DiskPassword and add this user to the key list (a new container will be added for the new user)
            TempUserIdentityRecord.UIR_UserPublicKey = ExchangePrivateFileKey_User_Step1()
            ' Step 2 encodes the workspace disk password for the step-1 key, returning the admin
            ' key and, through the ByRef EncodedDiskPassword, the encoded container. Step 3
            ' decodes that container again. The round trip must give back exactly the stored disk
            ' password; otherwise False is returned and no file is written.
            TempUserIdentityRecord.UIR_AdminPublicKey = ExchangePrivateFileKey_Admin_Step2(TempUserIdentityRecord.UIR_UserPublicKey, Workspace.WS_DPW(Workspace_Current_Index), EncodedDiskPassword)
            TmpStr = ExchangePrivateFileKey_User_Step3(TempUserIdentityRecord.UIR_AdminPublicKey, EncodedDiskPassword)
            If (TmpStr <> Workspace.WS_DPW(Workspace_Current_Index)) Or (IsNothing(TmpStr) = True) Then
                SystemLog("Error encoding the Disk Password", True)
                Return False
            End If
            TempUserIdentityRecord.UIR_EncryptedContainerWithFileKey = EncodedDiskPassword
            ' Only this creator branch can replace LocalUser. A non-creator record never becomes
            ' LocalUser inside this function, whatever the flag says.
            If TurnNewUserToLocalUser = True Then
                UserIdentityRecord.LocalUser = TempUserIdentityRecord
            End If
        End If

        ' The file name is the short token from GetUserFileName, based on name, computer ID and
        ' MAC, not the plain user name.
        UserFileName = GetUserFileName(UserName, UserLocalData.ThisComputerMACCPU, UserLocalData.ThisComputerMAC)

        'write the user identity record
        UserXMLFilename = UserWrite(UserName, UserFileName, TempUserIdentityRecord, WorkspaceID, Overwrite, workspaceindex, ShowMessages)
        If UserXMLFilename = False Then
            LogFileAddEntry_main("(#1160) User creation failed '" & UserIdentityRecord.LocalUser.UIR_Username & "'", 2, String.Empty, Workspace_Current_Index)
        Else
            LogFileAddEntry_main("User added successfully: " & UserIdentityRecord.LocalUser.UIR_Username, 2, String.Empty, Workspace_Current_Index)
        End If

        Return UserXMLFilename

    End Function

    Private Function UsergetAdminRights() As String
        Return Int(10 * 40) & Int(10 * 31) & Int(10 * 30) & Int(10 * 14) & Int(10 * 11) & Int(10 * 10) & Int(10 * 12) & Int(10 * 20)
    End Function

    ''' <summary>
    ''' Two-phase write. Part 1 writes the XML into the local temp user folder and hands both paths
    ''' back ByRef. Part 2 checks the file into storage and deletes the temp copy. Both parts run,
    ''' because VB's And does not short-circuit; the result is True only when both succeed.
    ''' </summary>
    Public Function UserWrite(UserName As String, UserFileName As String, UserIR As UserIdentityRecord_Structure, WorkspaceID As String, OverwriteIfExists As Boolean, workspaceindex As Integer, ShowMessages As Boolean) As Boolean

        'workspaceID is the XMLcontainername not the workspace-ID field (which is only the distinct ID number)

        Dim Filecreationsucceeded As Boolean
        Dim XMLuserCheckinsucceeded As Boolean
        'contains the relative path and filename, including the CaltaTor directory
        Dim UserData_relpathfile_target As String = Nothing
        'contains the physical path and filename on the local drive
        Dim UserData_pathfile_local As String = Nothing

        Filecreationsucceeded = UserWrite_Part1create(UserName, UserFileName, UserIR, WorkspaceID, OverwriteIfExists, workspaceindex, ShowMessages, UserData_relpathfile_target, UserData_pathfile_local)
        XMLuserCheckinsucceeded = UserWrite_Part2checkin(UserData_relpathfile_target, UserData_pathfile_local, WorkspaceID, workspaceindex)

        Return Filecreationsucceeded And XMLuserCheckinsucceeded

    End Function
    ''' <summary>
    ''' Checks in order: the user name must be non-blank and at most 50 characters, the file name
    ''' likewise, and the workspace ID non-blank. Then the local folder must exist or be creatable,
    ''' the record must not already be stored unless overwriting, the temp directory must be set up,
    ''' and the target path must be writable. The ByRef paths are assigned only after the name and
    ''' ID checks pass.
    ''' </summary>
    Public Function UserWrite_Part1create(UserName As String, UserFileName As String, UserIR As UserIdentityRecord_Structure, WorkspaceID As String, OverwriteIfExists As Boolean, workspaceindex As Integer, ShowMessages As Boolean, ByRef UserData_relpathfile_target As String, ByRef UserData_pathfile_local As String) As Boolean

        'Create user file
        'User file located on local drive. 
        'Check in will happen later.

        Dim xmlDoc As New XmlDocument
        Dim fileAddLineNr As Integer
        Dim fileAddUser As String = String.Empty
        ' Nothing is turned into an empty string so the Trim and Length checks below cannot fail
        ' on a null name.
        If UserName Is Nothing = True Then
            UserName = String.Empty
        End If
        ' Both limits are 50 characters. Names from GetUserFileName are at most 15 characters and
        ' pass.
        If Trim(UserName) = String.Empty Or (UserName.Length > 50) Then
            If ShowMessages = True Then MessageBox.Show("Invalid Username", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            AuditTrailAddEvent("UserCreate: String empty or Username too long (#1160a) ", "failed", UserName)
            LogFileAddEntry_main("(#1160a) User creation failed - String empty or Username too long" & UserIdentityRecord.LocalUser.UIR_Username, 2, String.Empty, Workspace_Current_Index)
            Return False
        End If
        If Trim(UserFileName) = String.Empty Or (UserFileName.Length > 50) Then
            If ShowMessages = True Then MessageBox.Show("Invalid UserFileName", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            AuditTrailAddEvent("UserCreate: Invalid UserFileName (#1160e) ", "failed", UserFileName)
            LogFileAddEntry_main("(#1160e) User creation failed - Invalid UserFileName: '" & UserFileName & "'", 2, String.Empty, Workspace_Current_Index)
            Return False
        End If

        ' An inactive workspace is only logged here; it does not stop the write.
        If Not IsWorkspaceActive() Then
            SystemLog("UserCreate: No active workspace: " & UserName, False)
        End If

        If Trim(WorkspaceID) = String.Empty Then
            If ShowMessages = True Then MessageBox.Show("Invalid Workspace ID", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            AuditTrailAddEvent("Invalid Workspace ID (#1160b)", "failed", String.Empty)
            LogFileAddEntry_main("(#1160b) User creation failed - Invalid Workspace ID" & UserIdentityRecord.LocalUser.UIR_Username, 2, String.Empty, Workspace_Current_Index)
            Return False
        End If

        ' The local temp path and the storage target share the same relative layout. The temp
        ' working directory holds ".CaltaTor.User\" plus the file name, and the target is that
        ' same relative path.
        UserData_pathfile_local = Path.Combine(CaltaTorLocalTempWorkingDirectory, ".CaltaTor.User", UserFileName)
        Dim UserData_path As String = Path.Combine(CaltaTorLocalTempWorkingDirectory, ".CaltaTor.User")
        UserData_relpathfile_target = Path.Combine(".CaltaTor.User", UserFileName)

        'if file exists in temp, remove - then create new
        If File.Exists(UserData_pathfile_local) Then
            FileNuke(UserData_pathfile_local, 2)
        End If

        If Not System.IO.Directory.Exists(UserData_path) Then
            Try
                IO.Directory.CreateDirectory(UserData_path)
            Catch ex As Exception
                AuditTrailAddEvent("UserCreate: Could not create user path #1160e", "failed", UserData_path)
                LogFileAddEntry_main("(#1160e) User creation failed - Could not create user path" & UserIdentityRecord.LocalUser.UIR_Username, 2, UserData_path, Workspace_Current_Index)
                Return False
            End Try
        End If

        ' Existence in storage is checked only when overwriting is off. With it on, an existing
        ' stored record is replaced at check-in.
        If OverwriteIfExists = False Then
            If FileExistsInCaltaTor(UserData_relpathfile_target, CaltaTor_FileType.File_MetaData) = True Then
                AuditTrailAddEvent("UserCreate: User exists already #1160c", "failed", UserData_path)
                LogFileAddEntry_main("(#1160c) User creation failed - User exists already" & UserIdentityRecord.LocalUser.UIR_Username, 2, UserData_path, Workspace_Current_Index)
                Return False
            End If
        End If

        ' Re-checked after the creation attempt so that a folder which is still missing stops the
        ' write with error code 1120 instead of failing inside the XML writer.
        If Not System.IO.Directory.Exists(UserData_path) Then
            If ShowMessages = True Then MessageBox.Show("User could not be written to storage. Forward this error number to the CaltaTor staff #1120", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            AuditTrailAddEvent("Create User #1160d and #1120", "failed", UserData_path)
            LogFileAddEntry_main("(#1160d and #1120) User creation failed - User could not be written to storage. " & UserIdentityRecord.LocalUser.UIR_Username, 2, UserData_path, Workspace_Current_Index)
            Return False
        End If

        'add check for temp path
        If SetUpTemporaryWorkingDirectory(False, False) = False Then
            AuditTrailAddEvent("(#1160e) Create User \temp", "failed", UserData_path)
            LogFileAddEntry_main("(#1160e) Create User \temp " & UserIdentityRecord.LocalUser.UIR_Username, 2, UserData_path, Workspace_Current_Index)
            Return False
        End If

        ' Probe: creating and at once deleting an empty file at the target path proves the path
        ' can be written before the XML writer opens it.
        Try
            IO.File.Create(UserData_pathfile_local).Dispose()
            FileNuke(UserData_pathfile_local, 2)
        Catch ex As Exception
            AuditTrailAddEvent("(#1160f) User path file contains errors ", "failed", UserData_path)
            LogFileAddEntry_main("(#1160f) User path file contains errors: '" & UserIdentityRecord.LocalUser.UIR_Username & "'", 2, UserData_path, Workspace_Current_Index)
            Return False
        End Try

        ' fileAddLineNr records the last step reached and is quoted in the failure log and
        ' message. Example: an exception while writing the "Deviceid" attribute leaves the value
        ' 9.
        Try
            'error source search: fileAddLineNr is increased with every write to xml
            'and written to the logfile in the catch section

            Dim writer As New XmlTextWriter(UserData_pathfile_local, System.Text.Encoding.UTF8)
            With writer
                'start document
                .Formatting = Formatting.Indented
                .WriteStartDocument()

                'adding a root element
                .WriteStartElement("CaltaTor_User_Identity_Record")

                'document section no 1
                fileAddLineNr = 0
                .WriteStartElement("User_Idendity_record")


                fileAddLineNr = 1
                fileAddUser = UserLocalData.Username

                'write to attributes
                fileAddLineNr = 2
                .WriteAttributeString("FilenameOfDocument", UserIR.UIR_FilenameOfUIR)
                fileAddLineNr = 3
                .WriteAttributeString("Owner", UserIR.UIR_UIROwner)
                fileAddLineNr = 4
                ' Non-string fields such as role, version, dates, activation flag and keys reach
                ' WriteAttributeString through VB's implicit conversion to string.
                ' UserRead_Part2Read converts them back the same way.
                .WriteAttributeString("Role", UserIR.UIR_Role)
                fileAddLineNr = 5
                .WriteAttributeString("Version", UserIR.UIR_Version)
                fileAddLineNr = 6
                .WriteAttributeString("Date_created", UserIR.UIR_Date_created)
                fileAddLineNr = 7
                .WriteAttributeString("IP_created", UserIR.UIR_IP_created)
                fileAddLineNr = 8
                .WriteAttributeString("Username", UserIR.UIR_Username)
                fileAddLineNr = 9
                .WriteAttributeString("Deviceid", UserIR.UIR_DeviceID)
                fileAddLineNr = 10
                .WriteAttributeString("IPv4", UserIR.UIR_IPv4)
                fileAddLineNr = 11
                .WriteAttributeString("IPv6", UserIR.UIR_IPv6)
                fileAddLineNr = 12
                .WriteAttributeString("MACAdress", UserIR.UIR_MACAdress)
                fileAddLineNr = 13
                .WriteAttributeString("WorkspaceID", UserIR.UIR_WorkspaceID_created)
                fileAddLineNr = 14
                .WriteAttributeString("LastLogin", UserIR.UIR_LastLogin)
                fileAddLineNr = 15
                .WriteAttributeString("Activated", UserIR.UIR_Activated)
                fileAddLineNr = 16
                .WriteAttributeString("ActivatedBy", UserIR.UIR_ActivatedBy)
                fileAddLineNr = 17
                .WriteAttributeString("ActivatedDate", UserIR.UIR_ActivatedDate)
                fileAddLineNr = 18
                .WriteAttributeString("UserRights", UserIR.UIR_UserRights)
                fileAddLineNr = 19
                .WriteAttributeString("UserPublicKey", UserIR.UIR_UserPublicKey)
                fileAddLineNr = 20
                .WriteAttributeString("AdminPublicKey", UserIR.UIR_AdminPublicKey)
                fileAddLineNr = 21
                .WriteAttributeString("EncryptedContainerWithFileKey", UserIR.UIR_EncryptedContainerWithFileKey)
                .WriteEndElement()

                fileAddLineNr = 22
                .WriteEndElement()
                'end document
                fileAddLineNr = 23
                .WriteEndDocument()
                fileAddLineNr = 24
            End With
            xmlDoc.Save(writer)
            fileAddLineNr = 25
            writer.Close()
            fileAddLineNr = 26
        Catch ex As Exception
            AuditTrailAddEvent("User could not be written to storage (#1130)", "failed", UserData_path)
            LogFileAddEntry_main("(#1130a) User could not be written to storage , Failure line " & fileAddLineNr.ToString & ": '" & UserIdentityRecord.LocalUser.UIR_Username & "'", 2, UserData_path, Workspace_Current_Index)
            LogFileAddEntry_main("(#1130b) User could not be written to storage , Failure line " & fileAddLineNr.ToString & "'" & UserIdentityRecord.LocalUser.UIR_Username & "'", 2, UserData_pathfile_local, Workspace_Current_Index)
            MessageBox.Show("User could not be written to storage. Forward this error number to the CaltaTor staff #1130, Failure line " & fileAddLineNr.ToString, "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Checks in the temp file as UserData from the temp working directory. The local copy is
    ''' deleted whatever the check-in result, so after a failed check-in no local copy is left.
    ''' </summary>
    Public Function UserWrite_Part2checkin(UserData_relpathfile_target As String, UserData_pathfile_local As String, WorkspaceID As String, workspaceindex As Integer) As Boolean

        Dim XMLCheckinsucceeded As Boolean
        XMLCheckinsucceeded = AddFileToCaltaTorHelper_01(UserData_relpathfile_target, CaltaTorLocalTempWorkingDirectory, UserData_pathfile_local, False, False, False, CaltaTor_FileType.UserData, workspaceindex)
        FileNuke(UserData_pathfile_local, 2)
        Return XMLCheckinsucceeded
    End Function
    ''' <summary>
    ''' Checks the record out to a temp file, then parses it. Parsing is skipped when checkout
    ''' fails. User is filled only by the parsing step, so after a checkout failure it stays as
    ''' passed in.
    ''' </summary>
    Public Function UserRead(UserFileName As String, WorkspaceID As String, ByRef User As UserIdentityRecord_Structure, ShowMessages As Boolean) As Boolean

        Dim XMLCheckedoutSucceeded As Boolean = False
        Dim XMLreadSuceeded As Boolean = False
        Dim XMLFile As String = Nothing

        XMLCheckedoutSucceeded = UserRead_Part1Checkout(UserFileName, WorkspaceID, XMLFile, ShowMessages)
        If XMLCheckedoutSucceeded = True Then
            XMLreadSuceeded = UserRead_Part2Read(XMLFile, User)
        End If

        Return XMLCheckedoutSucceeded And XMLreadSuceeded
    End Function

    ''' <summary>
    ''' Needs an active workspace and a non-blank workspace ID. UserFileName is taken relative to
    ''' ".CaltaTor.User". A record not found in storage as UserData triggers a file-level
    ''' consistency check on that path before the function returns False. Otherwise the file is
    ''' checked out and the temp path comes back through UIR_pathfile_temp.
    ''' </summary>
    Public Function UserRead_Part1Checkout(UserFileName As String, WorkspaceID As String, ByRef UIR_pathfile_temp As String, ShowMessages As Boolean) As Boolean

        ' UserFileName is the refpath
        ' user file size may equal zero
        Dim xmlDoc As New XmlDocument
        Dim xmloutput1 As String = String.Empty
        Dim ConsistencyCheckActionRequired As Boolean
        Dim FileOnCaltaTor_Drive1 As Boolean
        Dim FileOnCaltaTor_Drive2 As Boolean
        Dim FileOnCaltaTor_Drive3 As Boolean
        Dim ConsistencyCheckAllFilesMissing As Boolean
        Dim Files_Listing_Array As New List(Of String)
        Dim UIR_relpathfile_target As String

        Dim XMLTempCorruptionReport As New XmlDocument

        If Not IsWorkspaceActive() Then

            If ShowMessages = True Then MessageBox.Show("Mount a workspace first", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            SystemLog("UserRead: No active workspace: " & UserFileName, True)
            Return False
        End If

        If Trim(WorkspaceID) = String.Empty Then
            If ShowMessages = True Then MessageBox.Show("Invalid Workspace ID", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            SystemLog("UserRead Invalid Workspace ID", True)
            Return False
        End If

        Dim XMLFile As String = Path.Combine(CaltaTorLocalTempWorkingDirectory, ".CaltaTor.User", UserFileName)
        Dim XMLPath As String = Path.Combine(CaltaTorLocalTempWorkingDirectory, ".CaltaTor.User")
        Dim XMLcontainer_pathfile As String = Path.Combine(".CaltaTor.User", UserFileName)

        'file exists?
        If File.Exists(XMLFile) Then
            ' Removes a temp copy left by an earlier read so the checkout starts fresh.
            FileNuke(XMLFile, 2)
        End If

        'if the user file is missing, run the consistency check on it
        If FileExistsInCaltaTor(XMLcontainer_pathfile, CaltaTor_FileType.UserData) = False Then
            ConsistencyCheckActionRequired = ConsistencyCheckFileLevel_Main(XMLcontainer_pathfile, True, 30, 10, True, False, ConsistencyCheckAllFilesMissing, FileOnCaltaTor_Drive1, FileOnCaltaTor_Drive2, FileOnCaltaTor_Drive3, Files_Listing_Array, XMLTempCorruptionReport, True)
            If ShowMessages = True Then MessageBox.Show("User does not exist", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            SystemLog("UserRead: User does not exist" & UserFileName, False)
            Return False
        End If

        ' Created without a Try block, so an exception here goes to the caller.
        If Not System.IO.Directory.Exists(XMLPath) Then
            System.IO.Directory.CreateDirectory(XMLPath)
        End If

        UIR_relpathfile_target = XMLcontainer_pathfile
        UIR_pathfile_temp = CheckOutDocumentLowLevel(UIR_relpathfile_target, False, True, CaltaTor_FileType.UserData, True)

        ' Checkout reports failure as an empty path, so any non-empty path counts as success.
        If UIR_pathfile_temp <> String.Empty Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function UserRead_Part2Read(UIR_pathfile_temp As String, ByRef User As UserIdentityRecord_Structure) As Boolean

        Dim doc As XmlDocument

        If Not UIR_pathfile_temp = String.Empty Then
            doc = New XmlDocument
            ' With no resolver, external entities and DTD references in the file are not fetched
            ' while loading.
            doc.XmlResolver = Nothing
            Try
                'read user file
                doc.Load(UIR_pathfile_temp)
                ' Every child of the root overwrites the same fields, so with several children the
                ' last one wins. The writer produces exactly one child.
                For i = 0 To doc.DocumentElement.ChildNodes.Count - 1
                    Dim node As XmlNode = doc.DocumentElement.ChildNodes(i)
                    ' A missing attribute makes .Value throw on Nothing, which lands in the Catch.
                    ' Fields assigned before the missing one stay set in the ByRef User, and
                    ' fields after it keep their earlier values.
                    User.UIR_FilenameOfUIR = node.Attributes("FilenameOfDocument").Value
                    User.UIR_UIROwner = node.Attributes("Owner").Value
                    User.UIR_Role = node.Attributes("Role").Value
                    User.UIR_Version = node.Attributes("Version").Value
                    User.UIR_Date_created = node.Attributes("Date_created").Value
                    User.UIR_IP_created = node.Attributes("IP_created").Value
                    User.UIR_Username = node.Attributes("Username").Value
                    User.UIR_DeviceID = node.Attributes("Deviceid").Value
                    User.UIR_IPv4 = node.Attributes("IPv4").Value
                    User.UIR_IPv6 = node.Attributes("IPv6").Value
                    User.UIR_MACAdress = node.Attributes("MACAdress").Value
                    User.UIR_WorkspaceID_created = node.Attributes("WorkspaceID").Value
                    User.UIR_LastLogin = node.Attributes("LastLogin").Value
                    User.UIR_Activated = node.Attributes("Activated").Value
                    User.UIR_ActivatedBy = node.Attributes("ActivatedBy").Value
                    User.UIR_ActivatedDate = node.Attributes("ActivatedDate").Value
                    User.UIR_UserRights = node.Attributes("UserRights").Value
                    User.UIR_UserPublicKey = node.Attributes("UserPublicKey").Value
                    User.UIR_AdminPublicKey = node.Attributes("AdminPublicKey").Value
                    User.UIR_EncryptedContainerWithFileKey = node.Attributes("EncryptedContainerWithFileKey").Value
                Next
            Catch ex As Exception
                ' On a load or parse error the temp copy is deleted and False is returned. The
                ' temp copy is also deleted after a successful read below, so no decrypted record
                ' stays on disk either way.
                SystemLog(ex.Message & " 137", True)
                FileAccessController_FileDelete(UIR_pathfile_temp, Workspace_Current_Index)
                Return False
            End Try
            FileAccessController_FileDelete(UIR_pathfile_temp, Workspace_Current_Index)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Deletion is handled only in a multi-user workspace; otherwise the result stays False and
    ''' nothing is shown. Without forcedelete the caller must hold role 10 and must not name their
    ''' own file; forcedelete skips both checks. The result is whatever the low-level removal
    ''' reports.
    ''' </summary>
    Public Function UserDelete(UserFileName As String, forcedelete As Boolean) As Boolean

        Dim result As Boolean = False
        Dim UserName_IDWithContainer As String = Nothing
        Dim CaltaTor_Directory As String = Nothing
        Dim TempUserRec As New UserIdentityRecord_Structure

        If Workspace.WS_Type(Workspace_Current_Index) = Workspace_Type.MultiUser Then

            If forcedelete = False Then

                If UserIdentityRecord.LocalUser.UIR_Role <> 10 Then
                    MessageBox.Show("Only an Admin can delete a User.", "CaltaTor - delete user", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    LogFileAddEntry_main("Non admin user '" & UserIdentityRecord.LocalUser.UIR_Username & "' attempts to delete user '" & UserFileName & "'", 2, UserFileName, Workspace_Current_Index)
                    result = False
                    Return result
                End If

                ' The caller's own file is found by recomputing the local user's token and
                ' comparing it exactly with the file name passed in, such as a list row's Tag.
                Dim LoginUserFile As String = GetUserFileName(UserLocalData.Username, UserLocalData.ThisComputerMACCPU, UserLocalData.ThisComputerMAC)

                If LoginUserFile = UserFileName Then
                    MessageBox.Show("You can not delete yourself.", "CaltaTor - delete user", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    LogFileAddEntry_main("Admin user attempts to delete his own account", 2, UserIdentityRecord.LocalUser.UIR_Username, Workspace_Current_Index)
                    result = False
                    Return result
                End If

            End If

            If RemoveFilesFromCaltaTorLowLevel(".CaltaTor.User", UserFileName, CaltaTor_FileType.UserData, Workspace_Current_Index) = True Then
                result = True
            Else
                result = False
            End If

        End If

        Return result

    End Function

    ''' <summary>
    ''' Promotes the local user to admin by proving possession of the workspace master record.
    ''' Sequence: at least one workspace, password verification (cancel and wrong password give
    ''' separate log codes), choose the master record file, then MasterRecord_Read with the verified
    ''' value and the current workspace ID. After that the local record is rewritten with admin
    ''' rights and a new key exchange, written, and the list, license panel and tree are refreshed.
    ''' </summary>
    Public Sub Admin_Reestablish()

        'this sub must work offline

        Dim TmpStr As String
        Dim result As Integer
        Dim ReturnVal As String
        Dim EncodedDiskPassword As String = Nothing
        Dim CancelByUser As Boolean
        Dim CPIfileName As String
        Dim success As Boolean
        Dim IdentityRecord As String
        Dim TmpWSID As String
        Dim workspaceindex As Integer

        Dim tmpMasterrecord As New UserIdentityRecord_Structure

        ' With no workspaces counted, the method does nothing, not even a log entry.
        workspaceindex = Code_Base.Workspace_Count()
        If workspaceindex > 0 Then

            LogFileAddEntry_main("(#8000) ADMIN RE-ESTABLISH ATTEMPT BY: " & UserIdentityRecord.LocalUser.UIR_Username, 2, String.Empty, Workspace_Current_Index)

            ' ReturnVal is filled by the password dialog and later handed to MasterRecord_Read.
            If Password_Verification(ReturnVal, CancelByUser) = False Then
                If CancelByUser = True Then
                    LogFileAddEntry_main("(#8004) ADMIN RE-ESTABLISH ATTEMPT CANCELED BY: " & UserIdentityRecord.LocalUser.UIR_Username, 2, String.Empty, Workspace_Current_Index)
                    Exit Sub
                Else
                    LogFileAddEntry_main("(#8005) ADMIN RE-ESTABLISH ATTEMPT FAILED DUE TO WRONG PASSWORD - BY: " & UserIdentityRecord.LocalUser.UIR_Username, 2, String.Empty, Workspace_Current_Index)
                    MessageBox.Show("Wrong password.", "CaltaTor - Admin", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If

            TmpWSID = Workspace.WS_ID(Workspace_Current_Index)
            Form_CaltaTor.OpenFileDialog1.Multiselect = False
            Form_CaltaTor.OpenFileDialog1.Title = "CaltaTor - Please select the Masterrecord file"
            Form_CaltaTor.OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            Form_CaltaTor.OpenFileDialog1.Filter = "CaltaTor files (*" & FileExtension_Masterrecord & ")|*" & FileExtension_Masterrecord & "|All files (*.*)|*.*"
            Form_CaltaTor.OpenFileDialog1.FilterIndex = 1
            Form_CaltaTor.OpenFileDialog1.FileName = String.Empty

            ' Only Cancel aborts. Any other dialog result goes on with the selected file name.
            result = Form_CaltaTor.OpenFileDialog1.ShowDialog()
            If result = Windows.Forms.DialogResult.Cancel Then
                success = False
                LogFileAddEntry_main("(#8010) ADMIN RE-ESTABLISH ATTEMPT CANCELED BY: " & UserIdentityRecord.LocalUser.UIR_Username, 2, String.Empty, Workspace_Current_Index)
                Exit Sub
            Else
                CPIfileName = Form_CaltaTor.OpenFileDialog1.FileName
                success = MasterRecord_Read(CPIfileName, Workspace_Current_Index, ReturnVal, TmpWSID, tmpMasterrecord)
            End If

            If success = True Then

                'Change user details
                UserIdentityRecord.LocalUser.UIR_Activated = True
                UserIdentityRecord.LocalUser.UIR_ActivatedBy = "Masterrecord"
                UserIdentityRecord.LocalUser.UIR_ActivatedDate = Now()
                UserIdentityRecord.LocalUser.UIR_UserRights = UsergetAdminRights()
                UserIdentityRecord.LocalUser.UIR_Role = 10    '10 is admin
                'increase key number
                UserIdentityRecord.LocalUser.UIR_UserPublicKey = ExchangePrivateFileKey_User_Step1()
                ' Same three-step round trip as in UserCreate. A result differing from the
                ' workspace disk password ends the method after a system log; LocalUser then
                ' already carries the new role and keys, but no file is written.
                UserIdentityRecord.LocalUser.UIR_AdminPublicKey = ExchangePrivateFileKey_Admin_Step2(UserIdentityRecord.LocalUser.UIR_UserPublicKey, Workspace.WS_DPW(Workspace_Current_Index), EncodedDiskPassword)
                TmpStr = ExchangePrivateFileKey_User_Step3(UserIdentityRecord.LocalUser.UIR_AdminPublicKey, EncodedDiskPassword)
                If (TmpStr <> Workspace.WS_DPW(Workspace_Current_Index)) Or (IsNothing(TmpStr) = True) Then
                    SystemLog("Error encoding the Disk Password", True)
                    Exit Sub
                End If

                TmpStr = "4711"
                TmpStr = Nothing
                UserIdentityRecord.LocalUser.UIR_EncryptedContainerWithFileKey = EncodedDiskPassword
                'Change user file / write record for old user and for new
                IdentityRecord = GetUserFileName(UserIdentityRecord.LocalUser.UIR_Username, UserIdentityRecord.LocalUser.UIR_DeviceID, UserIdentityRecord.LocalUser.UIR_MACAdress)

                ' Written with overwrite on, under the record's own creation workspace ID as
                ' container.
                If UserWrite(UserIdentityRecord.LocalUser.UIR_Username, IdentityRecord, UserIdentityRecord.LocalUser, UserIdentityRecord.LocalUser.UIR_WorkspaceID_created, True, Workspace_Current_Index, False) = False Then
                    LogFileAddEntry_main("(#8041) ADMIN RE-ESTABLISH FAILED DUE TO FAILED USER WRITE - BY: " & UserIdentityRecord.LocalUser.UIR_Username, 2, CPIfileName, Workspace_Current_Index)
                    MessageBox.Show("User record could not be written", "CaltaTor - Admin", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                'update userlist in UI
                UserGetList(False, Workspace_Current_Index)
                'User verification successful. You are admin now
                Form_InformationPanelSmall.InfoMiniPanel("User Verification", "OK", False, True, True, True, True)


                ' Logged only after the write succeeded and the list was rebuilt from storage.
                LogFileAddEntry_main("(#8030) ADMIN RE-ESTABLISH SUCCEEDED BY:  " & UserIdentityRecord.LocalUser.UIR_Username, 2, CPIfileName, Workspace_Current_Index)

                'update license information
                GUISettingForLicenseAndWorkspaceType(False, -1)

                ' The tree is rebuilt so folders newly permitted by the admin role appear.
                TreeView_Populate(RootText.Show_WorkspaceRootname)

                MessageBox.Show("Welcome back.", "CaltaTor - Admin", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else
                LogFileAddEntry_main("(#8040) ADMIN RE-ESTABLISH FAILED DUE TO WRONG MASTERRECORD - BY: " & UserIdentityRecord.LocalUser.UIR_Username, 2, CPIfileName, Workspace_Current_Index)
                MessageBox.Show("Masterrecord does not match the current workspace.", "CaltaTor - Admin", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the rights dialog for one user and saves the result. Guards: a mounted workspace, a
    ''' multi-user workspace, and an activated local user. An admin is re-checked against storage
    ''' before editing. Non-admins may open only their own record, and the dialog is read-only for
    ''' them. On save, role, activation and rights are taken from the form, a key container is added
    ''' when activating, and the record is rewritten.
    ''' </summary>
    Public Sub UserPermissionsEdit(UserFileName As String)

        Dim NewUserEncryptedContainerWithFileKey As String = String.Empty
        Dim PublicKey As Long
        Dim DiskPassword_DPW As String
        Dim LoginUserFile As String
        Dim TempUserRec As New UserIdentityRecord_Structure
        Dim Formdata_userpermission As String
        Dim ViewMyOwnRecord As Boolean = False

        If Not IsWorkspaceActive() Then
            MessageBox.Show("Mount a workspace first", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            SystemLog("Set user permissions: No workspace mounted")
            Exit Sub
        End If

        If Workspace.WS_Type(Workspace_Current_Index) = Workspace_Type.SingleUser Then
            MessageBox.Show("This is a Single User Workspace which requires a password. Users can not be edited.", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            SystemLog("Edit User in Single User Workspace failed")
            Exit Sub
        End If

        ' A local user who is not activated leaves silently, with no message or log.
        If UserIdentityRecord.LocalUser.UIR_Activated = False Then Exit Sub

        LoginUserFile = GetUserFileName(UserLocalData.Username, UserLocalData.ThisComputerMACCPU, UserLocalData.ThisComputerMAC)
        If LoginUserFile = UserFileName Then ViewMyOwnRecord = True

        ' An admin's role is confirmed from the stored file. If storage no longer says 10,
        ' LocalUser is replaced, and the check below then limits the user to their own record.
        ' Failing to read the own file aborts.
        If UserIdentityRecord.LocalUser.UIR_Role = 10 Then
            Dim TempUserName_IDWithContainer As New UserIdentityRecord_Structure
            'admin has to be updated
            LoginUserFile = GetUserFileName(UserLocalData.Username, UserLocalData.ThisComputerMACCPU, UserLocalData.ThisComputerMAC)
            If UserRead(LoginUserFile, Workspace.WS_ID(Workspace_Current_Index), TempUserName_IDWithContainer, False) = True Then
                If TempUserName_IDWithContainer.UIR_Role <> 10 Then
                    'update user identity record
                    UserIdentityRecord.LocalUser = TempUserName_IDWithContainer
                End If
            Else
                MessageBox.Show("Error reading user file. Contact your Administrator to change user settings.", "CaltaTor - User Management", MessageBoxButtons.OK, MessageBoxIcon.Error)
                SystemLog("Set user permissions, error reading admin")
                Exit Sub
            End If
        End If
        If UserIdentityRecord.LocalUser.UIR_Role <> 10 And ViewMyOwnRecord = False Then
            MessageBox.Show("Contact your Administrator to change user settings.", "CaltaTor - User Management", MessageBoxButtons.OK, MessageBoxIcon.Error)
            SystemLog("Set user permissions: user tried to change permissions")
            Exit Sub
        End If

        ' The target record is read, the form filled, and the info panel cleared before the modal
        ' dialog opens. UserRightsFormActions is reset to Nothing so that only a save made in this
        ' dialog is acted on.
        If UserRead(UserFileName, Workspace.WS_ID(Workspace_Current_Index), TempUserRec, False) = True Then
            UserPermission_helper_fillform(ViewMyOwnRecord, TempUserRec)

            'reset license information / or other messages currently shown (to avoid knowing who has changed user permissions to a specific document for example)
            Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)
            UserIdentityRecord.UserRightsFormActions = Nothing
            'Form opens
            Form_UserRights.ShowDialog()

            If UserIdentityRecord.UserRightsFormActions = UserRightsFormActionsEnum.save Then
                LogFileAddEntry_main("User Permissions change request; User: '" & TempUserRec.UIR_Username & "' current Permissions ", 2, "'" & TempUserRec.UIR_UserRights.ToString & "'", Workspace_Current_Index)

                ' The role is written as 10 for the Admin radio button and 20 otherwise.
                If Form_UserRights.RadioButton_Admin.Checked = True Then
                    TempUserRec.UIR_Role = 10
                Else
                    TempUserRec.UIR_Role = 20
                End If
                TempUserRec.UIR_Activated = Form_UserRights.CheckBox_Activate.Checked
                Formdata_userpermission = UserPermission_helper_readform()
                TempUserRec.UIR_UserRights = Formdata_userpermission


                'if activation checkbox has been changed to give this user rights, then the user public key must be increased and the new diskpassword access must be generated for him
                If (TempUserRec.UIR_Activated = True AndAlso (TempUserRec.UIR_AdminPublicKey <= 0 Or (TempUserRec.UIR_EncryptedContainerWithFileKey.Length = 0))) Then
                    If (TempUserRec.UIR_UserPublicKey > 0) Then
                        'Add Encrypted DiskPassword and add this user to the key list (a new container will be added for the new user)
                        'Step 2 - Encode DiskPassword, store in User File
                        PublicKey = TempUserRec.UIR_UserPublicKey      'not saved
                        ' For the acting user this goes through GetPassword's Case Else path,
                        ' which yields the disk password the new container is encoded with.
                        DiskPassword_DPW = GetPassword(CaltaTor_FileType.File_ContentData, String.Empty)
                        TempUserRec.UIR_AdminPublicKey = ExchangePrivateFileKey_Admin_Step2(PublicKey, DiskPassword_DPW, NewUserEncryptedContainerWithFileKey)
                        TempUserRec.UIR_EncryptedContainerWithFileKey = NewUserEncryptedContainerWithFileKey
                    End If

                End If

                Form_InformationPanelSmall.InfoMiniPanel("Saving User", "working", True, False, False, False, True)

                'Change user file / write record for old user and for new
                UserWrite(TempUserRec.UIR_Username, UserFileName, TempUserRec, TempUserRec.UIR_WorkspaceID_created, True, Workspace_Current_Index, False)

                ' Shown after UserWrite returns; its result is not checked here.
                Form_InformationPanelSmall.InfoMiniPanel("Saving User", "done", True, True, True, False, True)

                LogFileAddEntry_main("User Permissions successfully changed; User '" & TempUserRec.UIR_Username & "' to ", 2, "'" & Formdata_userpermission.ToString & "'", Workspace_Current_Index)

                ' The list is rebuilt from storage so the edited row shows its new role and
                ' status.
                UserGetList(False, Workspace_Current_Index)
            End If
        Else
            SystemLog("Error reading user", True)
        End If

        'revert the license information / or other messages to license info.
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)

    End Sub

    ''' <summary>
    ''' Role 10 passes at once, before activation or rights are looked at. For a record from this
    ''' device, the local record is refreshed first (throttled by UpdateUserRecord) and used instead
    ''' of the passed one. If that refresh fails, it sets LocalUser inactive, so the activation
    ''' check below then rejects. The rights string is then split into 3-character codes and
    ''' searched for the requested code.
    ''' </summary>
    Public Function UserPermissions_helper_confirmpermission(user As UserIdentityRecord_Structure, PermissionRequested As String, showMessagesInteractive As Boolean, SmartLogWrite As Boolean) As Boolean

        If user.UIR_Role = 10 Then Return True

        'lookup if user has permission to perform this action on file
        'if not, return false
        If user.UIR_DeviceID = UserIdentityRecord.LocalUser.UIR_DeviceID Then
            'the user details are up-to-date (which means that admin can revoke immediatetly)
            'otherwise the local userpermission must be taken from local class userIdentityRecord.LocalUser
            Dim DontCare As Boolean = UpdateUserRecord(False)
            user = UserIdentityRecord.LocalUser
        End If

        Dim UserRightsArray() As String
        Dim UserRightsRequestedInvert() As String
        Dim UserRightsValidate As String = user.UIR_UserRights
        Dim WriteLog As Boolean = True
        ' With SmartLogWrite, log entries are suppressed while the last log write is under five
        ' minutes old. The checks themselves still run and still reject.
        If SmartLogWrite = True Then
            If (Math.Abs(DateDiff(DateInterval.Minute, Now(), UserLocalData.LastLogWrite)) < 5) Then
                WriteLog = False
            End If
        End If

        If user.UIR_Activated = False Then
            SystemLog("Permission failure")
            If WriteLog = True Then LogFileAddEntry_main("User Permission failed - not activated (#2052)" & UserIdentityRecord.LocalUser.UIR_Username, 1, UserLocalData.Username, Workspace_Current_Index)
            If showMessagesInteractive = True Then MessageBox.Show("Your account has not been activated yet. Contact the workspace administrator to get activated.", "CaltaTor - User Activation", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End If

        If UserRightsValidate = Nothing Or UserRightsValidate = String.Empty Then
            SystemLog("Permission failure")
            If WriteLog = True Then LogFileAddEntry_main("User Permission failed - no permissions set (#2050)" & UserIdentityRecord.LocalUser.UIR_Username & "Requested Permission:" & PermissionRequested, 1, UserLocalData.Username, Workspace_Current_Index)
            If showMessagesInteractive = True Then MessageBox.Show("You don't have permission to perform this action. Contact the workspace administrator to change user permissions.", "CaltaTor - User Permissions", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End If

        If UserRightsValidate Is Nothing = True Then Return False

        ' Rights are stored as concatenated 3-character codes, so a length that is not a multiple
        ' of 3 is rejected silently. Example: "1401" has length 4, remainder 1, so the result is
        ' False.
        If UserRightsValidate.Length Mod 3 > 0 Then Return False

        ' Splits into consecutive 3-character pieces. Example: "140100" gives "140" and "100". A
        ' request for "100" matches; a request for "310" finds nothing and returns False.
        UserRightsArray = Enumerable.Range(0, UserRightsValidate.Length \ 3).[Select](Function(x) UserRightsValidate.Substring(x * 3, 3)).ToArray()
        ' Each piece is lower-cased and tested with Contains. Since codes and requests are three
        ' digits, a match is in effect an exact match on one piece.
        UserRightsRequestedInvert = Array.FindAll(UserRightsArray, Function(s) s.ToLower().Contains(PermissionRequested))

        If UserRightsRequestedInvert.Length = 0 Then
            SystemLog("Permission failure")
            If WriteLog = True Then LogFileAddEntry_main("User Permission failed (#2051)" & UserIdentityRecord.LocalUser.UIR_Username & "Requested Permission:" & PermissionRequested & " - User Permission:" & UserRightsValidate, 1, UserLocalData.Username, Workspace_Current_Index)
            If showMessagesInteractive = True Then MessageBox.Show("You don't have permission to perform this action. Contact the workspace administrator to change user permissions.", "CaltaTor - User Permissions", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Fills the rights dialog. A local admin gets an editable form. A non-admin viewing their own
    ''' record gets it read-only. A non-admin viewing someone else gets every privilege box cleared
    ''' and an early exit, leaving the info label and activation box unfilled. For a user-role
    ''' record, each checkbox is set by asking UserPermissions_helper_confirmpermission for that
    ''' box's code.
    ''' </summary>
    Private Sub UserPermission_helper_fillform(ViewMyOwnRecord As Boolean, User_struct As UserIdentityRecord_Structure)

        If UserIdentityRecord.LocalUser.UIR_Role = 10 Then
            Form_UserRights.Info_Panel.Enabled = True
            Form_UserRights.Button_Save.Enabled = True
        Else
            If ViewMyOwnRecord = True Then
                'viewing one self - read only
                Form_UserRights.Info_Panel.Enabled = False
                Form_UserRights.Button_Save.Enabled = False
            Else
                'viewing other user - not your role. deny privileg setting.
                Form_UserRights.CheckBox_AddFiles.Checked = False
                Form_UserRights.CheckBox_addfolders.Checked = False
                Form_UserRights.CheckBox_backup.Checked = False
                Form_UserRights.CheckBox_checkin.Checked = False
                Form_UserRights.CheckBox_checkout.Checked = False
                Form_UserRights.CheckBox_deletefiles.Checked = False
                Form_UserRights.CheckBox_deletefolders.Checked = False
                Form_UserRights.CheckBox_recoverhistory.Checked = False
                Form_UserRights.CheckBox_offload.Checked = False
                Exit Sub
            End If
        End If

        Dim UserString As String
        Dim Line1 As String = "Username:     " & User_struct.UIR_Username
        Dim Line2 As String = "Created on:   " & User_struct.UIR_Date_created
        Dim Line3 As String = "Activated by: " & User_struct.UIR_ActivatedBy
        Dim Line4 As String = "Last login:   " & User_struct.UIR_LastLogin
        Dim Line5 As String = "Client ID:    " & User_struct.UIR_DeviceID

        UserString = Line1 & vbCrLf & Line2 & vbCrLf & Line3 & vbCrLf & Line4 & vbCrLf & Line5

        Form_UserRights.Label_UserInformation.Text = UserString
        Form_UserRights.CheckBox_Activate.Checked = User_struct.UIR_Activated
        ' A role-10 record shows every box ticked, regardless of its stored rights string.
        If User_struct.UIR_Role = 10 Then
            Form_UserRights.RadioButton_Admin.Checked = True
            Form_UserRights.CheckBox_AddFiles.Checked = True
            Form_UserRights.CheckBox_addfolders.Checked = True
            Form_UserRights.CheckBox_backup.Checked = True
            Form_UserRights.CheckBox_checkin.Checked = True
            Form_UserRights.CheckBox_checkout.Checked = True
            Form_UserRights.CheckBox_deletefiles.Checked = True
            Form_UserRights.CheckBox_deletefolders.Checked = True
            Form_UserRights.CheckBox_recoverhistory.Checked = True
            Form_UserRights.CheckBox_offload.Checked = True
        Else
            Form_UserRights.RadioButton_User.Checked = True
            ' The privilege boxes can be edited only while the record is activated.
            If User_struct.UIR_Activated = True Then
                Form_UserRights.GroupBox_priviledges.Enabled = True
            Else
                Form_UserRights.GroupBox_priviledges.Enabled = False
            End If
            ' Code to checkbox mapping, matching UserPermission_helper_readform: 140 add files,
            ' 310 add folders, 400 backup, 110 check-in, 100 check-out, 120 delete files, 300
            ' delete folders, 200 recover history, 150 offload. If the edited record is this
            ' device's own, confirmpermission checks the refreshed local record instead.
            If UserPermissions_helper_confirmpermission(User_struct, "140", False, True) = True Then
                Form_UserRights.CheckBox_AddFiles.Checked = True
            Else
                Form_UserRights.CheckBox_AddFiles.Checked = False
            End If
            If UserPermissions_helper_confirmpermission(User_struct, "310", False, True) = True Then
                Form_UserRights.CheckBox_addfolders.Checked = True
            Else
                Form_UserRights.CheckBox_addfolders.Checked = False
            End If
            If UserPermissions_helper_confirmpermission(User_struct, "400", False, True) = True Then
                Form_UserRights.CheckBox_backup.Checked = True
            Else
                Form_UserRights.CheckBox_backup.Checked = False
            End If
            If UserPermissions_helper_confirmpermission(User_struct, "110", False, True) = True Then
                Form_UserRights.CheckBox_checkin.Checked = True
            Else
                Form_UserRights.CheckBox_checkin.Checked = False
            End If
            If UserPermissions_helper_confirmpermission(User_struct, "100", False, True) = True Then
                Form_UserRights.CheckBox_checkout.Checked = True
            Else
                Form_UserRights.CheckBox_checkout.Checked = False
            End If
            If UserPermissions_helper_confirmpermission(User_struct, "120", False, True) = True Then
                Form_UserRights.CheckBox_deletefiles.Checked = True
            Else
                Form_UserRights.CheckBox_deletefiles.Checked = False
            End If
            If UserPermissions_helper_confirmpermission(User_struct, "300", False, True) = True Then
                Form_UserRights.CheckBox_deletefolders.Checked = True
            Else
                Form_UserRights.CheckBox_deletefolders.Checked = False
            End If
            If UserPermissions_helper_confirmpermission(User_struct, "200", False, True) = True Then
                Form_UserRights.CheckBox_recoverhistory.Checked = True
            Else
                Form_UserRights.CheckBox_recoverhistory.Checked = False
            End If
            If UserPermissions_helper_confirmpermission(User_struct, "150", False, True) = True Then
                Form_UserRights.CheckBox_offload.Checked = True
            Else
                Form_UserRights.CheckBox_offload.Checked = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the rights string by appending one 3-character code per ticked box, in a fixed order.
    ''' Example: add files and check-out ticked gives "140100". With nothing ticked the result is
    ''' empty, which confirmpermission rejects as "no permissions set".
    ''' </summary>
    Private Function UserPermission_helper_readform() As String
        Dim RequestedUserAccessRights As String = String.Empty

        If Form_UserRights.CheckBox_AddFiles.Checked = True Then
            RequestedUserAccessRights = RequestedUserAccessRights & Int(140)
        End If
        If Form_UserRights.CheckBox_addfolders.Checked = True Then
            RequestedUserAccessRights = RequestedUserAccessRights & Int(310)
        End If
        If Form_UserRights.CheckBox_backup.Checked = True Then
            RequestedUserAccessRights = RequestedUserAccessRights & Int(400)
        End If
        If Form_UserRights.CheckBox_checkin.Checked = True Then
            RequestedUserAccessRights = RequestedUserAccessRights & Int(110)
        End If
        If Form_UserRights.CheckBox_checkout.Checked = True Then
            RequestedUserAccessRights = RequestedUserAccessRights & Int(100)
        End If
        If Form_UserRights.CheckBox_deletefiles.Checked = True Then
            RequestedUserAccessRights = RequestedUserAccessRights & Int(120)
        End If
        If Form_UserRights.CheckBox_deletefolders.Checked = True Then
            RequestedUserAccessRights = RequestedUserAccessRights & Int(300)
        End If
        If Form_UserRights.CheckBox_recoverhistory.Checked = True Then
            RequestedUserAccessRights = RequestedUserAccessRights & Int(200)
        End If
        If Form_UserRights.CheckBox_offload.Checked = True Then
            RequestedUserAccessRights = RequestedUserAccessRights & Int(150) 'offload, unmount, lock users
        End If
        Return RequestedUserAccessRights

    End Function

    ''' <summary>
    ''' Reads a user's stored rights into PermissionString. In a single-user workspace it returns
    ''' early without reading any file. DiskPassword_DPW is assigned only when the record is
    ''' activated and has a positive user public key; otherwise the caller's value is left as it
    ''' was. The result is False only for an unmounted workspace or a failed read.
    ''' </summary>
    Public Function UserPermissionsRead(UserFileName As String, showMessages As Boolean, ByRef DiskPassword_DPW As String, ByRef PermissionString As String) As Boolean

        Dim WorkspaceType As Workspace_Type


        Dim UserPublicKey As Long
        Dim AdminUserPublicKey_UserSpecifcKey As Long
        Dim UIR_EncryptedContainerWithFileKey_DPW As String = String.Empty
        Dim TempUserIdentityRecord As New UserIdentityRecord_Structure


        If Not IsWorkspaceActive() Then
            If showMessages = True Then
                MessageBox.Show("Mount a workspace first", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                SystemLog("Set user permissions: No workspace mounted")
            End If
            Return False
        End If

        WorkspaceType = Workspace.WS_Type(Workspace_Current_Index)
        If WorkspaceType = Workspace_Type.SingleUser Then
            'return activated True=Rights present False = read only
            Return TempUserIdentityRecord.UIR_Activated
        End If

        If UserRead(UserFileName, Workspace.WS_ID(Workspace_Current_Index), TempUserIdentityRecord, False) = True Then
            'the password encoded disk password. the \temp folder still contains the shadow file:
            PermissionString = TempUserIdentityRecord.UIR_UserRights
            If TempUserIdentityRecord.UIR_Activated = True Then
                If TempUserIdentityRecord.UIR_UserPublicKey > 0 Then
                    UserPublicKey = TempUserIdentityRecord.UIR_UserPublicKey
                    AdminUserPublicKey_UserSpecifcKey = TempUserIdentityRecord.UIR_AdminPublicKey
                    'use only if file is not cached yet !!!
                    DiskPassword_DPW = ExchangePrivateFileKey_User_Step3(AdminUserPublicKey_UserSpecifcKey, TempUserIdentityRecord.UIR_EncryptedContainerWithFileKey)
                    DiskPassword_DPW = GetPassword(CaltaTor_FileType.UserData, "")
                End If
            End If
        Else
            SystemLog("Error reading user permissions", True)
            Return False
        End If

        Return True

    End Function

    Public Sub UserReport(UserName As String)

    End Sub

    Public Function UserExistsInCurrentWorkspace(UserFilename As String) As Boolean

        Dim relpathfile_local As String = Path.Combine(CaltaTorLocalTempWorkingDirectory, ".CaltaTor.User", UserFilename)
        Dim relpathfile_CaltaTor As String = Path.Combine(".CaltaTor.User", UserFilename)

        Return Not FileExistsInCaltaTor(relpathfile_CaltaTor, CaltaTor_FileType.File_MetaData) = True Or True

    End Function

#End Region

#Region "User Functions"

    ''' <summary>
    ''' Dns.GetHostAddresses("") lists the local host's addresses. The first IPv4 (InterNetwork)
    ''' address is returned. An empty string comes back when there is none or when resolution
    ''' throws.
    ''' </summary>
    Public Function GetIPv4Address() As String
        Dim ipv4Address As String = String.Empty

        Try
            For Each ipA As IPAddress In Dns.GetHostAddresses("")
                If ipA.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                    ipv4Address = ipA.ToString()
                    Return ipv4Address
                End If
            Next
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' A concatenation of MAC address, CPU ID, system serial number and Windows account name,
    ''' ending in "AA" under an attached debugger and "ZZ" otherwise. The same machine and account
    ''' therefore give different IDs when debugged.
    ''' </summary>
    Function GetUniqueID()
        Dim WindowsUsername As String
        Dim AppHost As String
        WindowsUsername = WindowsIdentity.GetCurrent().Name
        If Debugger.IsAttached Then
            AppHost = "AA"
        Else
            AppHost = "ZZ"
        End If
        Return getMacAddress() & getCPU_ID() & SystemSerialNumber() & WindowsUsername & AppHost
    End Function

    ''' <summary>
    ''' The plain text is computer ID, Windows account, user name and MAC joined by "@". It is
    ''' AES-encrypted with the MAC as key, then cut to the first 15 characters. Every character
    ''' other than ASCII letters, digits, space or hyphen becomes "0", so "ab+/c" would become
    ''' "ab00c". The Windows account is part of the input, so another account on the same machine
    ''' gets another file name.
    ''' </summary>
    Public Function GetUserFileName(UserName As String, ThisComputerID As String, macadress As String)
        Dim StringToEncrypt As String
        Dim WindowsUsername As String
        Dim EncryptionEngine As New Code_FileOperations_ZIPSplitMerge.Security
        Dim ShortString As String
        Dim SHAEngine As New SHA1CryptoServiceProvider
        Dim resultInvalidFileNameCharacters As Boolean

        WindowsUsername = WindowsIdentity.GetCurrent().Name
        StringToEncrypt = ThisComputerID & "@" & WindowsUsername & "@" & UserName & "@" & macadress
        StringToEncrypt = EncryptAES(StringToEncrypt, macadress)
        ShortString = Left(StringToEncrypt, 15)

        'check if string contains invalid characters
        'use this user name to create the filename
        If InStr(ShortString, "/") > 0 Then
            resultInvalidFileNameCharacters = True
        End If

        ShortString = System.Text.RegularExpressions.Regex.Replace(ShortString, "[^a-zA-Z0-9 -]", "0")

        Return ShortString
    End Function

    ''' <summary>
    ''' Workspace indexes start at 1. Zero or a negative current index means no workspace is
    ''' mounted.
    ''' </summary>
    Public Function IsWorkspaceActive() As Boolean
        If Workspace_Current_Index <= 0 Then
        Else
            Return True
        End If
        Return False
    End Function

#End Region

#Region "User UI Presentation"
    ''' <summary>
    ''' Loads or creates the local user's record for the mounted workspace. If the first read fails,
    ''' a non-activated plain user is created without overwriting and without replacing LocalUser.
    ''' After a fixed pause the record is read again. A read record must carry the current workspace
    ''' ID; if it does, its last login is updated and it is written back. AreFilesShown reports
    ''' whether the file views were enabled.
    ''' </summary>
    Public Function UserInitialize(workspaceindex As Integer, ByRef AreFilesShown As Boolean) As Boolean

        Dim Result As Boolean = False
        Dim UserName_IDWithContainer As String

        AreFilesShown = False

        UserEmptyUserList()

        UserName_IDWithContainer = GetUserFileName(UserLocalData.Username, UserLocalData.ThisComputerMACCPU, UserLocalData.ThisComputerMAC)
        If UserRead(UserName_IDWithContainer, Workspace.WS_ID(Workspace_Current_Index), UserIdentityRecord.LocalUser, False) = False Then

            Dim WriteLoginUser As Boolean
            WriteLoginUser = False
            ' A user created here is not activated, so the re-read below usually succeeds but
            ' leaves the interface in the waiting-for-activation state until an admin activates
            ' the account.
            UserCreate(UserLocalData.Username, CaltaTor_UserRoles.User, Workspace.WS_ID(workspaceindex), False, False, workspaceindex, WriteLoginUser, False)

            SystemLog("User create")
            ' Blocks the calling thread for three seconds before the re-read.
            System.Threading.Thread.Sleep(3000)
            If UserRead(UserName_IDWithContainer, Workspace.WS_ID(Workspace_Current_Index), UserIdentityRecord.LocalUser, False) = False Then
                Result = False
                SystemLog("User create/read failed@mount workspace", True)
                LogFileAddEntry_main("User initalization/verification failed (#1140), e.g. account not activated" & UserIdentityRecord.LocalUser.UIR_Username, 2, UserLocalData.Username, Workspace_Current_Index)
                MessageBox.Show("Account not activated, user verification failed. Contact your admin with this code #1140", "CaltaTor - User", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Else
                Result = True
                AuditTrailAddEvent("User initialized", "OK", "")
                LogFileAddEntry_main("User initialized: '" & UserIdentityRecord.LocalUser.UIR_Username & "'", 2, String.Empty, Workspace_Current_Index)

            End If
        Else
            Result = True
            AuditTrailAddEvent("User initialized", "OK", "")
            LogFileAddEntry_main("User initialized: '" & UserIdentityRecord.LocalUser.UIR_Username & "'", 2, String.Empty, Workspace_Current_Index)
        End If


        If Result = True Then
            'validate user details
            If Workspace.WS_ID(Workspace_Current_Index) <> UserIdentityRecord.LocalUser.UIR_WorkspaceID_created Then
                LogFileAddEntry_main("(#1170) User initilization failed/ workspace mismatch " & UserIdentityRecord.LocalUser.UIR_Username, 2, String.Empty, Workspace_Current_Index)
                AuditTrailAddEvent("Initialize User", "FAILED", "")
                SystemLog("User initialize: Username failed: " & UserIdentityRecord.LocalUser.UIR_Username.ToString)
                SystemLog("User initialize: Workspace ID mismatch: " & Workspace.WS_ID(Workspace_Current_Index) & "::" & UserIdentityRecord.LocalUser.UIR_WorkspaceID_created)
                SystemLog("User initialize: MAC " & getMacAddress())
                SystemLog("User initialize: IPv4 " & GetIPv4Address())
                Result = False
            Else
                ' In a single-user workspace the user is always treated as an activated admin, and
                ' this is stored by the write below.
                If Workspace.WS_Type(Workspace_Current_Index) = Workspace_Type.SingleUser Then
                    UserIdentityRecord.LocalUser.UIR_Activated = True
                    UserIdentityRecord.LocalUser.UIR_Role = 10
                End If
                UserIdentityRecord.LocalUser.UIR_LastLogin = Now()
                UserWrite(UserIdentityRecord.LocalUser.UIR_Username, UserName_IDWithContainer, UserIdentityRecord.LocalUser, UserIdentityRecord.LocalUser.UIR_WorkspaceID_created, True, workspaceindex, False)

                AuditTrailAddEvent("Initialize User", "OK", UserIdentityRecord.LocalUser.UIR_Username.ToString)
                SystemLog("User initialize: Username: " & UserIdentityRecord.LocalUser.UIR_Username.ToString)
            End If
        Else
            AuditTrailAddEvent("Initialize User", "FAILED", "")
            SystemLog("User initialize failed")
        End If

        If Result = True Then
            AreFilesShown = UserInitializeInterfacePermissionBased(UserIdentityRecord.LocalUser)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Keeps the panel's visibility and the stored flag in step; the flag is what
    ''' UserActivated_PictureGetStatus reports.
    ''' </summary>
    Public Sub UserActivated_ShowPicture(show As Boolean)
        Form_CaltaTor.Panel_UserActivated.Visible = show
        UserLocalData.ShowWaitingForActivationPicture = show
    End Sub

    Public Function UserActivated_PictureGetStatus() As Boolean
        If UserLocalData.ShowWaitingForActivationPicture = True Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Clears the user list and every child node of the tree. The file views are left enabled and
    ''' visible while every file and admin action is disabled. The global cache is also flagged for
    ''' a forced update.
    ''' </summary>
    Public Sub UserInitializeInterfaceNoWorkspace()

        Form_CaltaTor.UserListView.Items.Clear()
        For Each TreeNode1 As TreeNode In Form_CaltaTor.Tv1.Nodes
            TreeNode1.Nodes.Clear()
        Next

        'update global Cache
        CacheConsolidatedFileList.GlobalForceCacheUpdate = True
        GetSetCaltaTorDriveStatistics(False, True)

        Form_CaltaTor.TabControl_Files.Enabled = True
        Form_CaltaTor.Tv1.Enabled = True
        Form_CaltaTor.LstFiles.Visible = True
        Form_CaltaTor.TabControl_Files.Visible = True

        UserActivated_ShowPicture(False)
        Form_CaltaTor.Audit_Export_Button.Enabled = False
        Form_CaltaTor.Backup_Button.Enabled = False
        Form_CaltaTor.AddFolder.Enabled = False
        Form_CaltaTor.Directory_Delete_ToolStripMenuItem.Enabled = False
        Form_CaltaTor.CheckInToolStripMenuItem.Enabled = False
        Form_CaltaTor.CheckOutToolStripMenuItem.Enabled = False
        Form_CaltaTor.DesktopToolStripMenuItem.Enabled = False
        Form_CaltaTor.DuplicateMenuItem.Enabled = False
        Form_CaltaTor.CopyToolStripMenuItem.Enabled = False
        Form_CaltaTor.PasteToolStripMenuItem.Enabled = False
        Form_CaltaTor.RenameToolStripMenuItem.Enabled = False
        Form_CaltaTor.DeleteToolStripMenuItem.Enabled = False
        Form_CaltaTor.FileHistory_ToolStripMenuItem.Enabled = False

    End Sub

    ''' <summary>
    ''' Gates the UI from one record. An inactive user gets the file views hidden and the waiting
    ''' picture shown. An active user gets them shown, and files and folders are reloaded when the
    ''' waiting picture was up before, since they were hidden. Each action control is then enabled
    ''' from its rights code. Returns True when the file views are shown.
    ''' </summary>
    Public Function UserInitializeInterfacePermissionBased(user As UserIdentityRecord_Structure) As Boolean

        Dim OutputToFilesBoolean As Boolean = False
        If user.UIR_Activated = False Then
            Form_CaltaTor.TabControl_Files.Enabled = False
            Form_CaltaTor.Tv1.Enabled = False
            Form_CaltaTor.LstFiles.Visible = False
            Form_CaltaTor.TabControl_Files.Visible = False
            UserActivated_ShowPicture(True)
            Form_CaltaTor.DeleteUser_Button.Visible = False
            OutputToFilesBoolean = False
        Else
            If UserActivated_PictureGetStatus() = True Then
                Dim DriveFolder = GetActiveRelativePath()
                GetFiles(DriveFolder, True)
                GetFolders(Form_CaltaTor.Tv1.Nodes(0))
            End If
            UserActivated_ShowPicture(False)
            Form_CaltaTor.TabControl_Files.Enabled = True
            Form_CaltaTor.Tv1.Enabled = True
            Form_CaltaTor.LstFiles.Visible = True
            Form_CaltaTor.TabControl_Files.Visible = True
            OutputToFilesBoolean = True
        End If

        ' A role-10 record passes every check below at its first line, so all gated controls are
        ' enabled for it, even while it is not activated.
        If user.UIR_Role = 10 Then
            user.UIR_UserRights = UsergetAdminRights()
            Form_CaltaTor.Audit_Export_Button.Enabled = True
            If user.UIR_Activated = True Then
                Form_CaltaTor.DeleteUser_Button.Visible = True
            End If
        Else
            Form_CaltaTor.Audit_Export_Button.Enabled = False
        End If
        ' Codes used here: 400 backup, 310 add folder, 300 delete folder, 110 check-in, 100 the
        ' check-out/copy/paste/rename group, 120 delete, 200 file history.
        If UserPermissions_helper_confirmpermission(user, "400", False, True) = True Then
            Form_CaltaTor.Backup_Button.Enabled = True
        Else
            Form_CaltaTor.Backup_Button.Enabled = False
        End If

        If UserPermissions_helper_confirmpermission(user, "310", False, True) = True Then
            Form_CaltaTor.AddFolder.Enabled = True
        Else
            Form_CaltaTor.AddFolder.Enabled = False
        End If

        If UserPermissions_helper_confirmpermission(user, "300", False, True) = True Then
            Form_CaltaTor.Directory_Delete_ToolStripMenuItem.Enabled = True
        Else
            Form_CaltaTor.Directory_Delete_ToolStripMenuItem.Enabled = False
        End If

        If UserPermissions_helper_confirmpermission(user, "110", False, True) = True Then
            Form_CaltaTor.CheckInToolStripMenuItem.Enabled = True
        Else
            Form_CaltaTor.CheckInToolStripMenuItem.Enabled = False
        End If

        If UserPermissions_helper_confirmpermission(user, "140", False, True) = True Then
        End If

        If UserPermissions_helper_confirmpermission(user, "100", False, True) = True Then
            Form_CaltaTor.CheckOutToolStripMenuItem.Enabled = True
            Form_CaltaTor.DesktopToolStripMenuItem.Enabled = True
            Form_CaltaTor.DuplicateMenuItem.Enabled = True
            Form_CaltaTor.CopyToolStripMenuItem.Enabled = True
            Form_CaltaTor.PasteToolStripMenuItem.Enabled = True
            Form_CaltaTor.RenameToolStripMenuItem.Enabled = True
        Else
            Form_CaltaTor.CheckOutToolStripMenuItem.Enabled = False
            Form_CaltaTor.DesktopToolStripMenuItem.Enabled = False
            Form_CaltaTor.DuplicateMenuItem.Enabled = False
            Form_CaltaTor.CopyToolStripMenuItem.Enabled = False
            Form_CaltaTor.PasteToolStripMenuItem.Enabled = False
            Form_CaltaTor.RenameToolStripMenuItem.Enabled = False
        End If

        If UserPermissions_helper_confirmpermission(user, "120", False, True) = True Then
            Form_CaltaTor.DeleteToolStripMenuItem.Enabled = True
        Else
            Form_CaltaTor.DeleteToolStripMenuItem.Enabled = False
        End If

        If UserPermissions_helper_confirmpermission(user, "200", False, True) = True Then
            Form_CaltaTor.FileHistory_ToolStripMenuItem.Enabled = True
        Else
            Form_CaltaTor.FileHistory_ToolStripMenuItem.Enabled = False
        End If

        Return OutputToFilesBoolean

    End Function

#End Region
    'returns disk password in clear for internal use (return value)
    'reads userfile and decrypts the user disk password, the given password is used if the file is not a userfile or masterrecord
    Public Function GetPassword(FileType As CaltaTor_FileType, Optional filename As String = "") As String

        ' In the multi-user Case Else path the disk password is not stored locally. It is decoded
        ' from the local record's encrypted container, using its admin key, after a throttled
        ' refresh of that record. A failed decode leads to the reset prompt and a forced re-read.
        Dim TmpUserName_IDWithContainer As New UserIdentityRecord_Structure
        Dim DiskPassword_DPW As String
        Dim NotEnoughTimeHasPassed As Boolean
        Dim UserIdentityRecord_filename As String
        Dim UserDataObtainedSuccessfully As Boolean
        Dim PsuedoPassword As String
        Dim Userfile_ToBeUsed As String


        ' Workspace and UserData files use a fixed prefix plus the file's name. A master record
        ' uses the workspace disk password. Every other type resolves the local user's disk
        ' password: Nothing while not activated, the plain workspace value in a single-user
        ' workspace, and the decoded container in a multi-user one.
        Select Case FileType
            Case CaltaTor_FileType.Workspace
                Userfile_ToBeUsed = "<FILE_PASSWORD_PLACEHOLDER>" & Path.GetFileName(filename)
                PsuedoPassword = Userfile_ToBeUsed        'can not be encrypted in workspace file, used to hash user file name in user files below.
            Case CaltaTor_FileType.UserData
                Userfile_ToBeUsed = "<FILE_PASSWORD_PLACEHOLDER>" & Path.GetFileName(filename)
                PsuedoPassword = Userfile_ToBeUsed        'can not be encrypted in workspace file, used to hash user file name in user files below.
            Case CaltaTor_FileType.Masterrecord
                PsuedoPassword = Workspace.WS_DPW(Workspace_Current_Index)
            Case Else
                'user file - read below
                If UserIdentityRecord.LocalUser.UIR_Activated = False Then
                    PsuedoPassword = Nothing
                Else
                    'User files in single user workspace - plain text DPW. This is ok. singleuser only has one file and is not shared
                    'in multiuser mode, the dpw is encrypted individually and stored in userfile
                    If Workspace.WS_Type(Workspace_Current_Index) = Workspace_Type.SingleUser Then
                        PsuedoPassword = Workspace.WS_DPW(Workspace_Current_Index)
                    Else
                        'in multiuser workspace mode, check password validation
                        'Get Current User Record

                        UserDataObtainedSuccessfully = UpdateUserRecord(False)
                        If UserDataObtainedSuccessfully = True Then
                            DiskPassword_DPW = ExchangePrivateFileKey_User_Step3(UserIdentityRecord.LocalUser.UIR_AdminPublicKey, UserIdentityRecord.LocalUser.UIR_EncryptedContainerWithFileKey)
                            PsuedoPassword = DiskPassword_DPW
                        Else
                            PsuedoPassword = Nothing
                        End If

                        'check if the password has changed since the last working login
                        If PsuedoPassword = Nothing Then
                            If NotEnoughTimeHasPassed = False Then
                                LogFileAddEntry_main("(#9010) User file could not be read: '" & UserIdentityRecord.LocalUser.UIR_Username & "'; potential tempering with user.config", 2, String.Empty, Workspace_Current_Index)
                                If MessageBox.Show("Your User Account could not be verified. If the Problem persists, reset the User Account for this Workspace. The Workspace Admin will have to re-activate your account." & vbCrLf & vbCrLf & "Reset User Account now?", "CaltaTor - User Failure", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                    TmpUserName_IDWithContainer = UserReInitiate(UserIdentityRecord.LocalUser, Workspace_Current_Index)
                                    If Not IsNothing(TmpUserName_IDWithContainer) Then
                                        UserIdentityRecord.LocalUser = TmpUserName_IDWithContainer
                                    End If
                                End If
                                'force an interactive user update
                                UserLocalData.UserRecordLastRead = "01.01.1899"
                                If Not UserCheckForValidPrivateKey() Then
                                End If
                            Else
                                'the password has changed: the user has to re-establish the connection
                                LogFileAddEntry_main("(#9000) Public key or password changed - user de-activated: '" & UserIdentityRecord.LocalUser.UIR_Username & "'", 2, String.Empty, Workspace_Current_Index)
                                MessageBox.Show("Your public key or password was changed. Contact your Admin to re-activate your account.", "CaltaTor - Key Failure", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                UserIdentityRecord.LocalUser.UIR_Activated = False
                                UserIdentityRecord_filename = GetUserFileName(UserLocalData.Username, UserLocalData.ThisComputerMACCPU, UserLocalData.ThisComputerMAC)
                                TmpUserName_IDWithContainer = UserReInitiate(UserIdentityRecord.LocalUser, Workspace_Current_Index)
                                If Not IsNothing(TmpUserName_IDWithContainer) Then
                                    UserIdentityRecord.LocalUser = TmpUserName_IDWithContainer
                                End If
                            End If
                        End If

                        ' The UI is re-gated after the multi-user path so that any deactivation or
                        ' re-initiation above shows at once.
                        UserInitializeInterfacePermissionBased(UserIdentityRecord.LocalUser)

                    End If
                End If
        End Select

        Return PsuedoPassword

    End Function

    ''' <summary>
    ''' Re-reads the local user's record only when the interval has passed or forceUpdate is set,
    ''' and otherwise returns True at once. The interval is 1 minute for filesystem types 10 and 30
    ''' and 5 minutes for all others. On a failed read, LocalUser is marked not activated, the
    ''' timestamp is cleared and False is returned.
    ''' </summary>
    Function UpdateUserRecord(forceUpdate As Boolean) As Boolean

        'check if the last read of the user record is older than the check interval. In this case, the userrecord is re-read

        Dim UserRecordredSuccessfully As Boolean
        Dim TempLoggedInUser_IDWithContainer As String
        Dim TmpUserName_IDWithContainer As New UserIdentityRecord_Structure
        Dim minutesTillCheck As Integer
        Dim diffMinutes As Integer

        If Workspace.Workspace_ActiveFilesystemType = 10 Or Workspace.Workspace_ActiveFilesystemType = 30 Then
            minutesTillCheck = 1
        Else
            minutesTillCheck = 5
        End If
        ' DateDiff(Now, last read) is negative for a past timestamp, and Abs turns it into elapsed
        ' minutes. Example: last read 3 minutes ago on a 5-minute type gives 3, which is below 5,
        ' so no read happens and True is returned.
        diffMinutes = Math.Abs(DateDiff(DateInterval.Minute, Now(), UserLocalData.UserRecordLastRead))
        UpdateUserRecord = True
        If (diffMinutes >= minutesTillCheck) Or forceUpdate = True Then
            TempLoggedInUser_IDWithContainer = GetUserFileName(UserLocalData.Username, UserLocalData.ThisComputerMACCPU, UserLocalData.ThisComputerMAC)
            UserRecordredSuccessfully = UserRead(TempLoggedInUser_IDWithContainer, Workspace.WS_ID(Workspace_Current_Index), TmpUserName_IDWithContainer, False)
            If UserRecordredSuccessfully = True Then
                UserIdentityRecord.LocalUser = TmpUserName_IDWithContainer
                UserLocalData.UserRecordLastRead = Now()
            Else
                SystemLog("Error Reading User " & UserLocalData.Username & " " & UserLocalData.ThisComputerMAC, True)
                LogFileAddEntry_main("error reading user - permissions reset (#9020)" & UserIdentityRecord.LocalUser.UIR_Username, 1, UserLocalData.Username, Workspace_Current_Index)
                ' Deactivating LocalUser here makes every later permission check and GetPassword
                ' call fail until a read succeeds. Clearing the timestamp makes the next call
                ' re-read.
                UserIdentityRecord.LocalUser.UIR_Activated = False
                UserLocalData.UserRecordLastRead = Nothing
                UpdateUserRecord = False
            End If
        End If
    End Function


End Module

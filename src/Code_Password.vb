''' <summary>
''' Checks and stores the two kinds of password the program uses. The login password is hashed with
''' SHA-512 as username followed by password and kept in settings under CPW_Hash.
''' Password_HandleProcess_CPW compares each attempt against that hash, sets CPW_AllowAccess_Status,
''' and then Password_SetGUI enables the main tabs from that status. A workspace password is built
''' by appending MD5 digests of key-file paths and contents to the typed text, and
''' Password_HandleProcess_DPW and Password_Verification keep its hash and the raw string in
''' per-workspace arrays indexed by Workspace.Workspace_Current_Index. Setup input arrives through
''' Global_TemporaryWorkspaceVariables, and Workspace.Workspace_DPW_Action, set before these calls,
''' decides whether a workspace password is set, verified or only read.
''' </summary>
Module Code_Password

    Public Function VerifyCreateWorkspaceInput() As Boolean

        ' LastResult goes False at the first failed input check, and every later check is skipped
        ' while it is False, so only the first failing input shows a message. The letter flags
        ' record which check failed and feed SetupOK below.
        Dim LastResult As Boolean
        Dim hash As String
        Dim a As Boolean = True
        Dim b As Boolean = True
        Dim c As Boolean = True
        Dim d As Boolean = True
        Dim e As Boolean = True
        Dim f As Boolean = True
        Dim StorageFolder_OK As Boolean = False
        LastResult = True
        Dim SetupOK As Boolean = False

        'TitleCheck
        If Global_TemporaryWorkspaceVariables.NameOfWorkspace = String.Empty Then
            MsgBox("Please enter a workspace name.")
            LastResult = False
            a = False
        End If
        'PasswordCheck
        If LastResult = True Then
            If Global_TemporaryWorkspaceVariables.Password1 = String.Empty Then
                MsgBox("Please enter a password.")
                LastResult = False
                c = False
            End If
        End If
        'Confirm Passwordcheck
        If LastResult = True Then
            ' A confirmation is demanded only when a password is being set or verified; in
            ' DPWJustInput mode Password2 is not looked at here.
            If (Workspace.Workspace_DPW_Action = PasswordAction.DPWVerify) Or (Workspace.Workspace_DPW_Action = PasswordAction.DPWSet) Then
                If Global_TemporaryWorkspaceVariables.Password2 = String.Empty Then
                    MsgBox("Please confirm your password.")
                    LastResult = False
                    d = False
                Else
                    If (Global_TemporaryWorkspaceVariables.Password2 <> Global_TemporaryWorkspaceVariables.Password1) Then
                        MsgBox("Both Passwords must match.")
                        LastResult = False
                        d = False
                    End If
                End If
            End If
        End If

        'just input at open document
        If (Workspace.Workspace_DPW_Action = PasswordAction.DPWJustInput) Or (Global_TemporaryWorkspaceVariables.ButtonPressed = WorkspaceSetupActions.TakeMeToExpertSetup) Then
            If (a And b And c And d) Then
                ' The expert set-up sets the workspace password here too, as the simple set-up does below.
                If Global_TemporaryWorkspaceVariables.ButtonPressed = WorkspaceSetupActions.TakeMeToExpertSetup Then Return Password_HandleProcess_DPW(Password_Generate_fromTextAndKeyfiles(Global_TemporaryWorkspaceVariables.Password1, Global_TemporaryWorkspaceVariables.ListOfKeyFiles), True, Global_TemporaryWorkspaceVariables.ListOfKeyFiles, Global_TemporaryWorkspaceVariables.Password2)
                ' In DPWJustInput mode success means only that the name and password fields were
                ' filled in; no hash is compared here.
                Return True
            Else
                Return False
            End If
        Else
            'StorageFolderCheck
            If LastResult = True Then
                ' Each storage type needs its own field: a license string for
                ' WorkspaceSetupStorageType.CaltaTorStorage and a folder path for myOwnStorage.
                ' Only the selected type's field is checked.
                If Global_TemporaryWorkspaceVariables.Storagetype = WorkspaceSetupStorageType.CaltaTorStorage Then
                    If Global_TemporaryWorkspaceVariables.CaltaTorStorageLicense = String.Empty Then
                        MsgBox("Please enter a valid CaltaTor storage license.")
                        LastResult = False
                        e = False
                    End If
                End If
            End If
            'StorageFolderCheck
            If LastResult = True Then
                If Global_TemporaryWorkspaceVariables.Storagetype = WorkspaceSetupStorageType.myOwnStorage Then
                    If Global_TemporaryWorkspaceVariables.StorageFolderSimpleSetup = String.Empty Then
                        MsgBox("Please enter the path of your storage.")
                        LastResult = False
                        f = False
                    End If
                End If
            End If
        End If


        ' Because e and f belong to different storage types, at most one of them can be False, so
        ' SetupOK turns on the name and password flags. A failed storage check stops success
        ' through LastResult instead, which keeps StorageFolder_OK False below.
        SetupOK = (a And b And c And d) And (e Or f)


        If SetupOK = True Then
            ' The key material is the typed password followed by the key-file digests. An empty
            ' result means a key file could not be read or hashed, and the setup then fails
            ' without the workspace password being handled.
            hash = Password_Generate_fromTextAndKeyfiles(Global_TemporaryWorkspaceVariables.Password1, Global_TemporaryWorkspaceVariables.ListOfKeyFiles)
            If hash <> String.Empty Then
                ' With showMessages True this stores the workspace hash in DPWSet mode or compares
                ' against it in DPWVerify mode; a False result forces the final return to False.
                If Password_HandleProcess_DPW(hash, True, Global_TemporaryWorkspaceVariables.ListOfKeyFiles, Global_TemporaryWorkspaceVariables.Password2) = True Then

                Else
                    LastResult = False
                    StorageFolder_OK = False
                End If
            Else
                LastResult = False
            End If
        End If


        '--------- Storage Folder
        If LastResult = True Then
            If Global_TemporaryWorkspaceVariables.Storagetype = WorkspaceSetupStorageType.myOwnStorage Then
                'MYOWNFOLDER
                If System.IO.Directory.Exists(Global_TemporaryWorkspaceVariables.StorageFolderSimpleSetup) = False Then
                    MsgBox("Please enter a valid path.")
                Else
                    StorageFolder_OK = True
                End If
            Else
                'CaltaTorStorage
                Dim License As String = Global_TemporaryWorkspaceVariables.CaltaTorStorageLicense
                Dim Password As String = ""
                Dim DateUp_Cloud As Date = Nothing
                Dim DateDown_Cloud As Date = Nothing
                Dim EMail As String = ""

                ' Only the Boolean result decides whether the license is usable; the four
                ' variables passed after the license are not read afterwards.
                If LicenseHandling.License_Decode(License, Password, DateUp_Cloud, DateDown_Cloud, EMail) = False Then
                    MsgBox("Please enter a valid CaltaTor storage license.")
                Else
                    StorageFolder_OK = True
                End If
            End If
        End If

        ' StorageFolder_OK starts False and is set True only by a passing storage check, so every
        ' earlier failure returns False.
        Return StorageFolder_OK


    End Function

    ''' <summary>
    ''' Probes each of the three configured directories for write access and counts the ones that
    ''' pass; two of three count as ready. With directories 1 and 3 writable and 2 offline,
    ''' NumberOfDrives ends at 2 and the result is True.
    ''' </summary>
    Public Function Password_DrivesReady(ByRef NumberOfDrives As Integer) As Boolean

        ' The ByRef count is reset first so a value left over from the caller never enters the
        ' tally.
        NumberOfDrives = 0

        If DrivesReady_helper(GlobalVariables.CaltaTorDirectory1, Workspace.Workspace_Current_Index) = True Then
            NumberOfDrives = NumberOfDrives + 1
        End If

        If DrivesReady_helper(GlobalVariables.CaltaTorDirectory2, Workspace.Workspace_Current_Index) = True Then
            NumberOfDrives = NumberOfDrives + 1
        End If

        If DrivesReady_helper(GlobalVariables.CaltaTorDirectory3, Workspace.Workspace_Current_Index) = True Then
            NumberOfDrives = NumberOfDrives + 1
        End If

        If NumberOfDrives >= 2 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Tests a directory by creating a uniquely named file holding the text ABC through FAC and
    ''' deleting it again. Any exception, for example from a missing drive, yields False instead of
    ''' propagating.
    ''' </summary>
    Public Function DrivesReady_helper(ByVal path As String, ByVal workspaceindex As Integer) As Boolean

        Dim fillstring As String = Nothing
        Dim Counter As Integer
        Dim FilePath As String
        Dim FileName As String
        Dim rnd As String

        'Check if drive exists by trying to write ABC to a file
        Try

            Counter = 0
            ' Draws random ten-character names until one does not exist yet, giving up after ten
            ' attempts and then using the last name drawn.
            Do
                Counter = Counter + 1
                rnd = GenerateRandomString(10, False)
                FileName = rnd
                FilePath = System.IO.Path.Combine(path, FileName)
            Loop Until Not FAC.FileAccessController_FileExists(FilePath, False, workspaceindex) Or (Counter = 10)

            If FAC.FileAccessController_TextFileWrite(FilePath, "ABC", workspaceindex, fillstring) = False Then
                Return False
            Else
                ' The probe file is removed at once so repeated checks leave nothing behind; the
                ' result of the delete is not checked.
                FAC.FileAccessController_FileDelete(FilePath, workspaceindex)
                Return True
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts the configured directories that already hold at least one file whose name starts with
    ''' the private file name and extension, and reports True when two or three of them do.
    ''' NumberOfDrives receives the count.
    ''' </summary>
    Public Function Password_ExistsOnDrive(ByRef NumberOfDrives As Integer) As Boolean

        Dim numberoffiles As Integer

        NumberOfDrives = 0

        numberoffiles = 0
        ' The helper returns -1 for an unset directory, which fails the > 0 test just as an empty
        ' directory does.
        numberoffiles = Password_ExistsOnDrive_Helper(GlobalVariables.CaltaTorDirectory1)
        If numberoffiles > 0 Then
            NumberOfDrives = NumberOfDrives + 1
        End If

        numberoffiles = Password_ExistsOnDrive_Helper(GlobalVariables.CaltaTorDirectory2)
        If numberoffiles > 0 Then
            NumberOfDrives = NumberOfDrives + 1
        End If

        numberoffiles = Password_ExistsOnDrive_Helper(GlobalVariables.CaltaTorDirectory3)
        If numberoffiles > 0 Then
            NumberOfDrives = NumberOfDrives + 1
        End If

        If NumberOfDrives >= 2 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns how many files in the top level of Dir_name match the private name and extension
    ''' followed by a wildcard, so names with a suffix also count; -1 marks an unset directory.
    ''' </summary>
    Public Function Password_ExistsOnDrive_Helper(ByVal Dir_name As String) As Int64

        If Dir_name = String.Empty Then
            Return -1
        Else
            ' The search uses TopDirectoryOnly, so copies in subfolders of the directory are not
            ' counted.
            Dim NumberOfFiles As Int64 = FAC.FileAccessController_DirectoryGetFiles_Count(Dir_name, GlobalVariables.FileName_Private + GlobalVariables.FileExtension_Private + "*", System.IO.SearchOption.TopDirectoryOnly, Workspace.Workspace_Current_Index)
            Return NumberOfFiles
        End If

    End Function

    Public Function Password_IsCorrect(ByVal HashLocal As String) As Boolean

        Dim HashOnDrive As String
        Dim ConfigFilePath As String

        Dim DoReturn As Boolean = False

        ' Only the first configured directory is consulted; the stored hash lives there in the
        ' file with the private name and extension.
        ConfigFilePath = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory1, GlobalVariables.FileName_Private + GlobalVariables.FileExtension_Private)
        ' The path returned by CheckOutDocumentLowLevel is the one that gets read, while
        ' CheckOutFlagFile_Remove is later called with the original path, not the returned one.
        ConfigFilePath = CheckOutDocumentLowLevel(ConfigFilePath, True, False, CaltaTor_FileType.File_ContentData, False)


        If FAC.FileAccessController_FileExists(ConfigFilePath, False, Workspace.Workspace_Current_Index) = True Then

            HashOnDrive = FAC.FileAccessController_TextFileReader(ConfigFilePath, Workspace.Workspace_Current_Index)
            Code_Base.CheckOutFlagFile_Remove(System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory1, GlobalVariables.FileName_Private + GlobalVariables.FileExtension_Private), False)

            ' This is an exact string match of the file's text against the hash passed in; a
            ' missing file leaves DoReturn False.
            If HashOnDrive = HashLocal Then
                DoReturn = True
            End If

        End If

        Return DoReturn

    End Function

    ''' <summary>
    ''' CPW_Hash is the key every login compares against, and a stored value of 128 characters is
    ''' what marks a login password as already set up.
    ''' </summary>
    Public Sub Password_SetCPW(ByVal hash As String)

        'hash
        CustomMySettings.Store("CPW_Hash", hash)

    End Sub

    ''' <summary>
    ''' Writes HashLocal to a local temp file, renames it to the private file name, hands it to
    ''' AddFileToCaltaTor for the first directory and deletes the local copy. It then reads the
    ''' value back through Password_IsCorrect, and only that read-back decides the result.
    ''' </summary>
    Public Function Password_SetDPW(ByVal HashLocal As String, ByRef ndrives As Integer) As Boolean

        Dim fillstring As String = Nothing

        ndrives = 0

        ' Without a local temp working directory nothing is written and False is returned. ndrives
        ' is only reset to zero in this function and never counted.
        If GlobalVariables.CaltaTorLocalTempWorkingDirectory = "" Then
            Return False
        End If

        Dim filename As String
        Dim filepath_temp As String
        Dim filepath_encrypted As String

        ' Unlike the probe helper, this loop has no attempt limit; it keeps drawing names until
        ' one is free in the temp directory.
        Do
            filename = GenerateRandomString(10, False)
            filepath_temp = System.IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, filename)
        Loop While FAC.FileAccessController_FileExists(filepath_temp, False, Workspace.Workspace_Current_Index)

        FAC.FileAccessController_DirectoryCreate(GlobalVariables.CaltaTorLocalTempWorkingDirectory, Workspace.Workspace_Current_Index)

        FAC.FileAccessController_TextFileWrite(filepath_temp, HashLocal, Workspace.Workspace_Current_Index, fillstring)

        filepath_encrypted = System.IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, GlobalVariables.FileName_Private + GlobalVariables.FileExtension_Private)

        ' A leftover file with the private name is removed first so the rename below does not
        ' collide with it.
        If FAC.FileAccessController_FileExists(filepath_encrypted, True, Workspace.Workspace_Current_Index) Then
            FAC.FileAccessController_FileDelete(filepath_encrypted, Workspace.Workspace_Current_Index)
        End If

        ' The rename gives the file its fixed private name only after the full hash has been
        ' written to the temp file.
        FAC.FileAccessController_FileRename(filepath_temp, filepath_encrypted, Workspace.Workspace_Current_Index)

        FAC.FileAccessController_FileSetAttributes_Hidden(filepath_encrypted)

        'in procedure of writing
        AddFileToCaltaTor(GlobalVariables.CaltaTorDirectory1, "", filepath_encrypted, True, False, False, Workspace.Workspace_Current_Index)

        ' The local copy is deleted after it has been added, so the hash does not remain in the
        ' temp directory; the stored copy is then checked by reading it back.
        FAC.FileAccessController_FileDelete(filepath_encrypted, Workspace.Workspace_Current_Index)

        'success? if yes hash is dpw
        If Password_IsCorrect(HashLocal) = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Hashes the UTF-32 bytes of Input with SHA-512 and returns uppercase hex without separators.
    ''' The 64 hash bytes give exactly 128 characters, which is the length the login code checks for
    ''' in CPW_Hash.
    ''' </summary>
    Public Function Password_CalculateHash(ByVal Input As String) As String

        Dim SHA512 As New System.Security.Cryptography.SHA512Managed
        Dim UTF32String As New System.Text.UTF32Encoding

        ' In Visual Basic an empty string also compares equal to Nothing, so both Nothing and an
        ' empty string return Nothing instead of a hash.
        If Input = Nothing Then
            Return Nothing
        End If

        Dim InputBytes As Byte() = UTF32String.GetBytes(Input)
        Dim OutputBytes As Byte() = SHA512.ComputeHash(InputBytes)
        Return BitConverter.ToString(OutputBytes).Replace("-", String.Empty)

    End Function

    ''' <summary>
    ''' Produces the same 128-character SHA-512-over-UTF-32 hex digest as Password_CalculateHash,
    ''' for use as a file name; identical input always gives the identical name.
    ''' </summary>
    Public Function Filename_GenerateHash(ByVal Input As String) As String

        Dim SHA512 As New System.Security.Cryptography.SHA512Managed
        Dim UTF32String As New System.Text.UTF32Encoding

        If Input = Nothing Then
            Return Nothing
        End If

        Dim InputBytes As Byte() = UTF32String.GetBytes(Input)
        Dim OutputBytes As Byte() = SHA512.ComputeHash(InputBytes)
        Return BitConverter.ToString(OutputBytes).Replace("-", String.Empty)

    End Function

    ''' <summary>
    ''' Enables the main tab control only for full-client access and blanks every credential text
    ''' box on both password forms, so typed passwords do not stay on screen after an attempt.
    ''' </summary>
    Public Sub Password_SetGUI()

        ' a starts False, so setup-only access, no access and any unknown status value all leave
        ' the tabs disabled.
        Dim a As Boolean

        If GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_FullClient Then
            a = True
        End If
        If GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Setup Then
            a = False
        End If
        If GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing Then
            a = False
        End If

        Form_CaltaTor.SuperTabControl1.Enabled = a
        Form_Password_CPW.TextBox_Password.Text = String.Empty
        Form_Password_CPW.TextBox_ConfirmPassword.Text = String.Empty
        Form_Password_CPW.TextBox_Username.Text = String.Empty
        Form_Password_CPW_change.TextBox_Username_current.Text = String.Empty
        Form_Password_CPW_change.TextBox_Password_current.Text = String.Empty
        Form_Password_CPW_change.TextBox_Password_new1.Text = String.Empty
        Form_Password_CPW_change.TextBox_Password_new2.Text = String.Empty

        Form_CaltaTor.ResumeLayout()
        Form_CaltaTor.Refresh()

    End Sub

    ''' <summary>
    ''' Login and change flow for the login password that also consults the drives: Action 1 or 2
    ''' logs in, and any other value changes the password. The hash is always taken over username
    ''' followed by password, and the outcome goes to CPW_AllowAccess_Status, which Password_SetGUI
    ''' reads at the end.
    ''' </summary>
    Public Function Password_HandleProcess_notinuse(ByVal Action As Integer) As Boolean

        'Action 1=Create, 2=Verify, 3=Change, 

        'Get Username / Password
        'Check if DPW Sequence empty
        'Check if Password Keyfiles incomplete
        'Check if Username and Password are not empty

        Dim FoundCorrectPassword_Local As Boolean = False
        Dim hashString As String
        Dim hashString2 As String
        Dim drivesReady As Boolean
        Dim CorrectPassword_Drive As Boolean
        Dim CorrectPassword_Local As Boolean
        Dim PasswordLengthOK As Boolean
        Dim PasswordOK_faked As Boolean
        Dim PWMatch As Boolean
        Dim PasswordOK_local As Boolean
        Dim passwordExistsOnDrive As Boolean
        Dim ndrives As Integer

        Dim CPWstring_C1 As String
        Dim CPWstring_C2 As String
        Dim CPWstring_N1 As String
        Dim CPWstring_N2 As String


        'Verify 
        'Create

        If Action = 1 Or Action = 2 Then

            ' Access is revoked before anything else, so a path that sets no status leaves the
            ' user with no access.
            GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing

            'Get username / passwords
            CPWstring_C1 = Form_Password_CPW.TextBox_Username.Text
            CPWstring_C2 = Form_Password_CPW.TextBox_Password.Text
            ' Trim makes a username or password of only spaces count as empty.
            If Trim(CPWstring_C1) = String.Empty Or Trim(CPWstring_C2) = String.Empty Then
                MsgBox("Username and Password must not be empty.")
                Code_Base.AuditTrailAddEvent("Username / Password empty #25", "Login FAILED", "")
                GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing
            Else

                'calculate hash
                hashString = Password_CalculateHash(CPWstring_C1 + CPWstring_C2)

                '- Check if drive(s) ready
                drivesReady = Password_DrivesReady(ndrives)
                '- Check if password exists on drive(s)
                passwordExistsOnDrive = Password_ExistsOnDrive(ndrives)

                '- Check if correct password
                If Password_IsCorrect(hashString) = True Then
                    CorrectPassword_Drive = True
                Else
                    CorrectPassword_Drive = False
                End If

                '- Check if Local Password length OK
                If CustomMySettings.Retrieve("CPW_Hash").Length = 128 Then
                    PasswordLengthOK = True
                Else
                    PasswordLengthOK = False
                End If

                '- Check if Local Password equals new Password
                If hashString = CustomMySettings.Retrieve("CPW_Hash") Then
                    CorrectPassword_Local = True
                Else
                    CorrectPassword_Local = False
                End If


                ' No 128-character local hash means no login password exists yet. The typed one is
                ' stored as the new hash, and the drive state then only decides between setup and
                ' full access and whether the hash is also written to the drives.
                If PasswordLengthOK = False Then
                    'Local Password length is not OK
                    'Setup new password

                    'Drives ready?
                    If drivesReady = False Then
                        'Drives NOT ready
                        Password_SetCPW(hashString)
                        GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Setup
                        FoundCorrectPassword_Local = True

                    Else

                        'Password exists on drive?
                        If passwordExistsOnDrive = True Then

                            'Paswword exists on drive
                            'Is password on drive correct?
                            If CorrectPassword_Drive = True Then
                                'Yes:
                                Password_SetCPW(hashString)
                                GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_FullClient
                                FoundCorrectPassword_Local = True

                            Else
                                'No:
                                Password_SetCPW(hashString)
                                GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Setup
                                FoundCorrectPassword_Local = True
                                MsgBox("This Password will not grant access to the CaltaTor Drives.")
                                Code_Base.AuditTrailAddEvent("Password incorrect #15", "Login FAILED", "")
                            End If
                        Else
                            'Paswword does not exists on drive continue if local cpw correct
                            Password_SetCPW(hashString)
                            'insert DPW
                            FoundCorrectPassword_Local = True
                            ' With the drives ready but no hash on them yet, the new hash is
                            ' written to the drives, and full access is given only if it reads
                            ' back correctly.
                            If Password_SetDPW(hashString, ndrives) = True Then
                                GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_FullClient
                            Else
                                GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Setup
                                MsgBox("Error securing Password.")
                                Code_Base.AuditTrailAddEvent("Error securing Password. #16", "Login FAILED", "")
                            End If

                        End If

                    End If


                Else
                    'Local Password length is OK

                    'Drives ready?
                    If drivesReady = False Then
                        'Drives NOT ready
                        If CorrectPassword_Local = True Then
                            'Go to setup section
                            GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Setup
                            MsgBox("No access to CaltaTor Drives. Go to Setup.")
                            Code_Base.AuditTrailAddEvent("No Drive access #22", "Login FAILED", "")

                        Else
                            'Password not ok
                            GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing
                            MsgBox("Password incorrect.")
                            Code_Base.AuditTrailAddEvent("Password incorrect #23", "Login FAILED", "")
                        End If

                    Else

                        'Password exists on drive?
                        If passwordExistsOnDrive = True Then

                            ' With a stored local hash, the typed password must match it first.
                            ' The drive copy is compared only afterwards, and a mismatch there
                            ' sends the user to setup rather than leaving no access.
                            If CorrectPassword_Local = False Then
                                'Password incorrect
                                GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing
                                MsgBox("Password incorrect.")
                                Code_Base.AuditTrailAddEvent("Password incorrect #26", "Login FAILED", "")
                            Else
                                'correct password
                                'Password exists on drive
                                'Is password on drive correct?
                                If CorrectPassword_Drive = True Then
                                    'Yes:

                                    GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_FullClient

                                Else
                                    'No:
                                    GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Setup
                                    MsgBox("This Password will not grant access to the CaltaTor Drives. Go to Setup.")
                                    Code_Base.AuditTrailAddEvent("Password incorrect #28", "Login FAILED", "")
                                End If

                            End If

                        Else
                            'Paswword does not exists on drive continue if local cpw correct
                            If CorrectPassword_Local = False Then
                                'Password incorrect
                                GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing
                                MsgBox("Password incorrect.")
                                Code_Base.AuditTrailAddEvent("Password incorrect #30", "Login FAILED", "")
                            Else
                                'correct password
                                'write DPW

                                If Password_SetDPW(hashString, ndrives) = True Then
                                    GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_FullClient
                                    FoundCorrectPassword_Local = True
                                Else
                                    MsgBox("Error securing Password.")
                                    Code_Base.AuditTrailAddEvent("Error securing Password. #31", "Login FAILED", "")
                                    GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Setup
                                End If

                            End If

                        End If

                    End If

                End If

            End If

        Else

            'Change
            'Get username / passwords
            CPWstring_C1 = Form_Password_CPW_change.TextBox_Username_current.Text
            CPWstring_C2 = Form_Password_CPW_change.TextBox_Password_current.Text
            CPWstring_N1 = Form_Password_CPW_change.TextBox_Password_new1.Text
            CPWstring_N2 = Form_Password_CPW_change.TextBox_Password_new2.Text
            If Trim(CPWstring_C1) = String.Empty Or Trim(CPWstring_C2) = String.Empty Or Trim(CPWstring_N1) = String.Empty Or Trim(CPWstring_N2) = String.Empty Then
                MsgBox("Username and Password must not be empty.")
                Code_Base.AuditTrailAddEvent("Username / Password empty #40", "Change Password FAILED", "")
            Else

                'calculate hash
                hashString = Password_CalculateHash(CPWstring_C1 + CPWstring_C2)
                ' hashString2 pairs the unchanged username with the new password; PasswordOK_faked
                ' below tests whether the drives already hold exactly that new hash.
                hashString2 = Password_CalculateHash(CPWstring_C1 + CPWstring_N1) 'new hash

                '- Check if drive(s) ready
                drivesReady = Password_DrivesReady(ndrives)
                '- Check if password exists on drive(s)
                passwordExistsOnDrive = Password_ExistsOnDrive(ndrives)
                '- Check if correct password
                If Password_IsCorrect(hashString2) = True Then
                    PasswordOK_faked = True
                Else
                    PasswordOK_faked = False
                End If
                '- Check if Local Password length OK
                If CustomMySettings.Retrieve("CPW_Hash").Length = 128 Then
                    PasswordLengthOK = True
                Else
                    PasswordLengthOK = False
                End If
                '- Check if Local Password equals current
                If hashString = CustomMySettings.Retrieve("CPW_Hash") Then
                    PasswordOK_local = True
                Else
                    PasswordOK_local = False
                End If
                '- Check if New Passwords match
                If CPWstring_N1 = CPWstring_N2 Then
                    PWMatch = True
                Else
                    PWMatch = False
                End If


                'Local Password length is OK
                If PasswordLengthOK = True Then
                    'Drives ready?
                    If drivesReady = False Then
                        MsgBox("No access to CaltaTor Drives. Change Password failed")
                        Code_Base.AuditTrailAddEvent("No Drive access #42", "Change Password FAILED", "")
                        'Password can be changed
                        FoundCorrectPassword_Local = True
                    Else
                        'Are passwords match OK?
                        If PWMatch = True Then
                            ' The local hash changes only when the drive file already carries the
                            ' new hash; otherwise the message below lists the reset steps and
                            ' nothing is stored.
                            If PasswordOK_local = True Then
                                'old password on disk equals new password on disk?
                                If PasswordOK_faked = True Then
                                    Password_SetCPW(hashString2)
                                    FoundCorrectPassword_Local = True
                                Else
                                    MsgBox("Encryption Password can not be changed while drives contain data. To change the encryption Password follow these steps:" & vbNewLine & vbNewLine & "1. Backup your data" & vbNewLine & "2. Reset the Account" & vbNewLine & "3. New Password" & vbNewLine & "4. Check-In your backup data to CaltaTor")
                                    Code_Base.AuditTrailAddEvent("Drives contain data #44", "Change Password FAILED", "")
                                    FoundCorrectPassword_Local = True
                                End If
                            Else
                                MsgBox("Password incorrect.")
                                Code_Base.AuditTrailAddEvent("Password incorrect #44", "Change Password FAILED", "")
                            End If
                        Else
                            MsgBox("New Passwords do not match.")
                            Code_Base.AuditTrailAddEvent("New Passwords do not match #44", "Change Password FAILED", "")
                        End If
                    End If
                End If

            End If

        End If

        ' The local copies of the typed credentials are cleared before the form fields are blanked
        ' by Password_SetGUI.
        hashString = String.Empty
        CPWstring_C1 = String.Empty
        CPWstring_C2 = String.Empty
        CPWstring_N1 = String.Empty
        CPWstring_N2 = String.Empty

        Password_SetGUI()

        ' The flag is also True for some outcomes that grant only setup access or that refuse a
        ' change, so the access level has to be read from CPW_AllowAccess_Status.
        Return FoundCorrectPassword_Local


    End Function

    ''' <summary>
    ''' Builds the workspace key material: the password text, followed for each key file in sorted
    ''' path order by the MD5 of the path string and then the MD5 of the file contents. Each MD5 is
    ''' 47 characters with dashes, so password pw with one key file yields 2 + 47 + 47 = 96
    ''' characters. Any unreadable file makes the whole result empty.
    ''' </summary>
    Public Function Password_Generate_fromTextAndKeyfiles(ByVal Password As String, ByVal FilePathArray As String()) As String

        Dim FullPasswordString As String = Password

        Try

            ' Sorting makes the result independent of the order in which key files were picked,
            ' and it reorders the caller's array in place. A Nothing array makes Array.Sort throw,
            ' which the Catch turns into an empty result, while an empty array returns the
            ' password alone.
            Array.Sort(FilePathArray)

            For Each FilePath As String In FilePathArray

                Dim DPW_file_md5keyString As String = _Password_Generate_Helper_GetMD5FromFile(FilePath)
                Dim DPW_path_md5Key As String = _Password_Generate_Helper_GetMD5FromString(FilePath)

                ' Both helpers return an empty string on any error, so one bad file empties the
                ' whole key instead of silently dropping that file's part.
                If DPW_file_md5keyString = String.Empty Or DPW_path_md5Key = String.Empty Then
                    Return String.Empty
                Else
                    FullPasswordString = FullPasswordString & DPW_path_md5Key & DPW_file_md5keyString
                End If

            Next

        Catch ex As Exception
            Return String.Empty
        End Try


        Return FullPasswordString

    End Function

    ''' <summary>
    ''' Returns the MD5 of a file's contents as dash-separated uppercase hex, where 16 bytes give 47
    ''' characters, or an empty string if the file cannot be opened or read.
    ''' </summary>
    Public Function _Password_Generate_Helper_GetMD5FromFile(ByVal sFile As String) As String

        Try

            Dim Md5ProviderCrypt As New System.Security.Cryptography.MD5CryptoServiceProvider()
            ' The file is opened read-only with FileShare.Read, so it can be hashed while other
            ' readers have it open, and Using closes it before the hash is formatted.
            Using FileStream As New System.IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 4096)

                Md5ProviderCrypt.ComputeHash(FileStream)
            End Using

            'return the computed hash 
            Return BitConverter.ToString(Md5ProviderCrypt.Hash)

        Catch ex As Exception

            'error... return empty string
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns the MD5 of the text's bytes in the platform's default encoding as 47 characters of
    ''' dash-separated hex. The same path therefore gives the same digest only under the same
    ''' default encoding.
    ''' </summary>
    Public Function _Password_Generate_Helper_GetMD5FromString(ByVal sText As String) As String

        Try

            Dim md5Provider As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim Retval As String

            md5Provider.ComputeHash(System.Text.Encoding.Default.GetBytes(sText))
            Retval = BitConverter.ToString(md5Provider.Hash)

            Return Retval

        Catch ex As Exception

            'error... return empty string
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Sets or checks a workspace password according to Workspace.Workspace_DPW_Action. DPW is key
    ''' material already built from the first password and the key files, and Password2 is rebuilt
    ''' here with the same key files, so the confirmation matches only when both texts are equal.
    ''' </summary>
    Public Function Password_HandleProcess_DPW(ByVal DPW As String, ByVal showMessages As Boolean, ByVal FilePathArray As String(), ByVal Password2 As String) As Boolean

        Dim hashString As String
        Dim VerifyString As String
        Dim myWSindex As Integer

        myWSindex = Workspace.Workspace_Current_Index

        '-----> new DPW
        VerifyString = Password_Generate_fromTextAndKeyfiles(Password2, FilePathArray)

        ' Setting requires a matching confirmation and a string that passes
        ' UsernamePasswordValidation. Its 10000-character limit also bounds the key files, because
        ' each file adds 94 characters: with an 8-character password, 106 files give 9972
        ' characters and pass, while 107 files give 10066 and fail.
        If Workspace.Workspace_DPW_Action = PasswordAction.DPWSet Then
            '1. when initial set of password

            If (DPW = VerifyString) = True And UsernamePasswordValidation(DPW, True, False) = True Then
                ' The SHA-512 hash is kept for later verification and the raw key material goes to
                ' WS_DPW, both in the slot of the workspace that was current when the call began.
                hashString = Password_CalculateHash(DPW)
                Workspace.WS_DPWHASH(myWSindex) = hashString
                Workspace.WS_DPW(myWSindex) = DPW
                DPW = String.Empty
                VerifyString = String.Empty
                Return True
            Else
                If showMessages = True Then
                    MsgBox("Passwords must match and must not be empty. Try again.")
                End If
                Code_Base.AuditTrailAddEvent("Mismatched Passwords", "Workspace Setup Failed", "")
                Return False
            End If

        ElseIf Workspace.Workspace_DPW_Action = PasswordAction.DPWVerify Then
            '2. when normal verify
            hashString = Password_CalculateHash(DPW)
            DPW = String.Empty
            VerifyString = String.Empty

            ' Verification compares hashes only; WS_DPW is not touched on this path.
            If hashString = Workspace.WS_DPWHASH(myWSindex) Then
                Return True
            Else
                ' With showMessages False, a mismatch is logged as not yet endorsed and no dialog
                ' appears.
                If showMessages = True Then
                    MsgBox("Password incorrect.")
                    Code_Base.AuditTrailAddEvent("Read Workspace Settings", "Password incorrect", "")
                Else
                    Code_Base.AuditTrailAddEvent("Read Workspace", "User not endorsed yet", "")
                End If
                Return False
            End If

        ElseIf Workspace.Workspace_DPW_Action = PasswordAction.DPWJustInput Then

            ' DPWJustInput accepts anything. Any other action value leaves the If chain without a
            ' Return, so the function yields the Boolean default, False.
            Return True

        End If

    End Function

    ''' <summary>
    ''' Handles login, first-time setup and change of the login password. Action 1 or 2 reads
    ''' username and password from Form_Password_CPW, and other values read the change form. The
    ''' stored value is the SHA-512 hash of username followed by password in CPW_Hash, and any
    ''' length other than 128 there means no password has been set yet.
    ''' </summary>
    Public Function Password_HandleProcess_CPW(ByVal Action As Integer) As Boolean

        'Action 1=Create, 2=Verify, 3=Change, 

        'Get Username / Password
        'Check if DPW Sequence empty
        'Check if Password Keyfiles incomplete
        'Check if Username and Password are not empty

        Dim FoundCorrectPassword_Local As Boolean = False
        Dim hashString As String
        Dim hashString2 As String
        Dim CorrectPassword_Local As Boolean
        Dim PasswordLengthOK As Boolean
        Dim PWMatch As Boolean
        Dim PasswordOK_local As Boolean

        Dim CPWstring_C1 As String
        Dim CPWstring_C2 As String
        Dim CPWstring_N1 As String
        Dim CPWstring_N2 As String


        'Verify 
        'Create

        If Action = 1 Or Action = 2 Then

            GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing

            'Get username / passwords
            CPWstring_C1 = Form_Password_CPW.TextBox_Username.Text
            CPWstring_C2 = Form_Password_CPW.TextBox_Password.Text

            'verify username / password
            Dim VerificationOK As Boolean = False
            ' Username and password are validated separately, and either one failing stops the
            ' attempt before any hash is computed.
            If UsernamePasswordValidation(CPWstring_C1, False, True) = True Then
                If UsernamePasswordValidation(CPWstring_C2, True, False) = True Then
                    VerificationOK = True
                Else
                    VerificationOK = False
                End If
            Else
                VerificationOK = False
            End If

            If VerificationOK = False Then
                MsgBox("Usernames and Passwords may contain letters (a-z), numbers (0-9) and special characters such as -_'.=" & vbNewLine & vbNewLine & "Usernames and Passwords may not exceed 100 characters.")
                Code_Base.AuditTrailAddEvent("Username / Password validation failed #25", "Login FAILED", "")
                GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing
            Else

                'verification ok, continue

                'calculate hash
                hashString = Password_CalculateHash(CPWstring_C1 + CPWstring_C2)

                '- Check if Local Password length OK
                If CustomMySettings.Retrieve("CPW_Hash").Length = 128 Then
                    PasswordLengthOK = True
                Else
                    PasswordLengthOK = False
                End If

                '- Check if Local Password equals new Password
                If hashString = CustomMySettings.Retrieve("CPW_Hash") Then
                    CorrectPassword_Local = True
                Else
                    CorrectPassword_Local = False
                End If


                'Local Password length is OK
                If PasswordLengthOK = True Then

                    'Is Local password correct?
                    If CorrectPassword_Local = True Then
                        ' A successful login also records the username in UserLocalData.
                        GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_FullClient
                        'set username
                        UserLocalData.Username = CPWstring_C1
                        FoundCorrectPassword_Local = True
                    Else
                        GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing
                        MsgBox("Password incorrect.")
                        Code_Base.AuditTrailAddEvent("Password incorrect #23", "Login FAILED", "")
                    End If
                Else

                    'starting with new password
                    LicenseHandling.Thread_CallingHome("Start new Password")

                    ' First run: the confirm box must be non-blank, and together with the username
                    ' it must hash to the same value as the password does, which holds when the
                    ' two texts are equal.
                    Dim CPWstring_C3 As String
                    CPWstring_C3 = Form_Password_CPW.TextBox_ConfirmPassword.Text

                    'confirm password may not be empty
                    Dim ConfirmPasswordOK As Boolean = False
                    If Trim(CPWstring_C3) = String.Empty Then
                        ConfirmPasswordOK = False
                    Else
                        ConfirmPasswordOK = True
                    End If

                    Dim hashString3 As String
                    hashString3 = Password_CalculateHash(CPWstring_C1 + CPWstring_C3)

                    If ConfirmPasswordOK = True And (hashString3 = hashString) Then
                        Password_SetCPW(hashString)
                        GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_FullClient
                        'set username
                        UserLocalData.Username = CPWstring_C1
                    Else
                        Code_Base.AuditTrailAddEvent("Setting Password failed", "FAILED", "")
                        MsgBox("Passwords do not match. Try again.", , "CaltaTor - Verify Password")
                        GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing
                    End If

                    ' On the first-run path the function returns True whether or not the
                    ' confirmation matched; CPW_AllowAccess_Status tells the two cases apart.
                    FoundCorrectPassword_Local = True

                End If
            End If
        Else

            'CPWChange
            'Get username / passwords
            CPWstring_C1 = Form_Password_CPW_change.TextBox_Username_current.Text
            CPWstring_C2 = Form_Password_CPW_change.TextBox_Password_current.Text
            CPWstring_N1 = Form_Password_CPW_change.TextBox_Password_new1.Text
            CPWstring_N2 = Form_Password_CPW_change.TextBox_Password_new2.Text
            ' A change needs all four fields non-blank. The username from the change form is
            ' combined with both the current and the new password.
            If Trim(CPWstring_C1) = String.Empty Or Trim(CPWstring_C2) = String.Empty Or Trim(CPWstring_N1) = String.Empty Or Trim(CPWstring_N2) = String.Empty Then
                MsgBox("Username and Password must not be empty.")
                Code_Base.AuditTrailAddEvent("Username / Password empty #40", "Change Password FAILED", "")
            Else

                'calculate hash
                hashString = Password_CalculateHash(CPWstring_C1 + CPWstring_C2)
                hashString2 = Password_CalculateHash(CPWstring_C1 + CPWstring_N1) 'new hash

                '- Check if Local Password length OK
                If CustomMySettings.Retrieve("CPW_Hash").Length = 128 Then
                    PasswordLengthOK = True
                Else
                    PasswordLengthOK = False
                End If
                '- Check if Local Password equals current
                If hashString = CustomMySettings.Retrieve("CPW_Hash") Then
                    PasswordOK_local = True
                Else
                    PasswordOK_local = False
                End If
                '- Check if New Passwords match
                If CPWstring_N1 = CPWstring_N2 Then
                    PWMatch = True
                Else
                    PWMatch = False
                End If


                'Are passwords match OK?
                If PWMatch = True Then
                    ' The new password must be typed twice alike, the current one must hash to the
                    ' stored value, and the new hash must differ from the current one before it
                    ' replaces CPW_Hash.
                    If PasswordOK_local = True Then
                        'check if new password is different from current
                        If hashString = hashString2 Then
                            MsgBox("Current and new Passwords must not match.")
                            Code_Base.AuditTrailAddEvent("Identical current and new Passwords ", "Change Password FAILED", "")
                        Else
                            Password_SetCPW(hashString2)
                            GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_FullClient
                            FoundCorrectPassword_Local = True
                        End If
                    Else
                        MsgBox("Password incorrect.")
                        Code_Base.AuditTrailAddEvent("Password incorrect #44", "Change Password FAILED", "")
                    End If
                Else
                    MsgBox("New Passwords must match.")
                    Code_Base.AuditTrailAddEvent("New Passwords don't match.", "Change Password FAILED", "")
                End If
            End If
        End If

        ' Typed credentials and hashes are cleared from the locals before Password_SetGUI blanks
        ' the form fields.
        hashString = String.Empty
        hashString2 = String.Empty
        CPWstring_C1 = String.Empty
        CPWstring_C2 = String.Empty
        CPWstring_N1 = String.Empty
        CPWstring_N2 = String.Empty

        Password_SetGUI()

        Return FoundCorrectPassword_Local

    End Function

    ''' <summary>
    ''' Accepts text of 1 to 9999 characters that is not only whitespace and for which the pattern
    ''' below finds no match; the two flag parameters are not read.
    ''' </summary>
    Public Function UsernamePasswordValidation(ByVal text As String, ByVal checkPassword As Boolean, ByVal checkUsername As Boolean) As Boolean

        '-check for special character
        If text.Length >= 10000 Or text.Length = 0 Then
            Return False
        End If

        If Trim(text) = String.Empty Then
            Return False
        End If

        Dim m As System.Text.RegularExpressions.Match
        m = System.Text.RegularExpressions.Regex.Match(text, "[^A-Z0-9äöüßÄÖÜ#-§$%&()_;:.'=.$ ]$")
        If m.Success Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Asks for the current workspace's password through Form_Password_DPW and checks it against
    ''' the stored hash. PasswordHash receives the computed hash once the text passes validation,
    ''' even when the hash does not match. cancel is only ever set to True, so a caller's earlier
    ''' value otherwise stays.
    ''' </summary>
    Public Function Password_Verification(ByRef PasswordHash As String, ByRef cancel As Boolean) As Boolean

        Dim password_string As String
        Dim keyfilesarray As String()
        Dim hash, Password1 As String

        Dim PasswordOK As Boolean = False

        PasswordHash = String.Empty

        'Do whatever is necessary to get the decryption password
        'Open password screen (basic?)
        Workspace.Workspace_DPW_Action = PasswordAction.DPWJustInput

        Clear_TemporaryWorkspaceVariables()
        Global_TemporaryWorkspaceVariables.NameOfWorkspace = Workspace.WS_Name(Workspace.Workspace_Current_Index)

        ' ShowDialog is modal, so the temporary variables are read only after the dialog has
        ' closed.
        Form_Password_DPW.ShowDialog()
        'Read password
        keyfilesarray = Global_TemporaryWorkspaceVariables.ListOfKeyFiles
        Password1 = Global_TemporaryWorkspaceVariables.Password1
        password_string = Password_Generate_fromTextAndKeyfiles(Password1, keyfilesarray)
        ' An empty key string, whether from blank input or an unreadable key file, is treated like
        ' pressing Cancel.
        If Trim(password_string) = String.Empty Or Global_TemporaryWorkspaceVariables.ButtonPressed = WorkspaceSetupActions.Cancel Then
            cancel = True
            Return False
        End If
        'passwordvalidation
        If UsernamePasswordValidation(password_string, True, False) = False Then
            PasswordOK = False
        Else
            'calculate hash
            hash = Password_CalculateHash(password_string)
            PasswordHash = hash

            'verify hash
            If hash = Workspace.WS_DPWHASH(Workspace.Workspace_Current_Index) Then
                ' The raw key material is cached only if the workspace has none yet, so a value
                ' stored during setup is not overwritten.
                If IsNothing(Workspace.WS_DPW(Workspace.Workspace_Current_Index)) Then
                    Workspace.WS_DPW(Workspace.Workspace_Current_Index) = password_string
                End If
                PasswordOK = True
            Else
                PasswordOK = False
            End If
        End If

        ' The local copy of the typed password is overwritten and released before the result is
        ' returned.
        Password1 = "dummy"
        Password1 = Nothing

        keyfilesarray = Nothing


        Return PasswordOK


    End Function

End Module

Imports System.Threading
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Xml.XPath
Imports System.Xml
Imports System.ComponentModel.Design
Imports System.Reflection


Partial Module Code_Base

    ''' <summary>
    ''' Returns False on any failure; on most failure paths the lock on all drives is removed first.
    ''' HiddenCheckout restores the version named by HiddenCheckout_ContentFileName instead of the
    ''' current one.
    ''' </summary>
    Public Function CheckOutDocument(relMetaPathFilename As String, HiddenCheckout As Boolean, HiddenCheckout_ContentFileName As String, _
                                     OpenTheDocument As Boolean, ByRef VersionNumberOfRequestedDocument As Integer) As Boolean


        '# Function allows to check out hidden documents with specific filenames (used for restoring prior versions)

        Dim showValue As Boolean = False 'default is false if no value found 
        Dim documentalreadyCheckedOut As Boolean = False
        Dim UserIsAdmin As Boolean = False
        Dim targetTemporary_String As String = ""
        Dim _contentFilename_NoPath As String = ""
        Dim _contentFilename_WithPath As String
        Dim _contentFilename As String
        Dim _tempContentFileName As String
        Dim checkIsCheckedOutByAnotherUser As String
        Dim Checkout_Sucessful As Boolean = False

        ' -1 stays unless the not-checked-out path below reads a version number from the metadata.
        VersionNumberOfRequestedDocument = -1

        If SetUpTemporaryWorkingDirectory(False, True) = False Then
            AuditTrailAddEvent("Document Checkout", "Failed", "\temp not accessible")
            Return False
        End If


        '# Step 1 - check input paramters and user permissions

        If HiddenCheckout And HiddenCheckout_ContentFileName = String.Empty Then
            ' A hidden checkout needs the content filename of the version to restore. Without one
            ' it fails before any permission prompt.
            Return False
        End If


        If UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, UserPermission.CheckOut_Menu, True, False) = False Then
            Return False
        End If


        '# Step 2 - check if a document is selected
        If Trim(relMetaPathFilename) = String.Empty Then
            MessageBox.Show("No document selected. Please first select a document, then checkout.", "CaltaTor - Document check-out", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' An empty selection returns True after a warning only; nothing is checked out.
            Return True
        End If


        '# Step 3 - define CheckoutFilename and extract file name from path


        Dim TargetPath_ProcessedSuccesfully As String


        Dim TargetPath_Input_Relative As String = relMetaPathFilename

        Dim targetPath_Directory As String = Path.GetDirectoryName(relMetaPathFilename)
        Dim targetPath_Filename As String = Path.GetFileName(TargetPath_Input_Relative)
        Dim Filename_CheckOut As String = TargetPath_Input_Relative
        Dim _actionResult As String

        '# Step 4 - File Open - Check if a document is checked-out - before - if checked out nothing will happen !!

        Dim checkedoutbyanotheruser As Boolean = False
        checkIsCheckedOutByAnotherUser = StatusFileCheckedOut(TargetPath_Input_Relative)


        If checkIsCheckedOutByAnotherUser IsNot Nothing Then
            ' The lock belongs to a computer, not a user account. Another user on this same
            ' computer matches ThisComputerMACCPU and is not blocked.
            If checkIsCheckedOutByAnotherUser <> UserLocalData.ThisComputerMACCPU Then
                checkedoutbyanotheruser = True
            End If
        End If


        If checkedoutbyanotheruser = True Then
            Dim UserDecision As DialogResult
            UserDecision = MessageBox.Show("The Document is locked by another user. Would you like to force a check-out anyway? " + vbCrLf + vbCrLf + "This would cancel the existing check-out and may result in loss of data.", "CaltaTor - Document check-out", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

            If UserDecision = Windows.Forms.DialogResult.OK Then
                ' forceRemove True skips the owner check and deletes the lock file on all three
                ' drives. The other user's unsaved work is not touched here.
                CheckOutFlagFile_Remove(Path.Combine(CaltaTorLocalTempWorkingDirectory, TargetPath_Input_Relative), True)
                AuditTrailAddEvent("Blocked Document - Forced checkout ", "OK", TargetPath_Input_Relative)
            Else
                AuditTrailAddEvent("Document checkout - blocked by another user", "FAILED", TargetPath_Input_Relative)
                Return False
            End If
        End If


        If IsDocumentCheckedOut(TargetPath_Input_Relative, False) = False Then

            '# Document is not checked out

            '## Open the Document only for PDFs if hidden checkout is not set
            '## If a older version is restored, then check consistency
            Dim documentMetaData As New Xml.XmlDocument
            Dim metaDataAsString As String = String.Empty
            If Not Metadata_Read(TargetPath_Input_Relative, True, metaDataAsString, documentMetaData) Then
                AuditTrailAddEvent("File check-out / restore Version", "FAILED", Filename_CheckOut)

                'the Document could not be assessed. Check your user credentials and file consistency
                CheckOutFlagFile_Remove(Path.Combine(CaltaTorLocalTempWorkingDirectory, TargetPath_Input_Relative), True)
                MessageBox.Show("The Document could not be assessed. Check your user credentials and file consistency. ", "CaltaTor - Document check-out failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                LogFileAddEntry_main("File decrypt failed", 2, TargetPath_Input_Relative, CInt(Workspace_Current_Index))
                Return False
            End If

            '# look for current check-out filename in Meta-Data
            If HiddenCheckout_ContentFileName = metaDataAsString Then
                MessageBox.Show("The requested Document is identical with the most current Version", "CaltaTor - Document Version restore", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                AuditTrailAddEvent("Document Version restore, current Version is already set", "OK", TargetPath_Input_Relative)
                CheckOutFlagFile_Remove(Path.Combine(CaltaTorLocalTempWorkingDirectory, TargetPath_Input_Relative), True)
                Return False
            End If

            '# Checout the latest version or an older version of the document?
            If HiddenCheckout Then
                _contentFilename = HiddenCheckout_ContentFileName
            Else
                _contentFilename = metaDataAsString
            End If


            If Trim(_contentFilename) = String.Empty Then
                AuditTrailAddEvent("Document checkout - Read Meta Data (#1399)", "FAILED", TargetPath_Input_Relative)
                CheckOutFlagFile_Remove(Path.Combine(CaltaTorLocalTempWorkingDirectory, TargetPath_Input_Relative), True)
                Return False
            End If

            'Main function with low-level checkout what includes decompression, joining and decryption
            Dim TargetPath_Input_AbsoluteCombine As String = Path.Combine(targetPath_Directory, _contentFilename)
            ' No lock, no random name, no cache. An empty result skips the rename below. Without
            ' OpenTheDocument the checkout then returns False; with it, the existence check in
            ' step 8 fails.
            _actionResult = CheckOutDocumentLowLevel(TargetPath_Input_AbsoluteCombine, False, False, CaltaTor_FileType.File_ContentData, False)

            If _actionResult = String.Empty Then
                If Not OpenTheDocument Then
                    CheckOutFlagFile_Remove(Path.Combine(CaltaTorLocalTempWorkingDirectory, TargetPath_Input_Relative), True)
                    AuditTrailAddEvent("File check-out", "FAILED", Filename_CheckOut)
                    LogFileAddEntry_main("File check-out: FAILED ", 1, TargetPath_Input_Relative, CInt(Workspace_Current_Index))
                    Return False
                End If
            Else

                'rename decrypted content to its original path / name (which is stored in the meta data filename) - so we remove the GUI in the filename
                'fix: Filename is too long! - when editing in Word

                '1) Create the new Filename - re-using the code to modify the folders

                Dim _temporaryFilename As String

                _temporaryFilename = _actionResult

                ' The decrypted file gets the document's own name and relative folder under temp.
                ' For example, Projects\report.docx becomes
                ' CaltaTorLocalTempWorkingDirectory\Projects\report.docx, whatever the content file
                ' is called.
                _actionResult = Path.Combine(CaltaTorLocalTempWorkingDirectory, targetPath_Directory, targetPath_Filename)

                '2) Rename Operation

                If FAC.FileAccessController_FileExists(_actionResult, True, Workspace_Current_Index) Then FAC.FileAccessController_FileDelete(_actionResult, Workspace_Current_Index)

                If FAC.FileAccessController_FileRename(_temporaryFilename, _actionResult, Workspace_Current_Index) = False Then
                    Return False
                End If

            End If

            'get the Version number from the meta file if we restore the older Version from the Revision tab
            '!! this code is only used for the function to restore older file (restore Versions function) -> and it seems to be quite expensive to search for the version throgh the complete meta data file structure
            VersionNumberOfRequestedDocument = Metadata_VersionNumberOfFile(documentMetaData, _contentFilename)

        Else

            '# document is checked-out
            '## if the document is already checked-out and the request is a restore-Version request (with hidden attribute) -> throw an error
            '## if it is a normal checkout -> open the file from path
            If HiddenCheckout Then
                ' Restoring a version while checked out is refused, so the version does not
                ' overwrite the checked-out copy in temp.
                MsgBox("The document is checked-out. Check-in the document before you restore an older Version.")
                AuditTrailAddEvent("Document restore - Document is checked out", "Failed", TargetPath_Input_Relative)
                Return False
            Else
                'Open the Document from current Path

                _actionResult = Path.Combine(CaltaTorLocalTempWorkingDirectory, TargetPath_Input_Relative)
                AuditTrailAddEvent("File check-out from cache", "OK", Filename_CheckOut)
            End If


        End If
        '############################################################################################
        '# Step 8 - Open the Document from \temp after restore -
        'open the restored document only if the input parameter OpenTheDocument is set to true
        '#############################################################################################

        '# at this point we restored / checked-out the requested document - it still needs to be opened

        If OpenTheDocument Then

            If FAC.FileAccessController_FileExists(_actionResult, True, Workspace_Current_Index) Then
                'Open Document
                Try
                    ' Process.Start with a file path opens it in the application associated with
                    ' its extension. If that throws, the lock is removed again.
                    OpenWithSystem(_actionResult)
                    'ok
                    Form_CaltaTor.ListView_CheckOutDocuments.Items.Add(Filename_CheckOut.ToString)
                    Checkout_Sucessful = True
                    AuditTrailAddEvent("File check-out", "OK", Filename_CheckOut)
                    LogFileAddEntry_main("File check-out: OK", 1, TargetPath_Input_Relative, CInt(Workspace_Current_Index))
                Catch ex As Exception
                    Call CheckOutFlagFile_Remove(Path.Combine(CaltaTorLocalTempWorkingDirectory, TargetPath_Input_Relative), True)
                    AuditTrailAddEvent("File check-out: " + ex.Message, "FAILED", Filename_CheckOut)
                    MessageBox.Show("Check-out failed." + vbCrLf + vbCrLf + ex.Message, "CaltaTor - Document check-out", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    LogFileAddEntry_main("File check-out: FAILED; " + ex.Message, 1, TargetPath_Input_Relative, CInt(Workspace_Current_Index))
                    Return False
                End Try
            Else
                Call CheckOutFlagFile_Remove(Path.Combine(CaltaTorLocalTempWorkingDirectory, TargetPath_Input_Relative), True)
                AuditTrailAddEvent("File check-out", "FAILED", Filename_CheckOut)
                MessageBox.Show("The Document could not be opened. Check File Consistency and analyze the file system.", "CaltaTor - Document check-out", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                LogFileAddEntry_main("File check-out: FAILED ", 1, TargetPath_Input_Relative, CInt(Workspace_Current_Index))
                Return False

            End If

        Else
            '#OK - just log the checkout without document opening
            LogFileAddEntry_main("File check-out ", 1, TargetPath_Input_Relative, CInt(Workspace_Current_Index))
        End If


        FillListOfCheckedOutDocuments(True)

        '# this code reloads the actual directory - to display the lock on the file directly - for better UX
        targetPath_Directory = GetActiveRelativePath()
        ' Reloads the active folder so the new lock shows at once.
        GetFiles(targetPath_Directory, False)

        Return True

    End Function

    ''' <summary>
    ''' Opens a file or an address with the system's opener. Under Mono on Linux Process.Start only
    ''' executes a file and passes no address on, so there xdg-open is started by name.
    ''' </summary>
    Public Sub OpenWithSystem(ByVal PathOrAddress As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", """" & PathOrAddress & """")
        Else
            System.Diagnostics.Process.Start(PathOrAddress)
        End If
    End Sub

    ''' <summary>
    ''' Writes ThisComputerMACCPU into a hidden lock file. Any old lock file at that path is deleted
    ''' first, and a missing folder is created.
    ''' </summary>
    Private Function CheckOutFlagFile_SetCheckOutFlag(Filename_CheckOut As String) As Boolean

        '# this function sets the checkFlagFile


        Dim CreateTextFileError As String = Nothing
        Dim CheckOutFolder As String

        Try

            If FAC.FileAccessController_FileExists(Filename_CheckOut, False, Workspace_Current_Index) Then FAC.FileAccessController_FileDelete(Filename_CheckOut, Workspace_Current_Index)

            CheckOutFolder = Path.GetDirectoryName(Filename_CheckOut)
            If FAC.FileAccessController_DirectoryExists(CheckOutFolder, Workspace_Current_Index) = False Then
                FAC.FileAccessController_DirectoryCreate(CheckOutFolder, Workspace_Current_Index)
            End If

            ' Returns False without an audit entry; only exceptions reach the audit trail.
            If Not FAC.FileAccessController_TextFileWrite(Filename_CheckOut, UserLocalData.ThisComputerMACCPU, Workspace_Current_Index, CreateTextFileError) Then
                'Content is the text to be encrypted
                Return False
            End If

            FAC.FileAccessController_FileSetAttributes_Hidden(Filename_CheckOut)

            Return True 'return true if file was copied

        Catch ex As Exception
            AuditTrailAddEvent("Check-out Document", "Failed", Filename_CheckOut)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Returns the full temp path of the reassembled plain file, or an empty string on failure.
    ''' LockDocument writes lock files on all three drives before any decryption.
    ''' </summary>
    Public Function CheckOutDocumentLowLevel(FullDocumentPathFilename As String, LockDocument As Boolean, _
                                             UseRandomName As Boolean, FileType As CaltaTor_FileType, _
                                             TryCache As Boolean) As String

        Dim ContentFile, TemporaryContentFilename As String
        Dim TargetTemporary_Snippet1, TargetTemporary_Snippet2, TargetTemporary_Snippet3 As String
        Dim CheckOutFileName As String = String.Empty
        Dim CheckOutFileName_Dir2 As String = String.Empty
        Dim CheckOutFileName_Dir3 As String = String.Empty

        Dim TemporaryFileArray As New List(Of String) 'stores the detected patches

        Dim ReadMetaData As XmlDocument 'only temporary content

        Dim PathofContentFile As String
        Dim RelativePathIndex As Integer
        Dim ConsistencyFlag_1, ConsistencyFlag_5, ConsistencyFlag_4, DocumentRestorable, ConsistencyFlag_2 As Boolean


        '# Check Consistency of the documents

        Dim ConsistencyCheckOK As Boolean

        TemporaryContentFilename = String.Empty
        ReadMetaData = New XmlDocument
        'this defines the filename in the temp folder - normally it is the same as the restore name

        ' Componentcorrupt_filename - is ignored - the restore method determines if all files are restored or some files are missing
        ConsistencyCheckOK = ConsistencyCheckFileLevel_Contentfiles(FullDocumentPathFilename, True, FileType, _
                                                                    ConsistencyFlag_1, _
                                                                    ConsistencyFlag_2, DocumentRestorable, ConsistencyFlag_4, ConsistencyFlag_5, TemporaryFileArray, _
                                                                    ReadMetaData, TryCache)
        ' The consistency check can fail and the document still be checked out when
        ' DocumentRestorable is set, so a document missing small pieces is still restored. Only an
        ' unrestorable document returns empty here.
        If ConsistencyCheckOK = False Then
            'only exit of function if no Metadata read is possible for checkout
            '# Fix - only restore the document even if small pieces are missing!!
            If DocumentRestorable Then

            Else
                Return String.Empty
            End If
        End If
        '#################################################################################
        'process the documents only if consistency can be assumed
        '#################################################################################

        Dim ProcessDocumentreturnvalue As Boolean = True

        '# Lock the file - create lock / check out file which is hidden
        '# important note: this must be done at this point, because reverse engineering the file locking 
        '# is not possible as the meta data file is encrypted
        If LockDocument Then

            Dim DummyDeleteString As String = String.Empty
            Dim LockFileCreateErrorCounter As Integer = 0 'disk full caouses errors ... 

            GenerateCheckOutFileName(FullDocumentPathFilename, DummyDeleteString, CheckOutFileName)

            If Not CheckOutFlagFile_SetCheckOutFlag(CheckOutFileName) Then
                LockFileCreateErrorCounter += 1
            End If

            ' Replace swaps the drive 1 root for the drive 2 root. This only works if
            ' CheckOutFileName starts with CaltaTorDirectory1 in the same casing, because the
            ' compare is binary.
            CheckOutFileName_Dir2 = Replace(CheckOutFileName, CaltaTorDirectory1, CaltaTorDirectory2)

            If Not CheckOutFlagFile_SetCheckOutFlag(CheckOutFileName_Dir2) Then
                LockFileCreateErrorCounter += 1
            End If

            CheckOutFileName_Dir3 = Replace(CheckOutFileName_Dir2, CaltaTorDirectory2, CaltaTorDirectory3)

            If Not CheckOutFlagFile_SetCheckOutFlag(CheckOutFileName_Dir3) Then
                LockFileCreateErrorCounter += 1
            End If


            ' The lock counts as failed only when two or three of the three writes fail. For
            ' example, drives 1 and 3 written and drive 2 full gives a count of 1 and no warning.
            ' Even on failure checkout continues and only a warning is shown.
            If LockFileCreateErrorCounter >= 2 Then
                'at least two writes to the lock files failed
                MessageBox.Show("The file could not be locked. You can work on it, but it can not be check-in. Check if filename and path are too long." + vbCrLf + vbCrLf & FullDocumentPathFilename, "CaltaTor - File lock failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                LogFileAddEntry_main("(#3015) Locking Document failed. Potential error: path + filename too long", 2, FullDocumentPathFilename, CInt(Workspace_Current_Index))
            End If
        End If


        Dim TemporaryFileArray_ToArray() As String = TemporaryFileArray.ToArray

        ' TemporaryFileArray must hold at least three entries, one per drive. Fewer than three
        ' throws at index 1 or 2.
        TargetTemporary_Snippet1 = TemporaryFileArray_ToArray(0)
        ContentFile = GetRelativePath(TargetTemporary_Snippet1, RelativePathIndex)
        TargetTemporary_Snippet1 = Path.Combine(CaltaTorLocalTempWorkingDirectory, ContentFile)

        TargetTemporary_Snippet2 = TemporaryFileArray_ToArray(1)
        ContentFile = GetRelativePath(TargetTemporary_Snippet2, RelativePathIndex)
        TargetTemporary_Snippet2 = Path.Combine(CaltaTorLocalTempWorkingDirectory, ContentFile)

        TargetTemporary_Snippet3 = TemporaryFileArray_ToArray(2)
        ContentFile = GetRelativePath(TargetTemporary_Snippet3, RelativePathIndex)
        TargetTemporary_Snippet3 = Path.Combine(CaltaTorLocalTempWorkingDirectory, ContentFile)

        ' Strips the part-1 extension so the joined file gets the base name. Replace removes every
        ' occurrence of that text in the path, not only the trailing one.
        TemporaryContentFilename = Replace(TargetTemporary_Snippet1, Extension(FileType, 1), String.Empty)

        ' And evaluates both sides, so the existence check runs even when UseRandomName is False.
        ' A random name is used only when both are true.
        If FAC.FileAccessController_FileExists(TemporaryContentFilename, False, Workspace_Current_Index) And UseRandomName Then
            Dim RandomFilename, TemporaryDir As String
            RandomFilename = String.Empty
            TemporaryDir = String.Empty
            TemporaryDir = Path.GetDirectoryName(TemporaryContentFilename)
            RandomFilename = RandomFileNameFunctionCheckAllDrives(Path.GetDirectoryName(ContentFile), RandomFilename)
            TemporaryContentFilename = Path.Combine(TemporaryDir, RandomFilename)

        End If


        ' If a file with the base name already exists in temp and no random name was chosen,
        ' nothing is copied or decrypted. The existing temp file's name is returned as it is.
        If Not FAC.FileAccessController_FileExists(TemporaryContentFilename, False, Workspace_Current_Index) Then

            FAC.FileAccessController_DirectoryCreate(Path.GetDirectoryName(TargetTemporary_Snippet1), Workspace_Current_Index)

            Try
                If FAC.FileAccessController_FileExists(TargetTemporary_Snippet1, False, Workspace_Current_Index) Then FAC.FileAccessController_FileDelete(TargetTemporary_Snippet1, Workspace_Current_Index)
                If FAC.FileAccessController_FileExists(TargetTemporary_Snippet2, False, Workspace_Current_Index) Then FAC.FileAccessController_FileDelete(TargetTemporary_Snippet2, Workspace_Current_Index)
                If FAC.FileAccessController_FileExists(TargetTemporary_Snippet3, False, Workspace_Current_Index) Then FAC.FileAccessController_FileDelete(TargetTemporary_Snippet3, Workspace_Current_Index)

                ' The parts are copied from the storage drives into temp, so decryption and
                ' deletion only ever touch the copies.
                FAC.FileAccessController_FileCopy(TemporaryFileArray_ToArray(0), TargetTemporary_Snippet1, Workspace_Current_Index)
                FAC.FileAccessController_FileCopy(TemporaryFileArray_ToArray(1), TargetTemporary_Snippet2, Workspace_Current_Index)
                FAC.FileAccessController_FileCopy(TemporaryFileArray_ToArray(2), TargetTemporary_Snippet3, Workspace_Current_Index)

            Catch ex As Exception
                AuditTrailAddEvent("File checkout #328", "Failed", TemporaryContentFilename)
                Return String.Empty
            End Try

            '#########################################################################################
            '## Se Auto-DeCrypt
            '########################################################################################

            ProcessDocumentreturnvalue = CheckOutDocumentLowLevelHelper(TargetTemporary_Snippet1, 1, FileType)
            If ProcessDocumentreturnvalue Then
                ProcessDocumentreturnvalue = CheckOutDocumentLowLevelHelper(TargetTemporary_Snippet2, 2, FileType)
            End If

            If ProcessDocumentreturnvalue Then
                ProcessDocumentreturnvalue = CheckOutDocumentLowLevelHelper(TargetTemporary_Snippet3, 3, FileType)
            End If


            If ProcessDocumentreturnvalue Then

                '###################################################################################################
                '## Patches Concatenation
                '###################################################################################################

                FAC.FileAccessController_FileConcat(TargetTemporary_Snippet1, TargetTemporary_Snippet2)
                FAC.FileAccessController_FileConcat(TargetTemporary_Snippet1, TargetTemporary_Snippet3)

                FAC.FileAccessController_FileDelete(TargetTemporary_Snippet2, Workspace_Current_Index)
                FAC.FileAccessController_FileDelete(TargetTemporary_Snippet3, Workspace_Current_Index)

                If FAC.FileAccessController_FileRename(TargetTemporary_Snippet1, TemporaryContentFilename, Workspace_Current_Index) = False Then
                    '# check out failed - filename or path not valid

                    TemporaryContentFilename = Replace(TemporaryContentFilename, CaltaTorLocalTempWorkingDirectory, String.Empty)
                    LogFileAddEntry_main("(#3010) Document checkout failed; likely password issue", 2, TemporaryContentFilename, CInt(Workspace_Current_Index))
                    Return String.Empty
                End If

            Else

                ' Parts still in use by another process are left in place. The others are removed
                ' before the lock files on all three drives are deleted.
                If Not FileInUse(TargetTemporary_Snippet1) Then FAC.FileAccessController_FileDelete(TargetTemporary_Snippet1, Workspace_Current_Index)
                If Not FileInUse(TargetTemporary_Snippet2) Then FAC.FileAccessController_FileDelete(TargetTemporary_Snippet2, Workspace_Current_Index)
                If Not FileInUse(TargetTemporary_Snippet3) Then FAC.FileAccessController_FileDelete(TargetTemporary_Snippet3, Workspace_Current_Index)
                'delete lock Files

                '# Fix if document is locked it will not be overwritten by a decryption error -> forced / normally pdf does not have a lock mechanismen
                '### 13.03.2012 - why do we delete the complete file - if it is locke it remains encrypted anyway
                If FAC.FileAccessController_FileExists(CheckOutFileName, False, Workspace_Current_Index) Then FAC.FileAccessController_FileDelete(CheckOutFileName, Workspace_Current_Index)
                If FAC.FileAccessController_FileExists(CheckOutFileName_Dir2, False, Workspace_Current_Index) Then FAC.FileAccessController_FileDelete(CheckOutFileName_Dir2, Workspace_Current_Index)
                If FAC.FileAccessController_FileExists(CheckOutFileName_Dir3, False, Workspace_Current_Index) Then FAC.FileAccessController_FileDelete(CheckOutFileName_Dir3, Workspace_Current_Index)

                TemporaryContentFilename = Replace(TemporaryContentFilename, CaltaTorLocalTempWorkingDirectory, String.Empty)

                LogFileAddEntry_main("(#3011) Document checkout failed - likely password issue", 2, TemporaryContentFilename, CInt(Workspace_Current_Index))
                Return String.Empty 'checkout failed...exit

            End If
        End If

        Return TemporaryContentFilename

    End Function

    ''' <summary>
    ''' Decrypts one part into part+FileExtension_Decrypted, deletes the encrypted copy, and
    ''' decompresses back under the original part name. It then deletes the decrypted intermediate.
    ''' The password depends on the file type and on the part's own file name. If decryption fails,
    ''' the encrypted copy stays; if decompression fails, the decrypted intermediate stays.
    ''' </summary>
    Private Function CheckOutDocumentLowLevelHelper(TargetTemporary_Snippet As String, Snipped_Number As Integer, FileType As CaltaTor_FileType) As Boolean
        Dim su As String = TargetTemporary_Snippet
        Dim d_su As String = su + FileExtension_Decrypted

        Dim basenamefilename As String = Path.GetFileName(su)
        Dim ContentFilePassword As String = GetPassword(FileType, basenamefilename)

        If Not EncryptOrDecryptFile(su, d_su, CryptoAction.ActionDecrypt, ContentFilePassword, Snipped_Number, True) Then
            ContentFilePassword = "somevalue"
            Return False
        End If

        FAC.FileAccessController_FileDelete(su, Workspace_Current_Index)
        If Not FileDeCompress(d_su, TargetTemporary_Snippet) Then
            Return False
        End If

        FAC.FileAccessController_FileDelete(d_su, Workspace_Current_Index) 'delete the file we have tempoary decrypted

        ContentFilePassword = "somevalue"
        Return True

    End Function


    ''' <summary>
    ''' Checks for the lock file on drive 1, then drive 2, then drive 3, and returns what is read
    ''' from the first one found. Lock files are written with ThisComputerMACCPU. If a lock file
    ''' exists but reading it throws, the result is an empty string. Callers see that as different
    ''' from this computer and treat it as a lock held elsewhere.
    ''' </summary>
    Public Function StatusFileCheckedOut(relDocumentPathFilename As String) As String

        'returns the name of the computer which checkedOut the file
        Dim _checkFileOut, _Dir2, _Dir3 As String
        Dim encryptedstring As String = String.Empty
        Dim returnvalue As String = String.Empty
        _checkFileOut = String.Empty
        GenerateCheckOutFileName(relDocumentPathFilename, encryptedstring, _checkFileOut)

        If FAC.FileAccessController_FileExists(_checkFileOut, False, Workspace_Current_Index) Then
            Try
                returnvalue = FAC.FileAccessController_TextFileReader(_checkFileOut, Workspace_Current_Index)
            Catch ex As Exception
                '### not checked out
            End Try

        Else
            _Dir2 = Replace(_checkFileOut, CaltaTorDirectory1, CaltaTorDirectory2)

            If FAC.FileAccessController_FileExists(_Dir2, False, Workspace_Current_Index) Then
                'is locked on dir2
                Try
                    returnvalue = FAC.FileAccessController_TextFileReader(_Dir2, Workspace_Current_Index)
                Catch ex As Exception
                End Try
            Else

                ' This Replace compares as text and ignores case. The Replace calls that build
                ' lock paths in CheckOutDocumentLowLevel compare binary, so there the path must
                ' match the casing of the CaltaTorDirectory values exactly.
                _Dir3 = Replace(_Dir2, CaltaTorDirectory2, CaltaTorDirectory3, , , CompareMethod.Text)
                If FAC.FileAccessController_FileExists(_Dir3, False, Workspace_Current_Index) Then
                    'is locked on dir3
                    Try
                        returnvalue = FAC.FileAccessController_TextFileReader(_Dir3, Workspace_Current_Index)
                    Catch ex As Exception
                    End Try

                Else
                    ' Nothing comes back when no drive holds a lock file. Callers test IsNot
                    ' Nothing, so Nothing means not checked out.
                    Return Nothing ' not checked out
                End If
            End If

        End If
        Return returnvalue
    End Function


    ''' <summary>
    ''' The lock filename is the encrypted relative path plus FileExtension_CheckOut, under
    ''' .CaltaTor.Checkout on each drive. Without forceRemove, a lock held by another computer is
    ''' kept; a missing lock does not stop the delete.
    ''' </summary>
    Public Sub CheckOutFlagFile_Remove(SourcePathFileToCheckIn As String, forceRemove As Boolean)
        '# This function removes the lock file - called at check-in; after delete; during Upload; Checkout (when failed)
        '# forceRemove = delete the check-out flag file even if it was checked out vy another user

        Dim deleteFile_Dir1, deleteFile_Dir2, deleteFile_Dir3, deleteFile_Dir4, encryptedFilename As String
        Dim _security As New Code_FileOperations_ZIPSplitMerge.Security
        Dim stringToEncrypt, RelativePath, CheckedOutUserComputerName As String
        ' Accepts either a temp path or a relative path, since the temp prefix is stripped if
        ' present.
        RelativePath = Replace(SourcePathFileToCheckIn, CaltaTorLocalTempWorkingDirectory, String.Empty)
        If Not forceRemove Then
            'security overturn if user wants to force-checkin
            CheckedOutUserComputerName = StatusFileCheckedOut(RelativePath)

            If CheckedOutUserComputerName IsNot Nothing Then

                If CheckedOutUserComputerName <> UserLocalData.ThisComputerMACCPU Then

                    AuditTrailAddEvent("Remove Check-out Flag, wrong owner", "FAILED", RelativePath)
                    Return

                End If
            End If

        End If

        If RelativePath <> String.Empty Then
            ' A leading separator is dropped so that \a\b.doc and a\b.doc encrypt to the same lock
            ' filename.
            If RelativePath.Chars(0) = "\" Or RelativePath.Chars(0) = "/" Then
                'remove the prepending Backslash - if it is here
                RelativePath = RelativePath.Remove(0, 1)
            End If
        End If


        stringToEncrypt = RelativePath
        encryptedFilename = _security.encryptString(stringToEncrypt)


        deleteFile_Dir1 = Path.Combine(CaltaTorDirectory1, ".CaltaTor.Checkout", encryptedFilename)
        deleteFile_Dir1 += FileExtension_CheckOut

        deleteFile_Dir2 = Replace(deleteFile_Dir1, CaltaTorDirectory1, CaltaTorDirectory2)
        deleteFile_Dir3 = Replace(deleteFile_Dir2, CaltaTorDirectory2, CaltaTorDirectory3)

        ' All three are deleted whether or not they exist.
        FAC.FileAccessController_FileDelete(deleteFile_Dir1, Workspace_Current_Index)
        FAC.FileAccessController_FileDelete(deleteFile_Dir2, Workspace_Current_Index)
        FAC.FileAccessController_FileDelete(deleteFile_Dir3, Workspace_Current_Index)

    End Sub


    Public Sub RemoveDirectoryFromCaltaTor()

        Dim RemovingError As Boolean = False
        Dim ErrorsDir As String = String.Empty
        Dim WorkingDir, workingdirectory_relative As String
        Dim SelectedNode As TreeNode = Form_CaltaTor.Tv1.SelectedNode
        workingdirectory_relative = ""

        ' An index of 0 or less means no workspace is loaded.
        If Workspace_Current_Index <= 0 Then

            MsgBox("First load a workspace.")
            AuditTrailAddEvent("Delete Directory, no workspace active", "Failed", "")
            Exit Sub
        End If


        If UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, UserPermission.FolderTree_delete_folder_tree, True, False) = False Then
            Exit Sub
        End If


        If IsNothing(SelectedNode) Then MsgBox("No Directory selected. First select a Directory, then delete.") : Exit Sub

        workingdirectory_relative = SelectedNode.Tag().ToString()


        ' A tag equal to any drive root, compared without case, or a blank tag, is refused.
        ' Deleting either would remove the whole store on a drive.
        If workingdirectory_relative.ToLower = CaltaTorDirectory1.ToLower Or _
              workingdirectory_relative.ToLower = CaltaTorDirectory2.ToLower Or _
             workingdirectory_relative.ToLower = CaltaTorDirectory3.ToLower Or _
             Trim(workingdirectory_relative) = String.Empty Then
            MsgBox("The Root Directory can not be deleted.")
            AuditTrailAddEvent("Delete Root", "Failed", "")
            Exit Sub 'Can not delete root
        End If
        '###############################################################################################
        'Display the warning
        '###############################################################################################
        Dim messageboxText As String = "...\" & workingdirectory_relative

        If MessageBox.Show("Are you sure you want to remove this directory and all its files and folders from CaltaTor?" + vbCrLf + vbCrLf & messageboxText, "CaltaTor - Delete a directory", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Return

        FileWatcher1Stop_()
        FileWatcher2Stop_()
        Form_CaltaTor.Timer_Search.Enabled = False
        Form_CaltaTor.SuperTabControl1.Enabled = False


        InformationPanelUpdate("Deleting: " + messageboxText, True, False, "Part 1", "Deleting...", 3, 3, 3, True, "", False, True, False)

        ' Each drive is deleted in its own Try, so a failing drive does not stop the others.
        ' ErrorsDir collects the failing roots, one per line.
        Try
            WorkingDir = Path.Combine(CaltaTorDirectory1, workingdirectory_relative)
            FAC.FileAccessController_DirectoryDelete(WorkingDir, True, Workspace_Current_Index)
        Catch ex As Exception
            RemovingError = True
            ErrorsDir = CaltaTorDirectory1
        End Try
        InformationPanelUpdate("Deleting: " + messageboxText, True, False, "Part 2", "Deleting...", 2, 3, 3, True, "", False, True, False)
        'Now the second directory in the list

        Try
            WorkingDir = Path.Combine(CaltaTorDirectory2, workingdirectory_relative)
            FAC.FileAccessController_DirectoryDelete(WorkingDir, True, Workspace_Current_Index)
        Catch ex As Exception
            RemovingError = True

            ErrorsDir = ErrorsDir + vbCrLf + CaltaTorDirectory2

        End Try
        InformationPanelUpdate("Deleting: " + messageboxText, True, False, "Part 3", "Deleting...", 1, 3, 3, True, "", False, True, False)


        'Now the third one 
        Try
            WorkingDir = Path.Combine(CaltaTorDirectory3, workingdirectory_relative)
            FAC.FileAccessController_DirectoryDelete(WorkingDir, True, Workspace_Current_Index)
        Catch ex As Exception
            RemovingError = True
            ErrorsDir = ErrorsDir + vbCrLf + CaltaTorDirectory3

        End Try

        ' The path cache is emptied so no cached entry points into the removed folder.
        PathCacheEmpty()
        InformationPanelUpdate("Deleting: " + messageboxText, True, False, "Part 3", "Deleting...", 0, 3, 3, True, "", False, True, False)

        GetFolders(Form_CaltaTor.Tv1.Nodes(0))

        FillListOfCheckedOutDocuments(True)

        GetFiles(String.Empty, True)

        If RemovingError Then
            ' A failure on some drives still counts as a removal, and the audit entry says so.
            AuditTrailAddEvent("Remove Folder", "OK - but drives are offline", workingdirectory_relative)
        Else
            AuditTrailAddEvent("Remove Folder", "OK", workingdirectory_relative)
        End If

        LogFileAddEntry_main("Directory deleted", 1, workingdirectory_relative, CInt(Workspace_Current_Index))

        InformationPanelUpdate("", True, False, "", "", 0, 0, 0, True, "", False, False, False)

        If RemovingError Then
            MessageBox.Show("These drives show errors. To avoid loss of data perform a backup and an analysis now." + vbCrLf + vbCrLf + ErrorsDir, "CaltaTor - Delete a folder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Form_CaltaTor.SuperTabControl1.Enabled = True
        Form_CaltaTor.Timer_Search.Enabled = False
    End Sub


    Public Sub OffloadFilestoWWW()

        'ensure that all the files are unlocked before they can get removed


        If Workspace_Current_Index <= 0 Then
            ' The cursor is reset on every early exit, since the caller may have set a wait
            ' cursor.
            Form_CaltaTor.Cursor = Cursors.Arrow
            MsgBox("First load a workspace.")
            AuditTrailAddEvent("Offload File, no workspace active", "Failed", "")
            Exit Sub
        End If

        If UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, UserPermission.Upload_To_WWW, True, False) = False Then
            Form_CaltaTor.Cursor = Cursors.Arrow
            Exit Sub
        End If

        If Form_CaltaTor.LstFiles.SelectedItems.Count <= 0 Then
            Form_CaltaTor.Cursor = Cursors.Arrow
            MsgBox("No file selected.")
            Exit Sub
        End If

        ' Shown modally; the upload itself is done by Form_upload.
        Form_upload.ShowDialog()

    End Sub

End Module

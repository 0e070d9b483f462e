' Implements the file, folder and workspace operations of the desktop client over three redundant
' storage roots (CaltaTorDirectory1 to 3) plus a local temp working folder, for Windows shares,
' SFTP and the hosted SQL storage. A stored document is a set of snippet files plus a versioned
' XML metadata file; the add, paste, rename and move paths copy these pieces to the three roots
' and then refresh the tree and the file list. Workspace settings are written to an encrypted XML
' file and decrypted again on mount. They are held in the WS_* arrays at a workspace index, which
' every other call reads through Workspace_Current_Index. Re-entrant UI calls are blocked by
' shared Allow* flags (AllowPasteFile, AllowGetFiles, AllowGetFolder, AllowWorkspaceMount,
' AllowWorkspaceActivation), which a method clears on entry and sets again when it is done. Drive
' bullets, speed ratings and the global warning picture come from the same DriveReady probes that
' guard the file operations.
#Region "Imports"
Imports System.Security.Cryptography
Imports CaltaTor.Code_FileOperations_ZIPSplitMerge

#End Region
''' <summary>
''' Every member is a module-level shared member, so the globals it writes, such as the copy/paste
''' memories, the drive paths and the current workspace index, are seen by every caller in the
''' process.
''' </summary>
Public Module Code_FileOperations

#Region "File handling"
#Region "Add a File, Remove a File + redundancy handling"

    ''' <summary>
    ''' Decides what happens when a non-check-in add targets a name that already exists in storage,
    ''' and returns a code to the caller. 0 means no conflict or a check-in. 10 keeps both, with
    ''' NewFilename holding the numbered name. 20 means the existing file was removed so the new one
    ''' can take its place. 30 cancels, and 40 keeps the old file and skips the new one. The user's
    ''' answer is remembered in HandleExistingFiles and reused for later files until ActionActive is
    ''' cleared again, as AddFolder_Entry does at its start.
    ''' </summary>
    Public Function HandleAddRedundantFiles(IamACheckinFile As Boolean, CloudDestinationPathFile As String, ByRef NewFilename As String) As Integer
        Dim Retval As Integer = 99
        Dim CaltaTorType As CaltaTor_FileType = CaltaTor_FileType.File_MetaData

        ' Cleared first so that any result other than 10 leaves the caller with an empty name.
        NewFilename = String.Empty
        ' The name is split into two extensions so a numbered copy keeps both. For
        ' "docs\report.pdf.xyz" this gives destinationpath "docs", ExtOuter ".xyz", ExtOrig ".pdf"
        ' and the base name "report".
        Dim destinationpath As String = IO.Path.GetDirectoryName(CloudDestinationPathFile)
        Dim filename_without_extensions As String = IO.Path.GetFileNameWithoutExtension(CloudDestinationPathFile)
        Dim ExtOuter As String = IO.Path.GetExtension(CloudDestinationPathFile)
        Dim ExtOrig As String = IO.Path.GetExtension(filename_without_extensions)
        Dim filename_without_second_extensions As String = IO.Path.GetFileNameWithoutExtension(filename_without_extensions)

        'Check-in means replace
        If IamACheckinFile = False Then
            'select active option for all consecutive cases
            If HandleExistingFiles.ActionActive = False Then
                ' The prompt appears only while no answer is remembered and only when the target
                ' exists; the answer then applies to every following conflict of the same batch.
                If FileExistsInCaltaTor(CloudDestinationPathFile, CaltaTorType) Then
                    ' Yes keeps the existing file and skips the new one, No overwrites, and Cancel
                    ' stops. This dialog never selects KeepCopy, so that branch below runs only
                    ' when Action was set to KeepCopy somewhere else.
                    Dim FileHandlingDialog As Integer = MessageBox.Show("The destination already has a file named " & vbCrLf & vbCrLf & CloudDestinationPathFile & vbCrLf & vbCrLf & "Would you like to keep existing files?", "CaltaTor - Delete Files?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    ' Set whatever the answer was, so closing the dialog still counts as a
                    ' decision for the rest of the batch.
                    HandleExistingFiles.ActionActive = True
                    Select Case FileHandlingDialog
                        Case DialogResult.Yes
                            HandleExistingFiles.Action = HandleExistingFilesActions.KeepOldIgnoreNew

                        Case DialogResult.No
                            HandleExistingFiles.Action = HandleExistingFilesActions.Overwrite

                        Case DialogResult.Cancel
                            HandleExistingFiles.Action = HandleExistingFilesActions.Cancel
                    End Select
                End If
            End If

            ' This stage also runs right after the prompt, so the first conflicting file is
            ' handled with the answer just given. Existence is checked again because the
            ' remembered action may come from an earlier call where no prompt was shown.
            If HandleExistingFiles.ActionActive = True Then
                If FileExistsInCaltaTor(CloudDestinationPathFile, CaltaTorType) Then
                    Select Case HandleExistingFiles.Action
                        Case HandleExistingFilesActions.KeepCopy
                            ' KeepCopy looks for the first free name by placing a counter before
                            ' both extensions. If "report.pdf.xyz" exists, "report (1).pdf.xyz" is
                            ' tried next, then "report (2).pdf.xyz", and so on.
                            Dim countRed As Int64 = 0
                            Dim countRedMax As Integer = 99
                            Dim FilenameAPPROVED As Boolean = False
                            Dim CloudDestinationPathFileRed As String = CloudDestinationPathFile
                            While (FilenameAPPROVED = True And countRed < countRedMax) = False
                                If FileExistsInCaltaTor(CloudDestinationPathFileRed, CaltaTorType) Then
                                    countRed += 1
                                    CloudDestinationPathFileRed = System.IO.Path.Combine(destinationpath, filename_without_second_extensions & " (" & countRed.ToString & ")" & ExtOrig & ExtOuter)
                                Else
                                    FilenameAPPROVED = True
                                End If
                            End While
                            ' Reaching the limit of 99 switches the remembered action to Cancel,
                            ' so later conflicts in the same batch also return 30 without
                            ' searching.
                            If countRed >= countRedMax Then
                                HandleExistingFiles.Action = HandleExistingFilesActions.Cancel
                                Return 30
                            End If

                            ' Only this path fills NewFilename, with the full numbered path
                            ' rebuilt from destinationpath and both extensions.
                            NewFilename = CloudDestinationPathFileRed
                            Return 10
                        Case HandleExistingFilesActions.KeepOldIgnoreNew
                            Return 40
                        Case HandleExistingFilesActions.Overwrite
                            ' Overwrite deletes the stored file first and returns 20, leaving the
                            ' caller to add the new file under the original name.
                            RemoveFilesFromCaltaTor(False, CloudDestinationPathFile, False)
                            Return 20
                        Case HandleExistingFilesActions.Cancel
                            Return 30
                        Case Else
                    End Select

                End If
            End If
        End If
        ' Reached for check-in files, for targets that do not exist yet, and for any action value
        ' that none of the cases handles.
        Return 0
    End Function
    ''' <summary>
    ''' Reports whether a stored file exists by asking the file-level consistency check whether all
    ''' its snippets are present. The list of missing pieces, the directory name and the count are
    ''' discarded, so only the Boolean result matters here.
    ''' </summary>
    Public Function FileExistsInCaltaTor(relPathFile As String, FileType As CaltaTor_FileType) As Boolean
        Dim missingActive As Boolean
        Dim missingCount As Long
        Dim missings As New List(Of String)
        Dim CaltaTordocument_File_Dirname As String = String.Empty
        Dim ReturnValue As Boolean
        ' A blank or whitespace-only path is answered with False without touching storage.
        If Trim(relPathFile) = String.Empty Then Return False
        missings.Clear()
        ReturnValue = ConsistencyCheckFileLevel_ExistAllSnippets(relPathFile, FileType, missings, missingActive, CaltaTordocument_File_Dirname, missingCount, False)
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Copies one temporary snippet file to one storage location and reports the measured
    ''' throughput in fkBsec, in kilobytes per second. Returns False for a blank CaltaTor directory
    ''' or a target path over 260 characters.
    ''' </summary>
    Public Function DistributeSnippetsToCloudDrive(CaltaTorDirectory As String, TargetDirectoryRelative As String, FileName As String,
                                                   RAIDExtension As String, FileSnippet_temp As String,
                                                   hideflag As Boolean, IamACheckinFile As Boolean,
                                                   ByRef fkBsec As Double, workspaceindex As Integer,
                                                   FileType As CaltaTor_FileType,
                                                   ServerNumber As Integer) As Boolean
        Dim CloudSnippetsDirectory_Target As String = Nothing
        Dim CloudSnippetsPathFile_Target As String = Nothing
        Dim DurationTotal As Int64
        Dim EmptyString As String = Nothing
        Dim workstring As String = Nothing
        ' Without this guard Path.Combine would yield a path relative to the process working
        ' folder instead of a storage root.
        If Trim(CaltaTorDirectory) = String.Empty Then Return False

        'e.g. ..\data\sftp\

        CloudSnippetsPathFile_Target = CloudDestinationPathFile(CaltaTorDirectory, TargetDirectoryRelative, FileName, RAIDExtension)
        CloudSnippetsDirectory_Target = IO.Path.Combine(CaltaTorDirectory, TargetDirectoryRelative)

        'Delete File on Drive X if existing
        FAC.FileAccessController_FileDelete(CloudSnippetsPathFile_Target, workspaceindex)

        ' The old target has already been deleted above, even when this check then rejects the
        ' path. 260 characters is the classic Windows MAX_PATH limit.
        If CloudSnippetsPathFile_Target.Length <= 260 Then
            FAC.FileAccessController_DirectoryCreate(CloudSnippetsDirectory_Target, workspaceindex)
            Dim FileInfoTemp As New IO.FileInfo(FileSnippet_temp)
            ' The size is read from the local temp snippet before the transfer, because the
            ' throughput below is based on it.
            Dim sizeSnippetInByte As Int64 = FileInfoTemp.Length
            ' The stopwatch brackets only the transfer call, not the delete or the folder creation
            ' above.
            Dim currentTime As Stopwatch = Stopwatch.StartNew

            ' The SFTP branch hands the file to the SFTP upload helper for the given server
            ' number; the other branches copy through the file access controller for this
            ' workspace index.
            Select Case Workspace.WS_FileSystemType(workspaceindex)
                Case FileSystemCommandType.SFTP And FileType = CaltaTor_FileType.UserData
                    Code_SyncLocalSFTP.Thread_UploadFile_SFTP(workspaceindex, ServerNumber, FileSnippet_temp, CloudSnippetsPathFile_Target, False)
                Case FileSystemCommandType.CaltaTorSQL And FileType = CaltaTor_FileType.UserData
                    FAC.FileAccessController_FileCopy(FileSnippet_temp, CloudSnippetsPathFile_Target, workspaceindex)
                Case Else
                    FAC.FileAccessController_FileCopy(FileSnippet_temp, CloudSnippetsPathFile_Target, workspaceindex)
            End Select
            currentTime.Stop()
            DurationTotal = currentTime.Elapsed.TotalMilliseconds
            ' Throughput in kilobytes per second is bytes, divided by elapsed seconds, divided by
            ' 1024. For example, 2,048,000 bytes in 500 ms gives 2,048,000 / 0.5 / 1024 = 4000.
            ' DurationTotal is an Int64, so the elapsed time is rounded to whole milliseconds
            ' first.
            fkBsec = (sizeSnippetInByte * 1) / (DurationTotal / 1000) / 1024
            Return True
        Else
            ' An over-long target is only logged to the audit trail; the caller learns about it
            ' from the False result.
            AuditTrailAddEvent("Check-in Snippet", "Failed - Filename too long", CloudSnippetsPathFile_Target)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds CaltaTorDirectory\TargetDirectoryRelative\SourceFile + RAIDExtension.
    ''' </summary>
    Private Function CloudDestinationPathFile(CaltaTorDirectory As String, TargetDirectoryRelative As String, SourceFile As String, RAIDExtension As String) As String
        'TargetDirectoryRelative: SMB - CaltaTorDirectory NOT in cloud-module (only Directory) TargetDirectory includes CaltaTorDirectory
        'TargetDirectoryRelative: SFTP - CaltaTorDirectory not included (only Directory)

        If TargetDirectoryRelative <> "" Then
            ' Path.Combine discards every earlier argument once a later one is rooted. Without
            ' this strip, "D:\Store", "\docs" and "a.txt.r1" would combine to "\docs\a.txt.r1".
            ' The empty check avoids indexing into an empty string.
            If TargetDirectoryRelative(0) = "\" Then TargetDirectoryRelative = TargetDirectoryRelative.Remove(0, 1)
        End If
        ' SourceFile and RAIDExtension are concatenated rather than combined, so the extension has
        ' to carry its own leading dot if one is wanted.
        Dim CloudSnippetsPathFile_Target As String = IO.Path.Combine(CaltaTorDirectory, TargetDirectoryRelative, SourceFile + RAIDExtension)

        Return CloudSnippetsPathFile_Target
    End Function

#End Region

#Region "Get File Listings, Get&Set DriveStats, Current user management"

    ''' <summary>
    ''' Returns every file below initial that matches the pattern. For SFTP storage it walks the
    ''' folders with an explicit stack. For all other storage it relies on one recursive listing
    ''' from the file access controller, and returns an empty list when that listing gives Nothing.
    ''' </summary>
    Public Function GetFilesRecursive(initial As String, FileSearchPattern As String) As List(Of String)
        Dim retval As New List(Of String)
        Dim homepath As String = initial
        ' The storage type is determined once, from the start path, and picks the branch. The
        ' listings below always use the current workspace index.
        Dim filesystemcommandtype As FileSystemCommandType = FAC.GetStorageTypeAndNicePath(homepath, Nothing, Workspace.Workspace_Current_Index)
        'Select filesystemtype

        Select Case filesystemcommandtype

            Case FileSystemCommandType.SFTP
                ' Depth-first walk: each popped folder is listed, its files are collected and its
                ' subfolders are pushed, so deeper folders are handled before siblings that were
                ' pushed earlier.
                Dim SFTP_stack As New Stack(Of String)
                Dim RunningLoop As String
                SFTP_stack.Push(initial)
                'use the stack to do DEPTH search
                retval.Clear()
                While SFTP_stack.Count > 0
                    RunningLoop = SFTP_stack.Pop
                    Dim SFTP_files() As String
                    Dim SFTP_directories() As String
                    ' Any failure while listing one folder is swallowed and the walk continues
                    ' with the next stacked folder, so an unreadable folder only loses its own
                    ' entries.
                    Try
                        SFTP_files = FAC.FileAccessController_DirectoryGetFiles(RunningLoop, FileSearchPattern, IO.SearchOption.AllDirectories, Workspace.Workspace_Current_Index)
                        'process the root files,
                        If Not IsNothing(SFTP_files) Then
                            For Each entry As String In SFTP_files
                                ' Each listed entry is joined to the folder being visited to form
                                ' the returned path.
                                retval.Add(IO.Path.Combine(RunningLoop, entry))
                            Next
                        End If
                        SFTP_directories = FAC.FileAccessController_DirectoryGetDirectories(RunningLoop, "*", IO.SearchOption.AllDirectories, Workspace.Workspace_Current_Index)
                        If Not IsNothing(SFTP_directories) Then
                            'add directories to stack
                            For Each entry As String In SFTP_directories
                                If filesystemcommandtype = FileSystemCommandType.SFTP Then
                                    ' Subfolder entries are joined to initial, not to RunningLoop.
                                    ' The Else branch cannot run here because this Case already
                                    ' requires SFTP.
                                    entry = IO.Path.Combine(initial, entry)
                                    SFTP_stack.Push(entry)
                                Else
                                    SFTP_stack.Push(entry)
                                End If

                            Next
                        End If
                    Catch ex As Exception
                    End Try
                End While
                ' Distinct drops any path reported more than once during the walk, keeping the
                ' order of first occurrence.
                retval = retval.Distinct.ToList
                Return retval
            Case Else
                Dim sourcefiles() As String
                sourcefiles = FAC.FileAccessController_DirectoryGetFiles(initial, FileSearchPattern, IO.SearchOption.AllDirectories, Workspace.Workspace_Current_Index)
                ' A Nothing listing is turned into an empty list, so callers can always iterate
                ' the result.
                If sourcefiles Is Nothing Then
                    retval.Clear()
                    Return retval
                Else
                    Return sourcefiles.ToList
                End If
        End Select
    End Function

    ''' <summary>
    ''' Produces two names for a checked-out document. One is readable and sits under
    ''' CaltaTorDirectory1. The other uses the encrypted relative path as its file name and sits in
    ''' the ".CaltaTor.Checkout" folder.
    ''' </summary>
    Public Sub GenerateCheckOutFileName(relDocumentPathFilename As String, ByRef returnPathFileKlartext As String, ByRef returnPathFileEncrypted As String)
        Dim Sec As New Security()
        If relDocumentPathFilename <> String.Empty Then
            ' This is the same rooted-path guard as in CloudDestinationPathFile, so Path.Combine
            ' keeps CaltaTorDirectory1.
            If relDocumentPathFilename(0) = "\" Then relDocumentPathFilename = relDocumentPathFilename.Remove(0, 1)
        End If
        returnPathFileKlartext = IO.Path.Combine(CaltaTorDirectory1, relDocumentPathFilename & FileExtension_CheckOut)
        ' The encrypted name is taken from the path after the leading backslash has been stripped,
        ' so "\a\b.txt" and "a\b.txt" map to the same checkout file.
        Dim encryptedName As String = Sec.encryptString(relDocumentPathFilename)
        ' Both results get FileExtension_CheckOut; they differ only in folder and base name.
        returnPathFileEncrypted = IO.Path.Combine(CaltaTorDirectory1, ".CaltaTor.Checkout", encryptedName & FileExtension_CheckOut)
    End Sub


#Region "File Operations: Verify, Copy, Paste, Add, Rename, Move, ..."

    ''' <summary>
    ''' Returns the SHA-256 of a local file as 64 upper-case hex characters. A one-entry cache is
    ''' keyed only by the file name, so a second call for the same name returns the earlier hash
    ''' without reading the file again, even if the content changed in between.
    ''' </summary>
    Public Function ChecksumCalculate(fn As String) As String
        Dim returnvalue As String
        'If file is same as before, use the cache
        If CheckSum_FilenameCache = fn Then Return CheckSum_ChecksumCache

        'SMB calculation only here.
        Try
            Using stream As System.IO.FileStream = System.IO.File.OpenRead(fn)
                Dim sha As New SHA256Managed()
                Dim arrHash As Byte()
                ' ComputeHash reads the whole stream, and the Using block closes the file even if
                ' hashing throws.
                arrHash = sha.ComputeHash(stream)
                CheckSum_FilenameCache = fn
                ' BitConverter produces dash-separated pairs such as "AB-01"; removing the dashes
                ' leaves a plain hex string, for example "AB01".
                CheckSum_ChecksumCache = System.BitConverter.ToString(arrHash).Replace("-", "")
                returnvalue = CheckSum_ChecksumCache
            End Using
        Catch ex As Exception
            ' On any error the result is the text "-1", because the Integer is converted to the
            ' String return type. The cache keeps its previous entry.
            returnvalue = -1
        End Try
        Return returnvalue

    End Function

    Public Function ChecksumRead(Pathfile As String) As Boolean
        Dim readChecksum As Boolean = False
        Return readChecksum
    End Function

    Public Function ChecksumWrite(SourcePathfile As String, TargetPath As String, workspaceindex As Integer, threadAndForgetWhenSFTP As Boolean, ServerNumber As Integer) As Boolean
        Return True
    End Function

#Region "File copy/ paste"
    ''' <summary>
    ''' Remembers the active folder's relative path in DirectoryCopyPasteMemory for a later
    ''' DirectoryMove, which reads it and clears it.
    ''' </summary>
    Public Function DirectoryCopy() As String
        DirectoryCopyPasteMemory = String.Empty
        Dim ActiveFolderRel As String = GetActiveRelativePath()
        DirectoryCopyPasteMemory = ActiveFolderRel
        Return FileCopyPasteMemory
    End Function
    ''' <summary>
    ''' Remembers the relative path of the single selected file in FileCopyPasteMemory and returns
    ''' it. The result is empty when zero or several items are selected or when no item has focus.
    ''' </summary>
    Public Function FileCopy() As String
        Dim FileActiveRel As String
        FileCopyPasteMemory = String.Empty

        If Form_CaltaTor.LstFiles.SelectedItems.Count > 1 Or Form_CaltaTor.LstFiles.SelectedItems.Count = 0 Then Return String.Empty
        If IsNothing(Form_CaltaTor.LstFiles.FocusedItem) Then Return FileCopyPasteMemory

        ' The loop body runs exactly once.
        For i = 0 To 0
            Dim ActiveFolderRel As String = GetActiveRelativePath()
            ' The file name comes from the ActiveDirectoryFile text box, not from the list item,
            ' and is joined to the active folder to form the relative path.
            Dim filename As String = IO.Path.GetFileName(Form_CaltaTor.ActiveDirectoryFile.Text)
            FileActiveRel = IO.Path.Combine(ActiveFolderRel, filename)
            FileCopyPasteMemory = FileActiveRel
        Next
        Return FileCopyPasteMemory
    End Function

    ''' <summary>
    ''' Copies the single selected file into its own folder. FileCopy stores the path and
    ''' FilePasteWrapper pastes into the active folder, where the numbering gives the copy a new
    ''' name.
    ''' </summary>
    Public Sub FileDuplicate()
        If Form_CaltaTor.LstFiles.SelectedItems.Count > 1 Or Form_CaltaTor.LstFiles.SelectedItems.Count = 0 Then Return
        FileCopy()
        FilePasteWrapper(String.Empty, Workspace.Workspace_Current_Index)
    End Sub

    ''' <summary>
    ''' Pastes the file held in FileCopyPasteMemory into the active folder. It reads the source
    ''' metadata to find the newest stored content and copies that content's snippets through
    ''' FilePaste. It then writes a fresh metadata file for the copy that points at the copied
    ''' content, with a numbered name if the plain name is taken. Returns True only when both the
    ''' content copy and the metadata write succeed.
    ''' </summary>
    Public Function FilePasteWrapper(newFileName As String, workspaceID As Integer) As Boolean
        Dim FilenameSpecified As Boolean = False
        Dim FilenameApproved As Boolean = False
        Dim retval As Boolean = False
        Dim filenameapproved_rel As String = String.Empty

        ' AllowPasteFile works as a re-entrancy token: a paste started while another is running
        ' returns False at once, and every exit path below sets the token back to True.
        If AllowPasteFile = False Then Return False
        AllowPasteFile = False

        Dim istargetok As Boolean = False

        Dim droptargetRel As String = GetActiveRelativePath()
        Dim SourceToMove_Abspath As String
        Dim dummyBool As Boolean

        SourceToMove_Abspath = FileCopyPasteMemory
        ' A checked-out source is refused with a message and an audit entry, and the paste token
        ' is released before returning.
        If IsDocumentCheckedOut(SourceToMove_Abspath, dummyBool) Then
            MessageBox.Show("The document is checked-out. First checkin documents, then paste again.", "CaltaTor - Copy/Paste a File", MessageBoxButtons.OK, MessageBoxIcon.Information)
            AuditTrailAddEvent("Copy/Paste File - Document is checked-out", "Failed", SourceToMove_Abspath)
            AllowPasteFile = True
            Return False
        End If
        ' All three drives and the temp folder must answer before any copying starts.
        If AllDrivesReady_FastVersion() = False Then
            MessageBox.Show("Some Drive(s) are offline. Make sure all Drives are online before you perform File operations. Perform a Backup now.", "CaltaTor - Copy/Paste a File", MessageBoxButtons.OK, MessageBoxIcon.Information)
            AuditTrailAddEvent("Copy/Paste File - Drives are offline", "Failed", SourceToMove_Abspath)
            AllowPasteFile = True
            Return False
        End If

        If FileCopyPasteMemory <> String.Empty Then
            Dim LatestReadFilename As String = String.Empty
            Dim tempMetadata As New Xml.XmlDocument
            ' LatestReadFilename receives the FilenameOfDocument of the last metadata entry, which
            ' is the random name of the newest stored content.
            istargetok = Metadata_Read(SourceToMove_Abspath, False, LatestReadFilename, tempMetadata)
            Dim DirectoryNameFiletoMove As String = IO.Path.GetDirectoryName(SourceToMove_Abspath)
            ' The content file sits in the same relative folder as its metadata, so its path is
            ' the source folder joined with that random name.
            Dim FileToMove_targetpath As String = IO.Path.Combine(DirectoryNameFiletoMove, LatestReadFilename)
            ' Copies the content snippets into the target folder. filenameapproved_rel returns the
            ' name actually used, which carries a " (n)" suffix when the random name is already
            ' taken there.
            FilenameApproved = FilePaste(FileToMove_targetpath, droptargetRel, "", CaltaTor_FileType.File_ContentData, filenameapproved_rel)

            'changed?
            If filenameapproved_rel.ToLower <> LatestReadFilename.ToLower Then LatestReadFilename = filenameapproved_rel
            istargetok = False

            If FilenameApproved = True Then
                Dim DocumentFilenameLocaltemp As String = IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, droptargetRel)
                ' With no previous document passed, Metadata_Write_lowlevel starts a fresh
                ' history: one entry, version 1, owned by the local user.
                tempMetadata = Nothing
                Dim sourcefilename As String = IO.Path.GetFileName(SourceToMove_Abspath)
                ' The new metadata name starts from newFileName, or from the source name when that
                ' is empty. It is numbered until no metadata file of that name exists in the
                ' target folder on the first root; "a.txt" stays "a.txt" or becomes "a (2).txt".
                newFileName = RandomFileNameFunctionCount(sourcefilename, newFileName, IO.Path.Combine(CaltaTorDirectory1, droptargetRel))
                Dim tempMetadatafilenamePath As String = IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, droptargetRel, newFileName)
                Dim tmpMeta As Xml.XmlDocument = Nothing
                ' The metadata is written into the local temp mirror first, so its folder has to
                ' exist there.
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(tempMetadatafilenamePath))
                FilenameSpecified = Metadata_Write_lowlevel(tempMetadatafilenamePath, tmpMeta, LatestReadFilename, DocumentFilenameLocaltemp, False, False, workspaceID)
            End If
            If FilenameSpecified = True And FilenameApproved = True Then
                AuditTrailAddEvent("Copy/Paste File", "OK", FileCopyPasteMemory)
            Else
                AuditTrailAddEvent("Copy/Paste File", "Failed", FileCopyPasteMemory)
            End If
            ' The target folder's file list is reloaded with a forced cache update so the copy
            ' appears at once.
            GetFiles(droptargetRel, True)
        Else
            AllowPasteFile = True
            Return False
        End If
        LogFileAddEntry_main("File paste", 1, FileCopyPasteMemory, Workspace.Workspace_Current_Index)

        AllowPasteFile = True

        ' Both flags must be True. A failed content copy skips the metadata write and leaves
        ' FilenameSpecified False.
        retval = FilenameSpecified And FilenameApproved
        Return retval
    End Function
    ''' <summary>
    ''' Copies one stored file's snippets from its folder to TargetLocationPath on all three storage
    ''' roots, under a name that is free there, and returns that name in filenameApproved. FileType
    ''' selects the snippet extensions, so the same routine copies content (File_ContentData) or
    ''' metadata (File_MetaData). The source must pass a file-level consistency check first. False
    ''' is returned for an unusable temp folder, a blank name, a failed check, or when no free name
    ''' was settled.
    ''' </summary>
    Public Function FilePaste(SourceLocationPathFile As String, TargetLocationPath As String, NewFileName As String, FileType As CaltaTor_FileType, ByRef filenameApproved As String) As Boolean
        Dim NewFilenameIsSpecified As Boolean
        Dim extensions As String
        Dim Max_numberOfRedundantFilenames As Integer = 1000
        filenameApproved = String.Empty

        Dim Metadata As New Xml.XmlDocument

        ' The temp working folder must be usable, even though the copies below go directly between
        ' storage roots.
        If Not SetUpTemporaryWorkingDirectory(False, False) Then
            AuditTrailAddEvent("File Paste, \temp not accessible", "Failed", "")
            Return False
        End If

        ' Extension(FileType, n) gives the extension of snippet n for this file type; the code
        ' below handles three snippets per stored file.
        Dim ExtSnippet1 As String = Extension(FileType, 1)
        Dim ExtSnippet2 As String = Extension(FileType, 2)
        Dim ExtSnippet3 As String = Extension(FileType, 3)

        Dim SourceFilename As String = IO.Path.GetFileName(SourceLocationPathFile)
        If Trim(SourceFilename) = String.Empty Then Return False
        ' SourceLocationPathFile is relative to the storage roots, and its folder part is combined
        ' with each root below.
        Dim RelPathFileToMove As String = IO.Path.GetDirectoryName(SourceLocationPathFile)
        Dim RelPathFileToMove_Caltator1 As String = IO.Path.Combine(GlobalVariables.CaltaTorDirectory1, RelPathFileToMove)
        Dim RelPathFileToMove_Caltator2 As String = IO.Path.Combine(GlobalVariables.CaltaTorDirectory2, RelPathFileToMove)
        Dim RelPathFileToMove_Caltator3 As String = IO.Path.Combine(GlobalVariables.CaltaTorDirectory3, RelPathFileToMove)

        Dim TargetPath_CaltaTor1 As String = IO.Path.Combine(GlobalVariables.CaltaTorDirectory1, TargetLocationPath)
        Dim TargetPath_CaltaTor2 As String = IO.Path.Combine(GlobalVariables.CaltaTorDirectory2, TargetLocationPath)
        Dim TargetPath_CaltaTor3 As String = IO.Path.Combine(GlobalVariables.CaltaTorDirectory3, TargetLocationPath)

        'Consistency check
        Dim missings As New List(Of String)
        ' Only this one file is checked (GivenFileonly). A failure stops before anything is copied
        ' and asks the user to run a full check.
        If ConsistencyCheckFileLevel_Main(System.IO.Path.Combine(RelPathFileToMove, SourceFilename), False, FileType, ConsistencyCheckAction.GivenFileonly, False, False, False, False, False, False, missings, Metadata, False) = False Then
            MsgBox("Consistency Check Failed. Action aborted. To avoid loss of data, run a consistency check first.")
            AuditTrailAddEvent("File copy/paste/rename - Consistency Check", "Failed", System.IO.Path.Combine(RelPathFileToMove_Caltator1, SourceFilename))
            Return False
        End If

        NewFilenameIsSpecified = False
        Dim countRed As Integer = 1
        Dim filename_without_extensions As String
        ' Numbering starts from NewFileName when one is given, otherwise from the source name, and
        ' the extension always stays at the end.
        If NewFileName = String.Empty Then
            extensions = IO.Path.GetExtension(SourceFilename)
            filename_without_extensions = IO.Path.GetFileNameWithoutExtension(SourceFilename)
            filenameApproved = SourceFilename

        Else
            extensions = IO.Path.GetExtension(NewFileName)
            filename_without_extensions = IO.Path.GetFileNameWithoutExtension(NewFileName)
            filenameApproved = NewFileName
        End If

        ' The first candidate is the plain name. When its first snippet already exists on root 1,
        ' the counter moves to 2, so "plan.docx" becomes "plan (2).docx", then "plan (3).docx".
        ' Only root 1 and snippet 1 are checked; the other roots are not consulted for the name.
        While (NewFilenameIsSpecified = True And countRed < Max_numberOfRedundantFilenames) = False
            If FAC.FileAccessController_FileExists(System.IO.Path.Combine(TargetPath_CaltaTor1, filenameApproved & ExtSnippet1), False, Workspace.Workspace_Current_Index) Then
                countRed += 1
                filenameApproved = filename_without_extensions & " (" & countRed.ToString & ")" & extensions
            Else
                NewFilenameIsSpecified = True
            End If
        End While
        If NewFilenameIsSpecified = True And countRed < Max_numberOfRedundantFilenames Then
            ' Snippets are spread so that each root holds two of the three: root 1 gets snippets 1
            ' and 2, root 2 gets 1 and 3, and root 3 gets 2 and 3. Each snippet therefore sits on
            ' two roots, and any two roots together still hold all three.
            FAC.FileAccessController_FileCopy(System.IO.Path.Combine(RelPathFileToMove_Caltator1, SourceFilename & ExtSnippet1),
                                              System.IO.Path.Combine(TargetPath_CaltaTor1, filenameApproved & ExtSnippet1), Workspace.Workspace_Current_Index)
            FAC.FileAccessController_FileCopy(System.IO.Path.Combine(RelPathFileToMove_Caltator1, SourceFilename & ExtSnippet2),
                                              System.IO.Path.Combine(TargetPath_CaltaTor1, filenameApproved & ExtSnippet2), Workspace.Workspace_Current_Index)

            FAC.FileAccessController_FileCopy(System.IO.Path.Combine(RelPathFileToMove_Caltator2, SourceFilename & ExtSnippet1),
                                              System.IO.Path.Combine(TargetPath_CaltaTor2, filenameApproved & ExtSnippet1), Workspace.Workspace_Current_Index)
            FAC.FileAccessController_FileCopy(System.IO.Path.Combine(RelPathFileToMove_Caltator2, SourceFilename & ExtSnippet3),
                                              System.IO.Path.Combine(TargetPath_CaltaTor2, filenameApproved & ExtSnippet3), Workspace.Workspace_Current_Index)

            FAC.FileAccessController_FileCopy(System.IO.Path.Combine(RelPathFileToMove_Caltator3, SourceFilename & ExtSnippet2),
                                              System.IO.Path.Combine(TargetPath_CaltaTor3, filenameApproved & ExtSnippet2), Workspace.Workspace_Current_Index)
            FAC.FileAccessController_FileCopy(System.IO.Path.Combine(RelPathFileToMove_Caltator3, SourceFilename & ExtSnippet3),
                                              System.IO.Path.Combine(TargetPath_CaltaTor3, filenameApproved & ExtSnippet3), Workspace.Workspace_Current_Index)
        Else
            'Error
            Return False
        End If
        ' True means the six copy calls were issued; their individual results are not read here.
        Return True
    End Function

#End Region
#Region "File & Directory rename/ move"
    ''' <summary>
    ''' Returns True for names that contain any of \ / : * ? " &lt; &gt; # | or that begin with a
    ''' dot. An empty string passes as valid.
    ''' </summary>
    Private Function StringContainsBadCharacter(str As String) As Boolean
        Dim retVal As String
        If str.Contains("\") Or
            str.Contains("/") Or
            str.Contains(":") Or
            str.Contains("*") Or
            str.Contains("?") Or
            str.Contains("""") Or
            str.Contains(">") Or
            str.Contains("<") Or
            str.Contains("#") Or
            str.Contains("|") Then
            retVal = True
        Else
            retVal = False
        End If
        If Left(str, 1) = "." Then
            retVal = True
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' Renames the single selected file within its folder. After checking the checkout state and
    ''' four permissions, it asks for a new name until one is valid and unused. It then copies the
    ''' stored file under that name with FilePaste and removes the old entry only when the copy
    ''' succeeded.
    ''' </summary>
    Public Function FileRename() As Boolean
        Dim oldFileName As String
        Dim newFileName As String = String.Empty
        Dim AbsoluteFilepathSourceFile As String


        ' FileCopy supplies the relative path of the selected file and also leaves it in
        ' FileCopyPasteMemory; the path is empty unless exactly one file is selected.
        AbsoluteFilepathSourceFile = FileCopy()


        'Begin user Checks' return if condition is not met

        'Check if document is checked-out // if yes, return
        If StatusFileCheckedOut(AbsoluteFilepathSourceFile) <> String.Empty Then
            MessageBox.Show("The Document is checked out and can not be renamed. Check-in the document and try again.", "CaltaTor - Document rename", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AuditTrailAddEvent("Rename File", "Failed - File checked-out ", AbsoluteFilepathSourceFile)
            Return False
        End If

        ' All four permissions are checked because the rename is carried out as an add of the new
        ' entry plus a removal of the old one.
        If UserPermissions_helper_confirmpermission(LocalUser, UserPermission.FileOp_Overwrite_delete_file, True, False) = False Then Return False
        If UserPermissions_helper_confirmpermission(LocalUser, UserPermission.EditFile_checkin_new_version, True, True) = False Then Return False
        If UserPermissions_helper_confirmpermission(LocalUser, UserPermission.FileOp_file_add, True, True) = False Then Return False
        If UserPermissions_helper_confirmpermission(LocalUser, UserPermission.FileOp_file_remove, True, True) = False Then Return False

        If AbsoluteFilepathSourceFile <> String.Empty Then
            oldFileName = System.IO.Path.GetFileName(AbsoluteFilepathSourceFile)
            Dim oldDirectoryName As String = System.IO.Path.GetDirectoryName(AbsoluteFilepathSourceFile)
            Dim uniquename As Boolean = False

            'Get new filename
            Do
                ' InputBox returns an empty string on Cancel, which ends the rename in the same
                ' way as entering the unchanged name. Names that differ only in case count as
                ' unchanged.
                newFileName = InputBox("Enter the new Filename", "CaltaTor - File rename", oldFileName)
                'Check if new filename is equal to old filename // if yes, return
                If newFileName.ToLower = oldFileName.ToLower Or newFileName = String.Empty Then Return False
                If StringContainsBadCharacter(newFileName) = True Then
                    MsgBox("A file name can't contain these characters: \/:*?""<>|#", , "CaltaTor - Rename a File")
                Else
                    'Check if new filename is valid // if yes, continue, else return
                    Dim filePath As String = System.IO.Path.Combine(oldDirectoryName, newFileName)
                    ' Uniqueness is checked against the stored metadata in the same folder, not
                    ' against the local disk.
                    If FileExistsInCaltaTor(filePath, CaltaTor_FileType.File_MetaData) = False Then
                        uniquename = True
                    Else
                        MsgBox("This Filename exists already. Try again." + vbCrLf + vbCrLf + newFileName, , "CaltaTor - Rename a File")
                        AuditTrailAddEvent("File rename", "Failed", filePath)
                    End If
                End If
            Loop While (uniquename = False)

            Dim filenameApprovedrel As String = String.Empty
            ' With File_MetaData, FilePaste copies the snippets whose extensions Extension gives
            ' for metadata under the new name. The content that the metadata refers to keeps its
            ' random name.
            Dim retval As Boolean = FilePaste(AbsoluteFilepathSourceFile, oldDirectoryName, newFileName, CaltaTor_FileType.File_MetaData, filenameApprovedrel)
            'filenameapprove remembers the filename

            If retval = True Then
                ' The old entry is removed only after the new one exists, so a failed copy leaves
                ' the original in place.
                If RemoveFilesFromCaltaTor(False, AbsoluteFilepathSourceFile, True) = True Then
                    AuditTrailAddEvent("Rename File", "OK", oldFileName & " -> " & newFileName)
                Else
                    AuditTrailAddEvent("Rename File", "Failed", oldFileName & " -> " & newFileName)
                End If
            End If
        End If
        ' Forces the consolidated file list cache to be rebuilt on the next listing, whatever the
        ' outcome of the rename.
        CacheConsolidatedFileList.GlobalForceCacheUpdate = True

        LogFileAddEntry_main("File rename FROM", 1, AbsoluteFilepathSourceFile, Workspace.Workspace_Current_Index)
        LogFileAddEntry_main("File rename TO", 1, ".../" & newFileName, Workspace.Workspace_Current_Index)
        Return True
    End Function

    ''' <summary>
    ''' Renames the active folder on all three storage roots. The new name is requested until it is
    ''' valid, different, and reported absent by the storage. The rename counts as successful only
    ''' when all three root renames report success. The tree is rebuilt from the root and zoomed to
    ''' the new path in either case.
    ''' </summary>
    Public Function DirectoryRename() As Boolean
        Dim ReturnDirExists As Integer
        Dim ReturnDriveBroken As Boolean
        Dim newFileNamePath As String = String.Empty
        Dim newFileName As String = String.Empty
        Dim uniquename As Boolean
        Dim TotalSucess As Boolean = False

        'Dialog to stop folder rename
        If UserPermissions_helper_confirmpermission(LocalUser, UserPermission.FolderTree_delete_folder_tree, True, False) = False Then Return False
        ' Removing entries is also required, because the old folder name disappears from storage.
        If UserPermissions_helper_confirmpermission(LocalUser, UserPermission.FileOp_file_remove, True, True) = False Then Return False

        'If there are documents checked out STOP action
        If Form_CaltaTor.ListView_CheckOutDocuments.Items.Count > 0 Then
            ' Any checked-out document anywhere blocks the rename. The OK dialog never returns
            ' None, so this path always returns False after the message.
            If MessageBox.Show("Some documents are checked-out. Check-in all Documents first, then try again. ", "CaltaTor - Folder rename", MessageBoxButtons.OK, MessageBoxIcon.Information) <> DialogResult.None Then Return False
        End If


        'nothing selected
        Dim directoryAbs As String = GetActiveRelativePath()
        If Trim(directoryAbs) = String.Empty Then
            ' The root folder has an empty relative path; the message is shown and False is
            ' returned.
            If MessageBox.Show("The root folder can not be renamed ", "CaltaTor - Folder rename", MessageBoxButtons.OK, MessageBoxIcon.Information) <> DialogResult.None Then Return False
        End If

        'Get name of old folder
        Dim directoryNameOld As String = New IO.DirectoryInfo(directoryAbs).Name
        ' newPathFolder is the parent part of the relative path, including its trailing separator.
        ' For "Projects\Old" the old name is "Old" and newPathFolder is "Projects\", so entering
        ' "New" gives "Projects\New".
        Dim newPathFolder As String = Left(directoryAbs, directoryAbs.Length - directoryNameOld.Length)

        'Store new FolderName in String newFileName and
        'Store (newFolderNamePath = oldPath + new Filename ) in newFileNamePath
        If Not directoryAbs = String.Empty Then
            uniquename = False
            Do
                ' The prompt repeats after bad characters, an existing name, or drives that are
                ' not ready. Cancel returns an empty string, which ends the rename in the check
                ' below.
                newFileName = InputBox("Enter the new folder name", "CaltaTor - Folder rename", directoryNameOld)


                newFileName = Trim(newFileName)

                If StringContainsBadCharacter(newFileName) = True Then
                    MsgBox("A folder name can't contain these characters: \/:*?""<>|#", , "CaltaTor - Rename a Folder")
                Else
                    newFileNamePath = System.IO.Path.Combine(newPathFolder, newFileName)
                    newFileName = Trim(newFileName)
                    'Check if new filename is equal to old filename // if yes, return
                    If newFileNamePath.ToLower = directoryAbs.ToLower Or newFileNamePath = String.Empty Or newFileName = String.Empty Then Return False

                    ' A result of 0 with no broken drive means the name is free in storage; any
                    ' other value is treated as taken.
                    ReturnDirExists = FAC.FileAccessController_DirectoryExistsInCaltaTor(newFileNamePath, Workspace.Workspace_Current_Index, ReturnDriveBroken)
                    If ReturnDirExists = 0 And ReturnDriveBroken = False Then
                        uniquename = True
                    Else
                        If ReturnDriveBroken = True Then
                            MsgBox("Drives are not ready. Try again.", , "CaltaTor - Rename a Folder, drives are not ready")
                        Else
                            MsgBox("This folder name exists already. Try again." + vbCrLf + vbCrLf + newFileName, , "CaltaTor - Rename a Folder")
                        End If
                    End If
                End If
            Loop While (uniquename = False)

            'Begin folder move
            Dim DirectoryToMove_Abspath As String
            Dim newFolderNamePath As String

            ' The same relative rename is applied to each root in turn. A failure on one root does
            ' not stop the others; the combined result below reports whether all three succeeded.
            DirectoryToMove_Abspath = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory1, directoryAbs)
            newFolderNamePath = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory1, newFileNamePath)
            Dim resultA As Boolean = FAC.FileAccessController_DirectoryRename(DirectoryToMove_Abspath, newFolderNamePath, Workspace.Workspace_Current_Index)


            DirectoryToMove_Abspath = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory2, directoryAbs)
            newFolderNamePath = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory2, newFileNamePath)
            Dim resultBackupDirectory As Boolean = FAC.FileAccessController_DirectoryRename(DirectoryToMove_Abspath, newFolderNamePath, Workspace.Workspace_Current_Index)

            DirectoryToMove_Abspath = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory3, directoryAbs)
            newFolderNamePath = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory3, newFileNamePath)
            Dim resultC As Boolean = FAC.FileAccessController_DirectoryRename(DirectoryToMove_Abspath, newFolderNamePath, Workspace.Workspace_Current_Index)
            TotalSucess = resultA And resultBackupDirectory And resultC

        End If

        CacheConsolidatedFileList.GlobalForceCacheUpdate = True
        If TotalSucess Then
            LogFileAddEntry_main("Folder rename FROM", 1, directoryAbs, Workspace.Workspace_Current_Index)
            LogFileAddEntry_main("Folder rename TO", 1, ".../" & newFileNamePath, Workspace.Workspace_Current_Index)
        Else
            LogFileAddEntry_main("Folder rename FAILED FROM", 1, directoryAbs, Workspace.Workspace_Current_Index)
            LogFileAddEntry_main("Folder rename TO", 1, ".../" & newFileNamePath, Workspace.Workspace_Current_Index)
            MsgBox("Renaming folder failed. Run ANALYZE now." + vbCrLf + vbCrLf + directoryAbs, , "CaltaTor - Rename a Folder failed")
        End If

        ' Rebuilds the tree from the root and then expands it down to the renamed folder.
        ForceFolderUpdate(String.Empty)
        TreeZoom_Folder(newFileNamePath)

        Return TotalSucess
    End Function

    ''' <summary>
    ''' Moves the folder remembered by DirectoryCopy into the active folder on all three roots. The
    ''' memory is cleared at the start, so each copy allows one move attempt. A server failure or an
    ''' existing target is reported by message and returns True without moving. Otherwise the result
    ''' is True only when all three moves succeed.
    ''' </summary>
    Public Function DirectoryMove() As Boolean
        Dim returnDirExists As Integer
        Dim TotalSucess As Boolean = False
        Dim returnDriveBroken As Boolean
        Dim resultA, resultB, resultC As Boolean

        ' Despite its name, folder1Abs holds a relative path; it is combined with each root below.
        Dim folder1Abs As String = DirectoryCopyPasteMemory
        Dim folder2Abs As String
        Dim folder1PathAbs As String
        Dim folder2PathAbs As String
        Dim folder1FilenameWithoutPathOriginal As String
        Dim folder2RelPathSource As String 'SOURCE
        Dim RelActivePathAndNewFolderNameTarget As String 'TARGET

        'If there is no DocumentCopyActive then treat the DocumentCopyPasteMemory as the SOURCE location (rel, current location)
        folder2RelPathSource = GetActiveRelativePath()
        ' Cleared before any check, so even a refused move needs a new DirectoryCopy.
        DirectoryCopyPasteMemory = Nothing


        ' An empty memory means either that nothing was copied or that the root was copied; both
        ' are reported as the root case.
        If Trim(folder1Abs) = String.Empty Then
            MsgBox("The root folder can not be moved.", , "CaltaTor - Move a Folder")
            Return False
        End If

        If IsNothing(folder2RelPathSource) Then
            Return False
        End If

        folder1FilenameWithoutPathOriginal = New IO.DirectoryInfo(folder1Abs).Name

        ' The target is the active folder plus the moved folder's own name, so moving "A\Docs"
        ' into "B" checks "B\Docs".
        RelActivePathAndNewFolderNameTarget = IO.Path.Combine(folder2RelPathSource, folder1FilenameWithoutPathOriginal)
        folder1PathAbs = IO.Path.GetDirectoryName(folder1Abs)
        'check if something exists in the target.
        returnDirExists = FAC.FileAccessController_DirectoryExistsInCaltaTor(RelActivePathAndNewFolderNameTarget, Workspace.Workspace_Current_Index, returnDriveBroken)
        ' A connection failure returns True after the message, without moving anything.
        If returnDriveBroken = True Then
            MsgBox("Failed to reach server. Try again.", , "CaltaTor - Move a Folder")
            Return True
        ElseIf returnDirExists >= 2 Then
            ' A result of 2 or more from the existence check counts as an existing target; 0 and 1
            ' let the move go ahead.
            MsgBox("Target directory exists already." + vbCrLf + vbCrLf + ".." & "\" & RelActivePathAndNewFolderNameTarget, , "CaltaTor - Move a Folder")
            Return True
        End If
        folder2Abs = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory1, folder1Abs)
        folder2PathAbs = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory1, folder2RelPathSource)
        ' The destination passed is the parent folder; the existence check above was made on that
        ' parent plus the folder's name.
        resultA = FAC.FileAccessController_DirectoryMove(folder2Abs, folder2PathAbs, Workspace.Workspace_Current_Index)

        folder2Abs = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory2, folder1Abs)
        folder2PathAbs = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory2, folder2RelPathSource)
        resultB = FAC.FileAccessController_DirectoryMove(folder2Abs, folder2PathAbs, Workspace.Workspace_Current_Index)

        folder2Abs = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory3, folder1Abs)
        folder2PathAbs = System.IO.Path.Combine(GlobalVariables.CaltaTorDirectory3, folder2RelPathSource)
        resultC = FAC.FileAccessController_DirectoryMove(folder2Abs, folder2PathAbs, Workspace.Workspace_Current_Index)
        TotalSucess = resultA And resultB And resultC


        CacheConsolidatedFileList.GlobalForceCacheUpdate = True
        If TotalSucess Then
            LogFileAddEntry_main("Folder move FROM", 1, folder1Abs, Workspace.Workspace_Current_Index)
            LogFileAddEntry_main("Folder move TO", 1, ".../" & folder2RelPathSource, Workspace.Workspace_Current_Index)
        Else
            LogFileAddEntry_main("Folder move FAILED FROM", 1, folder1Abs, Workspace.Workspace_Current_Index)
            LogFileAddEntry_main("Folder move TO", 1, ".../" & folder2RelPathSource, Workspace.Workspace_Current_Index)
            MsgBox("Moving folder failed. Run ANALYZE now.", , "CaltaTor - Moving folder failed")
        End If

        ' Both the new location and the old parent are refreshed, so the tree drops the folder
        ' from its old place and shows it in the new one. The final zoom lands on the new
        ' location.
        ForceFolderUpdate(RelActivePathAndNewFolderNameTarget)

        'remember original path to zoom
        ForceFolderUpdate(folder1PathAbs)

        TreeZoom_Folder(folder1PathAbs)
        TreeZoom_Folder(RelActivePathAndNewFolderNameTarget)

        Return TotalSucess
    End Function

    ''' <summary>
    ''' Returns True when the file exists and cannot be opened exclusively for reading and writing.
    ''' A missing file counts as not in use.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean
        If FAC.FileAccessController_FileExists(sFile, False, Workspace.Workspace_Current_Index) Then
            Try
                Dim fileNumber As Short = FreeFile()
                ' OpenShare.LockReadWrite asks for exclusive access, so the open fails while any
                ' other handle holds the file; the handle is closed again at once.
                FileOpen(fileNumber, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(fileNumber)
            Catch ex As Exception
                Return True
            End Try
        End If
        Return False
    End Function
#End Region
#End Region
#End Region
#End Region
#Region "GUI handling"
#Region "Stats & Charts"

    ''' <summary>
    ''' Win32 shell call that fills SHFILEINFO for a path. With SHGFI_ICON it returns an icon handle
    ''' in hIcon, which the caller has to free with DestroyIcon.
    ''' </summary>
    Public Declare Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    Public Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    ''' <summary>
    ''' SHGFI_ICON asks for an icon handle, SHGFI_SMALLICON selects the small icon, and
    ''' SHGFI_LARGEICON (0) selects the large one; the flags are combined with Or.
    ''' </summary>
    Public Const SHGFI_ICON As Integer = &H100
    Public Const SHGFI_SMALLICON As Integer = &H1
    Public Const SHGFI_LARGEICON As Integer = &H0

    ''' <summary>
    ''' Sets all nine per-drive bullets and the three dashboard bullets to the same image index; it
    ''' is used with grey when no workspace is loaded.
    ''' </summary>
    Public Sub SetCaltaTorDriveStatistics_allBullets(Color_Bullet_Code As CaltaTor_Color_Bullet_Code)
        Form_CaltaTor.Drive1_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)
        Form_CaltaTor.Drive2_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)
        Form_CaltaTor.Drive3_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)

        Form_CaltaTor.Drive1_capacity_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)
        Form_CaltaTor.Drive2_capacity_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)
        Form_CaltaTor.Drive3_capacity_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)

        Form_CaltaTor.Drive1_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)
        Form_CaltaTor.Drive2_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)
        Form_CaltaTor.Drive3_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)

        Form_CaltaTor.Dashboard_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)
        Form_CaltaTor.Dashboard_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)
        Form_CaltaTor.Dashboard_capacity_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(Color_Bullet_Code)
        ' Refresh repaints the form at once instead of waiting for the message loop.
        Form_CaltaTor.Refresh()
    End Sub

    ''' <summary>
    ''' Tests the three drives in order and sets the per-drive and dashboard bullets. The helper
    ''' reports 2 for good, 1 for slow and 0 for offline, and the dashboard keeps the worst drive.
    ''' Returns True only when all three drives answered.
    ''' </summary>
    Public Function GetSetCaltaTorDriveStatistics(showInfoPanel As Boolean, DoItQuickAndDirty As Boolean) As Boolean
        Dim retval As Boolean = True
        ' A current index of 0 means no workspace is loaded. In that case all bullets turn grey,
        ' the labels are cleared, and True is returned without testing anything.
        If Workspace.Workspace_Current_Index > 0 Then
            Form_CaltaTor.Stats_Drive1_Label.Text = CaltaTorDirectory1
            Form_CaltaTor.Stats_Drive2_Label.Text = CaltaTorDirectory2
            Form_CaltaTor.Stats_Drive3_Label.Text = CaltaTorDirectory3
        Else
            'Last resort - then ALL drives are grey.
            SetCaltaTorDriveStatistics_allBullets(CaltaTor_Color_Bullet_Code.grey)
            Form_CaltaTor.Stats_Drive1_Label.Text = String.Empty
            Form_CaltaTor.Stats_Drive2_Label.Text = String.Empty
            Form_CaltaTor.Stats_Drive3_Label.Text = String.Empty
            Return True
        End If

        Dim CapaStatusA As Integer
        ' No drive test sets CapaStatusD, so it stays -1 and the capacity dashboard bullet always
        ' gets image 3 below.
        Dim CapaStatusD As Integer = -1

        Dim SpeedStatusA As Integer
        Dim SpeedStatusD As Integer = 0
        Dim OnlineStatusA As Integer
        Dim OnlineStatus As Integer = 0

        Dim doneMessage As String
        Dim Status As Integer
        Dim allAnswered As Boolean

        If showInfoPanel Then Form_InformationPanelSmall.InfoMiniPanel("Drive 1", "...", True, False, True, True, False)
        ' Drive 1 sets the starting values for speed and online; drives 2 and 3 can only lower
        ' them.
        retval = GetSetCaltaTorDriveStatistics_Helper(GlobalVariables.CaltaTorDirectory1, 1, showInfoPanel, Status, DoItQuickAndDirty)
        allAnswered = retval
        SpeedStatusD = Status
        OnlineStatus = Status
        If showInfoPanel Then
            If retval = True Then doneMessage = "OK" Else doneMessage = "FAILED"
            Form_InformationPanelSmall.InfoMiniPanel("Drive 1", doneMessage, False, False, True, True, False)
            Form_InformationPanelSmall.InfoMiniPanel("Drive 2", "...", False, False, True, True, False)
        End If

        retval = GetSetCaltaTorDriveStatistics_Helper(GlobalVariables.CaltaTorDirectory2, 2, showInfoPanel, Status, DoItQuickAndDirty)
        allAnswered = allAnswered And retval
        ' Worst-case merge: status 0 from this drive forces both dashboard values to 0, status 1
        ' lowers the speed value to 1 only while it is still 2, and status 2 changes nothing. For
        ' example, drives reporting 2, 0 and 2 leave speed and online both at 0.
        Select Case Status 'worst pic
            Case 0
                SpeedStatusD = 0
                OnlineStatus = 0
            Case 1
                If SpeedStatusD > 1 Then
                    OnlineStatus = (Status = 1)
                    SpeedStatusD = 1
                End If
            Case 2
            Case Else
        End Select
        If showInfoPanel Then
            If retval = True Then doneMessage = "OK" Else doneMessage = "FAILED"
            Form_InformationPanelSmall.InfoMiniPanel("Drive 2", doneMessage, False, False, True, True, False)
            Form_InformationPanelSmall.InfoMiniPanel("Drive 3", "...", False, False, True, True, False)
        End If

        retval = GetSetCaltaTorDriveStatistics_Helper(GlobalVariables.CaltaTorDirectory3, 3, showInfoPanel, Status, DoItQuickAndDirty)
        allAnswered = allAnswered And retval
        Select Case Status 'worst pic
            Case 0
                SpeedStatusD = 0
                OnlineStatus = 0
            Case 1
                If SpeedStatusD > 1 Then
                    OnlineStatus = (Status = 1)
                    SpeedStatusD = 1
                End If
            Case 2
            Case Else
        End Select

        ' Status values map to ImageList_Status indexes: 0 to 5, 1 to 4, and 2 or anything else to
        ' 3. These are the same indexes the helper uses for offline, poor and good drives.
        Select Case OnlineStatus
            Case 0
                OnlineStatusA = 5
            Case 1
                OnlineStatusA = 4
            Case 2
                OnlineStatusA = 3
            Case Else
                OnlineStatusA = 3
        End Select

        Form_CaltaTor.Dashboard_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(OnlineStatusA)
        Select Case SpeedStatusD
            Case 0
                SpeedStatusA = 5
            Case 1
                SpeedStatusA = 4
            Case 2
                SpeedStatusA = 3
            Case Else
                SpeedStatusA = 3
        End Select
        Form_CaltaTor.Dashboard_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(SpeedStatusA)

        Select Case CapaStatusD
            Case 0
                CapaStatusA = 5
            Case 1
                CapaStatusA = 4
            Case 2
                CapaStatusA = 3
            Case Else
                CapaStatusA = 3
        End Select
        Form_CaltaTor.Dashboard_capacity_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(CapaStatusA)

        ' This final panel update runs whether or not showInfoPanel was set.
        If retval = True Then doneMessage = "OK" Else doneMessage = "FAILED"
        Form_InformationPanelSmall.InfoMiniPanel("Drive 3", doneMessage, False, False, True, True, False)
        Form_InformationPanelSmall.InfoMiniPanel("", "", False, True, True, True, False)

        ' OnlineStatus ends at 0 exactly when some drive reported status 0, and then the global
        ' warning picture is shown.
        If OnlineStatus = 0 Then ExplosionON() Else ExplosionOFF()
        ' allAnswered is True only when all three helper calls returned True, regardless of their
        ' speed.
        Return allAnswered
    End Function

    ''' <summary>
    ''' Tests one drive and paints its speed and online bullets. It returns whether the drive
    ''' answered and sets Status to 2 (good), 1 (slow) or 0 (offline or very slow). The first two
    ''' cases only ask the server and set the time to 0 or -1; the remaining case times a probe
    ''' write.
    ''' </summary>
    Private Function GetSetCaltaTorDriveStatistics_Helper(SpeedPath As String, DriveNr As Integer, showInfoPanel As Boolean, ByRef Status As Integer, DoItQuickAndDirty As Boolean) As Boolean
        Dim bullet As Image
        Dim bulletCapacity As Image
        Dim doneMessage As String

        ' A fixed probe file name at the drive path, the same for every drive;
        ' DrivePerformanceInSec creates it and deletes it again.
        Dim SpeedPathFilename As String = IO.Path.Combine(SpeedPath, "uSicDi73saS623sYsa=912oS")
        Dim ready As Boolean
        Dim avgAccessTime As Long

        Dim storetype As FileSystemCommandType = FAC.GetStorageTypeAndNicePath(SpeedPath, (DriveNr), Workspace.Workspace_Current_Index)
        Select Case storetype
            Case (FileSystemCommandType.SFTP And DoItQuickAndDirty) 'for SFTP: if drive is online true; if drive offline true
                ready = Demo.CaltaTor_SFTP_AreWeOnline(DriveNr, Workspace.Workspace_Current_Index)
                avgAccessTime = If(ready, 0, -1) ' a drive that did not answer is offline, not fast
            Case (FileSystemCommandType.CaltaTorSQL And DoItQuickAndDirty)
                'for CaltaTor: if drive is online true; if drive offline true
                ready = SQL_File.SQL_PingOneServer(DriveNr, Workspace.Workspace_Current_Index)
                avgAccessTime = If(ready, 0, -1)
            Case Else
                ready = DrivePerformanceInSec(SpeedPathFilename, avgAccessTime)
        End Select

        ' Time bands: 0 to 1 second is good and 2 to 3 seconds is poor. Anything else, including
        ' -1 for no answer and the large failure value from the probe, falls through to the
        ' offline branch below.
        Status = 0
        Select Case avgAccessTime
            Case 0 To 1 'good
                Select Case DriveNr
                    Case 1
                        Form_CaltaTor.Drive1_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(3)
                        Form_CaltaTor.Drive1_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(3)
                    Case 2
                        Form_CaltaTor.Drive2_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(3)
                        Form_CaltaTor.Drive2_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(3)
                    Case 3
                        Form_CaltaTor.Drive3_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(3)
                        Form_CaltaTor.Drive3_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(3)
                End Select

                Status = 2
                Return ready
            Case 2 To 3 'not good
                Select Case DriveNr
                    Case 1
                        Form_CaltaTor.Drive1_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(4)
                        Form_CaltaTor.Drive1_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(4)
                        AuditTrailAddEvent("Performance Test Drive 1", "Poor", SpeedPath)
                    Case 2
                        Form_CaltaTor.Drive2_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(4)
                        Form_CaltaTor.Drive2_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(4)
                        AuditTrailAddEvent("Performance Test Drive 2", "Poor", SpeedPath)
                    Case 3
                        Form_CaltaTor.Drive3_speed_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(4)
                        Form_CaltaTor.Drive3_online_PictureBox.Image = Form_CaltaTor.ImageList_Status.Images(4)
                        AuditTrailAddEvent("Performance Test Drive 3", "Poor", SpeedPath)
                End Select
                Status = 1
                Return ready
            Case Else
        End Select

        'Offline
        If ready = False Then
            ' Not ready: both bullets red (5). Ready but slower than 3 seconds: speed bullet 4 and
            ' online bullet 5. Status is 0 in both cases.
            bulletCapacity = Form_CaltaTor.ImageList_Status.Images(5)
            bullet = Form_CaltaTor.ImageList_Status.Images(5)
            doneMessage = "FAILED"
        Else
            bulletCapacity = Form_CaltaTor.ImageList_Status.Images(4)
            bullet = Form_CaltaTor.ImageList_Status.Images(5)
            doneMessage = "low bandwith"
        End If
        Select Case DriveNr
            Case 1
                Form_CaltaTor.Drive1_speed_PictureBox.Image = bulletCapacity
                Form_CaltaTor.Drive1_online_PictureBox.Image = bullet
            Case 2
                Form_CaltaTor.Drive2_speed_PictureBox.Image = bulletCapacity
                Form_CaltaTor.Drive2_online_PictureBox.Image = bullet
            Case 3
                Form_CaltaTor.Drive3_speed_PictureBox.Image = bulletCapacity
                Form_CaltaTor.Drive3_online_PictureBox.Image = bullet
        End Select
        Status = 0
        Return ready
    End Function


    ''' <summary>
    ''' Times a small write on a drive. It appends ten-character blocks to a hidden probe file for
    ''' up to 0.5 seconds or 200 appends, deletes the file, and returns the elapsed time in whole
    ''' seconds in TimeInSecs. An unreachable drive or an exception sets TimeInSecs to 1,000,000,000
    ''' and returns False.
    ''' </summary>
    Private Function DrivePerformanceInSec(SpeedPath As String, ByRef TimeInSecs As Long) As Boolean
        Dim CompareRightValue As String
        Dim s As Stopwatch = New Stopwatch
        Dim span As TimeSpan
        CompareRightValue = "0123456789"

        ' The readiness test uses the probe's folder, which is the drive path the helper passed
        ' in.
        If DriveReady(IO.Path.GetDirectoryName(SpeedPath), Workspace.Workspace_Current_Index) = False Then
            AuditTrailAddEvent("Drive Availability Test", "Failed", IO.Path.GetDirectoryName(SpeedPath))
            TimeInSecs = 1000000000
            Return False
        End If

        Dim OpenFile_varchar As String = Nothing
        ' span is read before Start and is updated only inside the append loop, so an existing
        ' probe file or a failed first write yields 0 seconds.
        span = s.Elapsed
        s.Start()

        Try
            If FAC.FileAccessController_FileExists(SpeedPath, False, Workspace.Workspace_Current_Index) Then

            Else
                If FAC.FileAccessController_TextFileWrite(SpeedPath, CompareRightValue, Workspace.Workspace_Current_Index, OpenFile_varchar) Then
                    FAC.FileAccessController_FileSetAttributes_Hidden(SpeedPath)
                    ' The loop stops as soon as more than half a second has passed, so a slow
                    ' drive does not run all 200 appends.
                    For i = 1 To 200
                        FAC.FileAccessController_TextFileAppend(SpeedPath, CompareRightValue)
                        span = s.Elapsed
                        If span.TotalSeconds > 0.5 Then Exit For
                    Next
                End If
                FAC.FileAccessController_FileDelete(SpeedPath, Workspace.Workspace_Current_Index)
            End If
        Catch
            AuditTrailAddEvent("Drive Performance Test", "Failed", IO.Path.GetDirectoryName(SpeedPath))
            TimeInSecs = 1000000000
            Return False
        End Try
        s.Stop()
        ' Assigning the Double to a Long rounds to the nearest whole number: 0.7 s becomes 1
        ' (good) and 2.6 s becomes 3 (poor).
        TimeInSecs = span.TotalSeconds
        Return True
    End Function

#End Region
#Region "Workspace: Write to DB/XmlFile"
    ''' <summary>
    ''' Builds the settings of a new or edited workspace from the setup form and the hosted storage
    ''' coordinates, stores them in the WS_* arrays at the workspace's index, and saves them as an
    ''' encrypted XML file that the user chooses. A new SFTP workspace gets one random root folder
    ''' name that works on all three servers. A new share workspace gets a random subfolder that is
    ''' unused on all three drives. A new workspace is then mounted and gets an admin user, and a
    ''' team workspace also gets a Masterrecord.
    ''' </summary>
    Public Function Workspace_Write_Settings(workspace_name As String, workspace_hoster As Workspace_Hoster, ActionType As StorageTabTypeSelectionValues, StorageLicense As String, Root_Dir_shortID As String) As Boolean
        Dim returnlocalfilenames As New Xml.XmlDocument
        Dim LocalUnencryptedFilename As String

        Dim ipAdress(3) As String

        Dim filename As String
        Dim PathFileAbsolut_in As String
        Dim pathfileabs As String
        Dim FolderName As String
        Dim PathFileAbsFilename As String
        Dim PathFileAbsFilenameFolder As String
        Dim PSr As Boolean
        Dim StartAgain As Boolean
        Dim HitByAccident As Boolean
        Dim freeIndex As Integer

        Dim OBJsave As SaveFileDialog
        Dim SFTPserverfolder As String = String.Empty

        Dim FinishedOK As Boolean = False

        ' workspace_index is the slot that every WS_* write below uses.
        Dim workspace_index As Integer = Workspace_Get_Index(workspace_name, False, freeIndex)

        If workspace_index = Nothing Then
            workspace_index = workspace_index
        End If

        ' A new workspace gets a fresh 40-character ID. An edited one keeps the ID already in its
        ' slot, which must not be blank.
        If Workspace_Action = WorkspaceAction.CreateNew Then WS_ID(workspace_index) = GenerateRandomString(40, False)
        If Trim(WS_ID(workspace_index)) = String.Empty Then
            LogFileAddEntry_main("(#4030) Write workspace failed. Incorrect Workspace ID", 2, workspace_name, Workspace.Workspace_Current_Index)
            MessageBox.Show("Error: Incorrect Workspace ID. The workspace was not changed/saved.", "CaltaTor - Workspace not saved", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' CaltaTor-hosted workspaces need the root ID from the caller; other hosters ignore it.
        If (Root_Dir_shortID = Nothing Or Root_Dir_shortID = String.Empty) And workspace_hoster = Workspace_Hoster.CaltaTor Then
            LogFileAddEntry_main("(#4035) Write workspace failed. Incorrect Root ID", 2, workspace_name, Workspace.Workspace_Current_Index)
            MessageBox.Show("Error: Incorrect Root ID. The workspace was not saved.", "CaltaTor - Workspace not saved", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        WS_Hoster(workspace_index) = workspace_hoster
        WS_Storage_License(workspace_index) = StorageLicense


        WS_Name(workspace_index) = workspace_name
        ' The temp folder, the cache flag and the simple path come straight from the setup form.
        WS_CaltaTor_TempDirectory(workspace_index) = Form_Setup_Workspace.CaltaTor_TempDrive_Label.Text
        WS_CaltaTor_SFTP_UseLocalCache(workspace_index) = Form_Setup_Workspace.SFTP_UseLocalCache_CheckBox.Checked
        WS_CaltaTor_SimplePath(workspace_index) = Form_Setup_Workspace.SimpleDrive_Label.Text
        'Cloud Nr.1
        If workspace_hoster = Workspace_Hoster.CaltaTor Then
            ' Hosted workspaces take their server logins from CaltaTorStorage_*; the form fields
            ' are used only for other hosters.
            WS_sftp_UserName1(workspace_index) = CaltaTorStorage_Server_Login(1)
            WS_sftp_Password1(workspace_index) = CaltaTorStorage_Server_Password(1)
            WS_sftp_Adress1(workspace_index) = CaltaTorStorage_Server_IP(1)
            WS_sftp_Port1(workspace_index) = CaltaTorStorage_Server_Port(1)
            WS_sftp_UserName2(workspace_index) = CaltaTorStorage_Server_Login(2)
            WS_sftp_Password2(workspace_index) = CaltaTorStorage_Server_Password(2)
            WS_sftp_Adress2(workspace_index) = CaltaTorStorage_Server_IP(2)
            WS_sftp_Port2(workspace_index) = CaltaTorStorage_Server_Port(2)
            WS_sftp_UserName3(workspace_index) = CaltaTorStorage_Server_Login(3)
            WS_sftp_Password3(workspace_index) = CaltaTorStorage_Server_Password(3)
            WS_sftp_Adress3(workspace_index) = CaltaTorStorage_Server_IP(3)
            WS_sftp_Port3(workspace_index) = CaltaTorStorage_Server_Port(3)
        Else
            WS_sftp_UserName1(workspace_index) = Trim(Form_Setup_Workspace.SFTPUser_TextBox1.Text)
            WS_sftp_Password1(workspace_index) = Trim(Form_Setup_Workspace.SFTPPassword_TextBox1.Text)
            WS_sftp_Adress1(workspace_index) = Trim(Replace(Form_Setup_Workspace.SFTPIP_TextBox1.Text, ":", "."))
            WS_sftp_Port1(workspace_index) = Trim(Form_Setup_Workspace.SFTPPort_TextBox1.Text)
            WS_sftp_UserName2(workspace_index) = Trim(Form_Setup_Workspace.SFTPUser_TextBox2.Text)
            WS_sftp_Password2(workspace_index) = Trim(Form_Setup_Workspace.SFTPPassword_TextBox2.Text)
            WS_sftp_Adress2(workspace_index) = Trim(Replace(Form_Setup_Workspace.SFTPIP_TextBox2.Text, ":", "."))
            WS_sftp_Port2(workspace_index) = Trim(Form_Setup_Workspace.SFTPPort_TextBox2.Text)
            WS_sftp_UserName3(workspace_index) = Trim(Form_Setup_Workspace.SFTPUser_TextBox3.Text)
            WS_sftp_Password3(workspace_index) = Trim(Form_Setup_Workspace.SFTPPassword_TextBox3.Text)
            WS_sftp_Adress3(workspace_index) = Trim(Replace(Form_Setup_Workspace.SFTPIP_TextBox3.Text, ":", ";"))
            WS_sftp_Port3(workspace_index) = Trim(Form_Setup_Workspace.SFTPPort_TextBox3.Text)
        End If
        ' Only Enterprise and Professional licenses can produce a team (MultiUser) workspace;
        ' every other license forces SingleUser whatever the radio button says.
        Select Case LicenseIdentification.WhoAmI
            Case CaltaTor_Version.Enterprise, CaltaTor_Version.Professional
                If Form_Setup_Workspace.TeamFunctionsEnabledRadioButton.Checked Then
                    WS_Type(workspace_index) = Workspace_Type.MultiUser
                Else
                    WS_Type(workspace_index) = Workspace_Type.SingleUser
                End If
            Case Else
                WS_Type(workspace_index) = Workspace_Type.SingleUser
        End Select

        If Form_Setup_Workspace.UserManagementSimpleRadioButton.Checked Then
            WS_UserManagement(workspace_index) = UserHandling.Simple
        Else
            WS_UserManagement(workspace_index) = UserHandling.Advanced
        End If

        'Storage Type is SFTP or CaltaTor?
        If ActionType = StorageTabTypeSelectionValues.SFTP Or ActionType = StorageTabTypeSelectionValues.CaltaTor Then
            ' Selected Storage Tab is SFTP
            'GenerateSFTP_Root if needed
            If Workspace_Action = WorkspaceAction.CreateNew Then
                ' The server folder prefix depends on the storage type: hosted storage lives under
                ' "\data\CaltaTor_ROOT_", plain SFTP directly under "\CaltaTor_ROOT_". A random
                ' suffix is added below.
                SFTP_Root = String.Empty
                If ActionType = StorageTabTypeSelectionValues.CaltaTor Then
                    SFTPserverfolder = "\data\CaltaTor_ROOT_"
                Else
                    SFTPserverfolder = "\CaltaTor_ROOT_"
                End If

                ' Address plus user name identifies an account, and any two servers with the same
                ' pair are rejected, for example the same host and login for servers 1 and 3.
                ' Index 0 of these arrays is not used.
                Dim loginsIPs(3) As String
                loginsIPs(1) = WS_sftp_Adress1(workspace_index) & WS_sftp_UserName1(workspace_index)
                loginsIPs(2) = WS_sftp_Adress2(workspace_index) & WS_sftp_UserName2(workspace_index)
                loginsIPs(3) = WS_sftp_Adress3(workspace_index) & WS_sftp_UserName3(workspace_index)
                If (loginsIPs(1) = loginsIPs(2)) Or (loginsIPs(1) = loginsIPs(3)) Or (loginsIPs(2) = loginsIPs(3)) Then
                    MessageBox.Show("Use 3 different Server-Login combinations. Try again", "CaltaTor - Create SFTP Workspace Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    AuditTrailAddEvent("Creating SFTP Workspace", "Failed", "Same account can only be used once.")
                    Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)
                    Return False
                End If

                Dim SFTP_Port(3) As String
                Dim SFTP_UserName(3) As String
                Dim SFTP_PW(3) As String

                ipAdress(1) = WS_sftp_Adress1(workspace_index)
                SFTP_UserName(1) = WS_sftp_UserName1(workspace_index)
                SFTP_PW(1) = WS_sftp_Password1(workspace_index)
                SFTP_Port(1) = WS_sftp_Port1(workspace_index)

                ipAdress(2) = WS_sftp_Adress2(workspace_index)
                SFTP_UserName(2) = WS_sftp_UserName2(workspace_index)
                SFTP_PW(2) = WS_sftp_Password2(workspace_index)
                SFTP_Port(2) = WS_sftp_Port2(workspace_index)

                ipAdress(3) = WS_sftp_Adress3(workspace_index)
                SFTP_UserName(3) = WS_sftp_UserName3(workspace_index)
                SFTP_PW(3) = WS_sftp_Password3(workspace_index)
                SFTP_Port(3) = WS_sftp_Port3(workspace_index)

                Select Case WS_Hoster(workspace_index)
                    Case Workspace_Hoster.CaltaTor
                        'use randomfile from cloud
                        FolderName = Root_Dir_shortID
                        Dim SkipSFTPByConnectionV As Boolean = False
                        ' Hosted storage uses the root ID passed in as its folder name and only
                        ' checks that all servers answer.
                        FinishedOK = SQL_File.SQL_PingAllServers(workspace_index, Nothing)
                        If FinishedOK = False Then
                            MessageBox.Show("Workspace failed. ", "CaltaTor - Creating workspace failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            AuditTrailAddEvent("Creating CaltaTor workspace", "Failed", "Server not available ")
                            Return False
                        End If
                    Case Else

                        ' Tries one random folder name on all three servers in turn. The login
                        ' test reports through StartAgain that the name has to be replaced. A new
                        ' name is then generated, and HitByAccident repeats the whole round, so
                        ' all three servers end up with the same name.
                        Do
                            FolderName = String.Empty
                            StartAgain = True
                            HitByAccident = False
                            'Try to generate account with 3 clouds
                            For i = 1 To 3
                                Form_InformationPanelSmall.InfoMiniPanel("Workspace" & i, "...", False, False, True, False, True)
                                Do
                                    ' A name is the prefix followed by 2 and then 3 random
                                    ' characters, five in all.
                                    If FolderName = String.Empty Or StartAgain Then FolderName = SFTPserverfolder & GenerateRandomString(2, False) & GenerateRandomString(3, False)
                                    'FirstTest: Does SFTP Account work with this ID.
                                    FinishedOK = Demo.CaltaTor_SFTP_LoginTest(ipAdress(i), SFTP_UserName(i), SFTP_PW(i), SFTP_Port(i), FolderName, StartAgain)
                                    HitByAccident = HitByAccident Or StartAgain
                                Loop Until (FinishedOK = True And StartAgain = False) Or (FinishedOK = False And StartAgain = False)
                                ' A failed login on any server ends the save with a message naming
                                ' that server's address.
                                If FinishedOK = False Then
                                    MessageBox.Show("Could not login or create the CaltaTor Directories. Check user rights and passwords on the SFTP server." & vbCrLf & vbCrLf & ipAdress(i), "CaltaTor - Create SFTP workspace failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    AuditTrailAddEvent("Creating SFTP workspace", "Failed", "Server not available " & ipAdress(i))
                                    Return False
                                End If
                            Next
                        Loop While HitByAccident = True

                End Select
                Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)
                ' The root is stored only when the last login test did not ask for a new name; for
                ' hosted storage StartAgain keeps its default False.
                If StartAgain = False Then WS_SFTP_Root(workspace_index) = FolderName

            Else
                ' Editing keeps the root shown on the form, and no server is contacted.
                WS_SFTP_Root(workspace_index) = Form_Setup_Workspace.SFTP_Root_Label.Text
            End If

        End If

        If ActionType = StorageTabTypeSelectionValues.WindowsShare Then
            'this is a workaround - so that only the SFTP coding is used for SFTP & CaltaTor
            'now convert the people's choice for directory to the CaltaTorTempDirectory and sync later.
            WS_CaltaTor_FragmentDirectory1(workspace_index) = Form_Setup_Workspace.CaltaTor_Drive1_Label.Text
            ' For Windows shares the folders chosen on the form become the fragment directories
            ' directly.
            WS_CaltaTor_FragmentDirectory2(workspace_index) = Form_Setup_Workspace.CaltaTor_Drive2_Label.Text
            WS_CaltaTor_FragmentDirectory3(workspace_index) = Form_Setup_Workspace.CaltaTor_Drive3_Label.Text

            'sanity check.
            Dim allDrivesReady As Boolean = False
            Dim DriveFailed As String = String.Empty

            ' Drives are tested in order, and DriveFailed names the first one that is not ready.
            If Code_Password.DrivesReady_helper(WS_CaltaTor_FragmentDirectory1(workspace_index), 1) Then
                If Code_Password.DrivesReady_helper(WS_CaltaTor_FragmentDirectory2(workspace_index), 2) Then
                    If Code_Password.DrivesReady_helper(WS_CaltaTor_FragmentDirectory3(workspace_index), 3) Then
                        allDrivesReady = True
                    Else
                        DriveFailed = WS_CaltaTor_FragmentDirectory3(workspace_index)
                    End If
                Else
                    DriveFailed = WS_CaltaTor_FragmentDirectory2(workspace_index)
                End If
            Else
                DriveFailed = WS_CaltaTor_FragmentDirectory1(workspace_index)
            End If

            If allDrivesReady = False Then
                MessageBox.Show("Drive is not accessable." & vbCrLf & vbCrLf & DriveFailed, "CaltaTor - Create workspace failure", MessageBoxButtons.OK)
                Return False
            End If

            If Workspace_Action = WorkspaceAction.CreateNew Then
                Dim RandomFolderName As String
                Dim randomdirectory1 As String
                Dim randomdirectory2 As String
                Dim randomdirectory3 As String

                ' A new share workspace gets one random subfolder name that must not exist on any
                ' of the three drives. The name is regenerated until that holds and is then
                ' appended to each drive path.
                Do
                    FolderName = String.Empty
                    StartAgain = True
                    HitByAccident = False

                    RandomFolderName = GenerateRandomString(2, False) & GenerateRandomString(3, False)

                    randomdirectory1 = System.IO.Path.Combine(WS_CaltaTor_FragmentDirectory1(workspace_index), RandomFolderName)
                    randomdirectory2 = System.IO.Path.Combine(WS_CaltaTor_FragmentDirectory2(workspace_index), RandomFolderName)
                    randomdirectory3 = System.IO.Path.Combine(WS_CaltaTor_FragmentDirectory3(workspace_index), RandomFolderName)

                    StartAgain = (IO.Directory.Exists(randomdirectory1) Or IO.Directory.Exists(randomdirectory2) Or IO.Directory.Exists(randomdirectory3))
                    HitByAccident = HitByAccident Or StartAgain
                Loop While HitByAccident = True
                WS_CaltaTor_FragmentDirectory1(workspace_index) = randomdirectory1
                WS_CaltaTor_FragmentDirectory2(workspace_index) = randomdirectory2
                WS_CaltaTor_FragmentDirectory3(workspace_index) = randomdirectory3
            End If


            'Fileoperations normal
            WS_FileSystemType(workspace_index) = FileSystemCommandType.OperatingSystem
        ElseIf WS_CaltaTor_SFTP_UseLocalCache(workspace_index) = True Then
            'Cloudoperations Sync
            If workspace_hoster = Workspace_Hoster.CaltaTor Then
                ' With the local cache the file system type becomes the via_local variant.
                ' Fragment directories get SYNCn placeholders that Workspace_Read_Settings
                ' replaces with UploadDirectoryRoot on mount. For example, the root
                ' "\CaltaTor_ROOT_XXXXX" gives "SYNC1\CaltaTor_ROOT_XXXXX.sync1" and the SFTP
                ' directory "SFTP1\CaltaTor_ROOT_XXXXX".
                WS_FileSystemType(workspace_index) = FileSystemCommandType.CaltaTorSQL_via_local
            Else
                WS_FileSystemType(workspace_index) = FileSystemCommandType.SFTP_via_local
            End If

            WS_CaltaTor_FragmentDirectory1(workspace_index) = "SYNC1" & WS_SFTP_Root(workspace_index) & ".sync1"
            WS_CaltaTor_FragmentDirectory2(workspace_index) = "SYNC2" & WS_SFTP_Root(workspace_index) & ".sync2"
            WS_CaltaTor_FragmentDirectory3(workspace_index) = "SYNC3" & WS_SFTP_Root(workspace_index) & ".sync3"

            WS_CaltaTor_SFTP_Directory1(workspace_index) = "SFTP1" & WS_SFTP_Root(workspace_index)
            WS_CaltaTor_SFTP_Directory2(workspace_index) = "SFTP2" & WS_SFTP_Root(workspace_index)
            WS_CaltaTor_SFTP_Directory3(workspace_index) = "SFTP3" & WS_SFTP_Root(workspace_index)

        Else
            If workspace_hoster = Workspace_Hoster.CaltaTor Then
                WS_FileSystemType(workspace_index) = FileSystemCommandType.CaltaTorSQL
                ' Hosted storage joins prefix and root with Path.Combine. Plain SFTP below
                ' concatenates them and relies on the root's own leading backslash, as in "SFTP1"
                ' & "\CaltaTor_ROOT_XXXXX".
                WS_CaltaTor_FragmentDirectory1(workspace_index) = System.IO.Path.Combine("SFTP1", WS_SFTP_Root(workspace_index))
                WS_CaltaTor_FragmentDirectory2(workspace_index) = System.IO.Path.Combine("SFTP2", WS_SFTP_Root(workspace_index))
                WS_CaltaTor_FragmentDirectory3(workspace_index) = System.IO.Path.Combine("SFTP3", WS_SFTP_Root(workspace_index))
            Else
                WS_FileSystemType(workspace_index) = FileSystemCommandType.SFTP
                WS_CaltaTor_FragmentDirectory1(workspace_index) = "SFTP1" & WS_SFTP_Root(workspace_index)
                WS_CaltaTor_FragmentDirectory2(workspace_index) = "SFTP2" & WS_SFTP_Root(workspace_index)
                WS_CaltaTor_FragmentDirectory3(workspace_index) = "SFTP3" & WS_SFTP_Root(workspace_index)
            End If

            ' Without the local cache the SFTP directories are the same as the fragment
            ' directories.
            WS_CaltaTor_SFTP_Directory1(workspace_index) = WS_CaltaTor_FragmentDirectory1(workspace_index)
            WS_CaltaTor_SFTP_Directory2(workspace_index) = WS_CaltaTor_FragmentDirectory2(workspace_index)
            WS_CaltaTor_SFTP_Directory3(workspace_index) = WS_CaltaTor_FragmentDirectory3(workspace_index)

        End If

        ' Overwrite prompting is on and the default file name is the workspace name.
        OBJsave = New SaveFileDialog()
        With OBJsave
            .Title = "CaltaTor - Save the Workspace File"
            .AddExtension = False
            .CheckPathExists = True
            .DefaultExt = ""
            .AutoUpgradeEnabled = True
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            .OverwritePrompt = True
            .Filter = "CaltaTor files (*" & FileExtension_CaltaTor & ")|*" & FileExtension_CaltaTor & "|All files (*.*)|*.*"
            .FilterIndex = 1
            .FileName = workspace_name
        End With

        OBJsave.ShowDialog()
        Dim WorkspaceUnencryptedFilename As String = OBJsave.FileName

        ' An empty file name means the dialog was cancelled.
        If WorkspaceUnencryptedFilename = String.Empty Then Return False

        ' The target folder is checked through the file access controller for this workspace index
        ' before anything is written.
        If FAC.FileAccessController_DirectoryExists(IO.Path.GetDirectoryName(WorkspaceUnencryptedFilename), workspace_index) = False Then Return False

        'Create writer

        Try
            Dim writer As Xml.XmlTextWriter = Nothing
            ' The settings are first written in plain text to the chosen file; they are encrypted
            ' back into the same file name further down.
            writer = New Xml.XmlTextWriter(WorkspaceUnencryptedFilename, Nothing)

            With writer
                'Write the Xml decleration The xmlDecl parameter controls the value of the created standalone attribute. If the value of standalone is not empty, the created standalone attribute's value is the same. If the value is empty, no standalone attribute is created.
                .Formatting = Xml.Formatting.Indented 'Controls formatting
                'Indentation specify the length of the indentation.
                .WriteStartDocument() 'Writes the XML declaration
                ' The root element and its single child are both named Workspace.
                ' Workspace_Read_Settings reads the attributes of every child of the root, so
                ' these attribute names have to match the ones read there.
                .WriteStartElement("Workspace") 'Writes an element
                .WriteStartElement("Workspace")
                .WriteAttributeString("Workspace_Name", WS_Name(workspace_index))
                .WriteAttributeString("Workspace_Type", CInt(WS_Type(workspace_index)))
                .WriteAttributeString("Workspace_Hoster", CInt(WS_Hoster(workspace_index)))
                .WriteAttributeString("CaltaTor_Storage_License", WS_Storage_License(workspace_index))
                .WriteAttributeString("Workspace_UniqueID", WS_ID(workspace_index))
                .WriteAttributeString("File_System_Type", CInt(WS_FileSystemType(workspace_index)))
                .WriteAttributeString("TypeUserHandling", CInt(WS_UserManagement(workspace_index)))
                .WriteAttributeString("StorageSetup", WS_StorageSetup_Simple(workspace_index))
                .WriteAttributeString("SFTP_Root", WS_SFTP_Root(workspace_index))


                .WriteAttributeString("CaltaTor_FragmentDir1", WS_CaltaTor_FragmentDirectory1(workspace_index))
                ' Storage_TypeN and PWN are written empty. Workspace_Read_Settings requires them
                ' to be present but does not use their values.
                .WriteAttributeString("Storage_Type1", "")
                .WriteAttributeString("PW1", "")
                .WriteAttributeString("SFTP_UserName1", WS_sftp_UserName1(workspace_index))
                .WriteAttributeString("SFTP_Password1", WS_sftp_Password1(workspace_index))
                .WriteAttributeString("SFTP_Adress1", WS_sftp_Adress1(workspace_index))
                .WriteAttributeString("SFTP_Port1", WS_sftp_Port1(workspace_index))

                .WriteAttributeString("CaltaTor_FragmentDir2", WS_CaltaTor_FragmentDirectory2(workspace_index))
                .WriteAttributeString("Storage_Type2", "")
                .WriteAttributeString("PW2", "")
                .WriteAttributeString("SFTP_UserName2", WS_sftp_UserName2(workspace_index))
                .WriteAttributeString("SFTP_Password2", WS_sftp_Password2(workspace_index))
                .WriteAttributeString("SFTP_Adress2", WS_sftp_Adress2(workspace_index))
                .WriteAttributeString("SFTP_Port2", WS_sftp_Port2(workspace_index))

                .WriteAttributeString("CaltaTor_FragmentDir3", WS_CaltaTor_FragmentDirectory3(workspace_index))
                .WriteAttributeString("Storage_Type3", "")
                .WriteAttributeString("PW3", "")
                .WriteAttributeString("SFTP_UserName3", WS_sftp_UserName3(workspace_index))
                .WriteAttributeString("SFTP_Password3", WS_sftp_Password3(workspace_index))
                .WriteAttributeString("SFTP_Adress3", WS_sftp_Adress3(workspace_index))
                .WriteAttributeString("SFTP_Port3", WS_sftp_Port3(workspace_index))

                .WriteAttributeString("CaltaTor_TempDirectory", WS_CaltaTor_TempDirectory(workspace_index))

                .WriteAttributeString("DPW_Hash", WS_DPWHASH(workspace_index))
                .WriteAttributeString("CaltaTor_SFTPDir1", WS_CaltaTor_SFTP_Directory1(workspace_index))
                .WriteAttributeString("CaltaTor_SFTPDir2", WS_CaltaTor_SFTP_Directory2(workspace_index))
                .WriteAttributeString("CaltaTor_SFTPDir3", WS_CaltaTor_SFTP_Directory3(workspace_index))
                .WriteAttributeString("use_SFTP_Local_Cache", WS_CaltaTor_SFTP_UseLocalCache(workspace_index))

                .WriteAttributeString("SimpleSetupPath", WS_CaltaTor_SimplePath(workspace_index))

                .WriteEndElement()
                .WriteEndElement()
                .WriteEndDocument()

            End With
            returnlocalfilenames.Save(writer)
            writer.Close()
        Catch ex As Exception
            LogFileAddEntry_main("(#4020) Write workspace failed", 2, WorkspaceUnencryptedFilename, Workspace.Workspace_Current_Index)
            FinishedOK = False
            ' Any write error skips encryption and returns False through the exit label.
            GoTo ExitCreateMetadata
        End Try

        LocalUnencryptedFilename = WorkspaceUnencryptedFilename

        pathfileabs = IO.Path.GetDirectoryName(WorkspaceUnencryptedFilename)

        filename = String.Empty
        PathFileAbsolut_in = pathfileabs

        ' The plain file is renamed to a random name in the same folder and then encrypted from
        ' there back to the name the user chose. The random plain copy is deleted afterwards, so
        ' only the encrypted file keeps the chosen name.
        PathFileAbsFilename = RandomFileNameFunctionCount(filename, GenerateRandomString(20, True), PathFileAbsolut_in)
        PathFileAbsFilenameFolder = IO.Path.Combine(pathfileabs, PathFileAbsFilename)

        FAC.FileAccessController_FileRename(WorkspaceUnencryptedFilename, PathFileAbsFilenameFolder, workspace_index)

        Dim SecretPassword As String
        ' The password is requested for the file name alone, without its folder.
        SecretPassword = GetPassword(CaltaTor_FileType.Workspace, IO.Path.GetFileName(WorkspaceUnencryptedFilename))
        PSr = EncryptOrDecryptFile(PathFileAbsFilenameFolder, LocalUnencryptedFilename, CryptoAction.ActionEncrypt, SecretPassword, 0, True)

        ' If encryption fails, the random-named plain copy is deleted and False is returned.
        If PSr = False Then
            'error in encryption
            FAC.FileAccessController_FileDelete(PathFileAbsFilenameFolder, workspace_index)
            FinishedOK = False
            GoTo ExitCreateMetadata
        End If

        FAC.FileAccessController_FileDelete(PathFileAbsFilenameFolder, workspace_index)
        'Initialize Admin account and master record
        'only for a new workspace


        If Workspace_Action = WorkspaceAction.CreateNew Then
            ' A new workspace is mounted at once from the encrypted file with the same password.
            ' The mount makes it current, so the admin user and the Masterrecord are created for
            ' it.
            Dim WorkspaceMountNewly As Boolean = Workspace_Mount(String.Empty, LocalUnencryptedFilename, False, False, False, SecretPassword, Nothing, True, False, Nothing)
            If WorkspaceMountNewly = True Then
                If Workspace_InitializeAdmin(WS_ID(Workspace.Workspace_Current_Index)) = False Then
                    MessageBox.Show("Error initializing admin", "CaltaTor - Admin not initiated", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                ' Only team workspaces get a Masterrecord.
                If WS_Type(workspace_index) = Workspace_Type.MultiUser Then
                    If MasterRecord_InitializeAndSave(workspace_name, Workspace.Workspace_Current_Index) = False Then
                        MessageBox.Show("Error writing Masterrecord", "CaltaTor - Masterrecord not saved", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                End If

            End If
        End If
        FinishedOK = True

' Common exit for failures in the XML write and the encryption step.
ExitCreateMetadata:

        Return FinishedOK

    End Function

    ''' <summary>
    ''' Creates the emergency Masterrecord: an admin user record is written in clear text and then
    ''' encrypted with the hash of the Masterrecord password into a file the user picks. Only an
    ''' admin of the current team workspace can do this. The dialog repeats until the encryption
    ''' succeeds, so Cancel shows the warning and the save dialog again instead of ending the call.
    ''' </summary>
    Public Function MasterRecord_InitializeAndSave(workspace_name As String, workspaceindex As Integer) As Boolean
        Dim MasterrecordSavedLocaltempPathFile As String
        Dim MPW As String
        Dim MPw2 As String
        Dim MasterrecordClearTextfile As String = Nothing
        Dim UserRecordFile As String = Nothing
        Dim ValidFile As Boolean
        Dim UserWriteOK As Boolean


        ' Each precondition returns False without showing any dialog.
        If Not Workspace.WS_Type(workspaceindex) = Workspace_Type.MultiUser Then Return False
        If Not UserIdentityRecord.LocalUser.UIR_Role = CaltaTor_UserRoles.Admin Then Return False
        If Not workspaceindex = Workspace.Workspace_Current_Index Then Return False

        Dim myFileDialog As New SaveFileDialog
        ValidFile = False
        Do
            MessageBox.Show("To re-establish control of your workspace in an emergency situation a Masterrecord will be created." & vbCrLf & vbCrLf & "SAVE THIS FILE IN A SAFE PLACE." & vbCrLf & vbCrLf & "To re-establish control of your workspace you will need the Masterrecord and the Password of the workspace.", "CaltaTor - Save the Masterrecord", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            With myFileDialog
                .Title = "CaltaTor - Save the Masterrecord in a SAFE place"
                .AddExtension = True
                .CheckPathExists = True
                .DefaultExt = FileExtension_Masterrecord
                .AutoUpgradeEnabled = True
                .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
                .OverwritePrompt = False
                .Filter = "CaltaTor Masterrecord files (*" & FileExtension_Masterrecord & ")|*" & FileExtension_Masterrecord & "|All files (*.*)|*.*"
                .FilterIndex = 1
                .FileName = workspace_name
            End With
            Dim result As DialogResult = myFileDialog.ShowDialog()

            If Not result = DialogResult.Cancel Then
                MasterrecordSavedLocaltempPathFile = myFileDialog.FileName
                Dim LocalUsername As String = GetUserFileName(UserLocalData.Username, UserLocalData.ThisComputerMACCPU, UserLocalData.ThisComputerMAC)
                ' MasterrecordClearTextfile receives the path of the plain user record, which is
                ' the source of the encryption below.
                UserWriteOK = UserWrite_Part1create(UserLocalData.Username, LocalUsername, LocalUser, WS_ID(Workspace.Workspace_Current_Index), True, Workspace.Workspace_Current_Index, False, UserRecordFile, MasterrecordClearTextfile)
                MPW = GetPassword(CaltaTor_FileType.Masterrecord, String.Empty)
                ' The key is the hash of the password, so MasterRecord_Read has to be given the
                ' hash, not the password itself.
                MPw2 = Password_CalculateHash(MPW)
                If EncryptOrDecryptFile(MasterrecordClearTextfile, MasterrecordSavedLocaltempPathFile, CryptoAction.ActionEncrypt, MPw2, 0, True) = True Then
                    ValidFile = True
                End If
                ' The plain record is deleted after every attempt, whether or not it succeeded.
                FAC.FileAccessController_FileDelete(MasterrecordClearTextfile, workspaceindex)
            End If
        Loop While ValidFile = False

        Return True
    End Function


    ''' <summary>
    ''' Decrypts a Masterrecord into a random file in the temp folder using the given password hash.
    ''' It returns True only when the file holds an admin user created for the current workspace,
    ''' and User_struct_admin receives that record. Every failure ends with an error message.
    ''' </summary>
    Public Function MasterRecord_Read(PathFileAbsolute_MasterrecordFile As String, workspaceindex As Integer, Masterrecord_PasswordHash As String, ByRef WorkspaceID As String, ByRef User_struct_admin As UserIdentityRecord_Structure) As Boolean
        Dim PSr As Boolean
        Dim processdescription As String = String.Empty
        Dim mLocalUnencryptedFilename As String = processdescription
        Dim workinglocalTempDirectory As String
        Dim countingCopyattemts As Integer = 10
        Dim Tempdir As String
        Dim retval As Boolean = False

        ' Random three-character names are tried until one does not exist as a file in the temp
        ' folder; the call gives up once the tenth try is reached.
        Do
            workinglocalTempDirectory = GenerateRandomString(3, False)
            Tempdir = IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, workinglocalTempDirectory)
            countingCopyattemts = countingCopyattemts - 1
        Loop Until (FAC.FileAccessController_FileExists(Tempdir, False, Workspace.Workspace_Current_Index) = False) Or countingCopyattemts <= 0
        If countingCopyattemts <= 0 Then Return False
        FAC.FileAccessController_DirectoryCreate(CaltaTorLocalTempWorkingDirectory, workspaceindex)
        'make a local copy of MasterRecordRecord

        mLocalUnencryptedFilename = Tempdir
        retval = False
        PSr = EncryptOrDecryptFile(PathFileAbsolute_MasterrecordFile, mLocalUnencryptedFilename, CryptoAction.ActionDecrypt, Masterrecord_PasswordHash, 0, False)
        If PSr = True Then 'Password is OK
            If UserRead_Part2Read(mLocalUnencryptedFilename, User_struct_admin) Then
                ' A valid record that belongs to a non-admin user is rejected.
                If Not User_struct_admin.UIR_Role = CaltaTor_UserRoles.Admin Then
                    retval = False
                Else
                    'check if its the same workspace
                    If WS_ID(Workspace.Workspace_Current_Index) <> User_struct_admin.UIR_WorkspaceID_created Then
                        ' The record has to come from this workspace, which is checked by
                        ' comparing workspace IDs.
                        LogFileAddEntry_main("(#8060) Masterrecord - Workspace mismatch." & LocalUser.UIR_Username, 2, String.Empty, Workspace.Workspace_Current_Index)
                        MessageBox.Show("Masterrecord - Workspace mismatch. ", "CaltaTor - re-initialize admin", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        retval = False
                    Else
                        retval = True
                    End If

                End If
            Else
                retval = False
            End If
        End If

        ' This message appears for every failure, so a workspace mismatch shows two messages.
        If retval = False Then
            MessageBox.Show("Error reading Masterrecord. ", "CaltaTor - re-initialize admin", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Return retval
    End Function

    ''' <summary>
    ''' Creates the local user as admin of the current workspace, but only when WorkspaceID matches
    ''' the current workspace's ID; otherwise it returns False.
    ''' </summary>
    Public Function Workspace_InitializeAdmin(WorkspaceID As String) As Boolean
        Dim Success As Boolean = False
        Dim ActiveWorkspace As Boolean
        Dim UsercreateOK As Boolean

        Dim WorkSpaceCount As Integer = Workspace_Count()
        ' When no workspaces are counted, ActiveWorkspace stays False and nothing is created.
        If WorkSpaceCount > 0 Then ActiveWorkspace = (WS_ID(Workspace.Workspace_Current_Index) = WorkspaceID)

        If ActiveWorkspace Then
            UsercreateOK = UserCreate(UserLocalData.Username, CaltaTor_UserRoles.Admin, WS_ID(Workspace.Workspace_Current_Index), True, True, Workspace.Workspace_Current_Index, True, False)
            If UsercreateOK = True Then
                Success = True
            End If
        End If

        Return Success
    End Function


#End Region
#Region "Workspace: Mount/ unmount & get informations"
    ''' <summary>
    ''' Shows "Team workspace", "Private workspace" or nothing on the main form, depending on the
    ''' current workspace.
    ''' </summary>
    Public Sub ShowWorkspaceTypeAndSecurity()
        Dim WorkspaceTypeStr As String
        ' An index of 0, meaning no workspace, compares equal to Nothing here and clears the
        ' label.
        If Workspace.Workspace_Current_Index = Nothing Then
            WorkspaceTypeStr = String.Empty
        ElseIf WS_Type(Workspace.Workspace_Current_Index) = Workspace_Type.MultiUser Then
            WorkspaceTypeStr = "Team workspace"
        Else
            WorkspaceTypeStr = "Private workspace"
        End If

        Form_CaltaTor.WorkspaceType_Label.Text = WorkspaceTypeStr
        Form_CaltaTor.WorkspaceType_Label.Visible = True

        'SECURITY Level
        If WorkspaceTypeStr <> String.Empty Then
            Select Case Workspace.Workspace_ActiveFilesystemType
                Case FileSystemCommandType.OperatingSystem, FileSystemCommandType.SFTP_via_local
                Case FileSystemCommandType.SFTP
                Case Else
                    'NOOP
            End Select
        End If
    End Sub

    ''' <summary>
    ''' For CaltaTor-hosted workspaces, replaces the stored credentials with the ones returned for
    ''' the license and pings all servers. Any other hoster leaves Status at its default, False.
    ''' </summary>
    Public Function Workspace_Mount_GetAndVerifyServerCoordinates(workspace_index As Integer, showMessages As Boolean) As Boolean

        Dim Status As Boolean
        Dim retval As Integer
        If WS_Hoster(workspace_index) = Workspace_Hoster.CaltaTor Then
            Dim accountNo As String = WS_SFTP_Root(workspace_index)  'Account no comes in as "..DR0023890123
            Dim CaltaTorWorkspaceLicenseNo As String = WS_Storage_License(workspace_index)
            ' The values copied below come from the CaltaTorStorage_* arrays; they are copied only
            ' after this call has succeeded.
            Status = LicenseHandling.LicenseVerify_GetCaltaTorStorageAccessCoordinates(CaltaTorWorkspaceLicenseNo, False, accountNo)
            If Status = False Then Return False

            WS_sftp_UserName1(workspace_index) = CaltaTorStorage_Server_Login(1)
            WS_sftp_UserName2(workspace_index) = CaltaTorStorage_Server_Login(2)
            WS_sftp_UserName3(workspace_index) = CaltaTorStorage_Server_Login(3)

            WS_sftp_Password1(workspace_index) = CaltaTorStorage_Server_Password(1)
            WS_sftp_Password2(workspace_index) = CaltaTorStorage_Server_Password(2)
            WS_sftp_Password3(workspace_index) = CaltaTorStorage_Server_Password(3)

            WS_sftp_Adress1(workspace_index) = CaltaTorStorage_Server_IP(1)
            WS_sftp_Adress2(workspace_index) = CaltaTorStorage_Server_IP(2)
            WS_sftp_Adress3(workspace_index) = CaltaTorStorage_Server_IP(3)

            WS_sftp_Port1(workspace_index) = CaltaTorStorage_Server_Port(1)
            WS_sftp_Port2(workspace_index) = CaltaTorStorage_Server_Port(2)
            WS_sftp_Port3(workspace_index) = CaltaTorStorage_Server_Port(3)

            ' retval receives the ping detail, but only newstatus decides the result.
            Dim newstatus As Boolean = SQL_File.SQL_PingAllServers(workspace_index, retval)
            If newstatus = False Then
                If showMessages = True Then
                    MessageBox.Show("One or more Drives could not be accessed. Potential failure sources include (temporary) network and ISP failures. Check your internet connection and try again.", "CaltaTor - Mount CaltaTor Workspace Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Status = False
            End If
        End If
        Return Status
    End Function

    ''' <summary>
    ''' Mounts a workspace file and updates the UI. It checks the license limit, reads and activates
    ''' the settings through Workspace_Read_Settings, initialises the local user when asked, and
    ''' records the file in the last-used list. On failure the previous workspace index is restored,
    ''' unless the read was blocked (busy) or this was an edit. AllowWorkspaceMount guards against
    ''' nested mounts and is set again before the final return.
    ''' </summary>
    Public Function Workspace_Mount(workspace_name As String, PathFileName As String, Edit_Use_Case As Boolean, InitializeUser As Boolean, check_for_files_to_check_in As Boolean, WorkspacePassword As String, ByRef busy As Boolean, UseCase_GenerateNewWorkspace As Boolean, enforceMaxNumberofWorkspaces As Boolean, ByRef CancelHit As Boolean) As Boolean
        Dim success As Boolean = False
        Dim newuseradded As Boolean = False
        ' A mount started while another one is running returns True at once without doing
        ' anything.
        If GlobalVariables.AllowWorkspaceMount = False Then Return True
        GlobalVariables.AllowWorkspaceMount = False
        Dim mydate As Date
        Dim key As String = Nothing
        Dim mystatus As LicenseStatusEnum
        Dim LicenseHandlingVersion As CaltaTor_Version
        Dim CodeHasExpired As Boolean
        'Did the workspace hit the license limit? On load, exit workspace.
        LicenseHandling.LicenseVerify(True, CustomMySettings.Retrieve("LicenseKey"), LicenseHandlingVersion, mystatus, key, mydate, CodeHasExpired)
        ' When the license check reports expiry the GUI is switched first; the mount is refused
        ' only when enforceMaxNumberofWorkspaces is set.
        If CodeHasExpired Then
            LicenseHandling.GUISettingForLicenseAndWorkspaceType(False, -1)
            If enforceMaxNumberofWorkspaces Then
                MessageBox.Show("The maximum number of concurrent workspaces is reached. Close a workspace to free up space or consider upgrading your CaltaTor license at www.vendor.example ", "CaltaTor - Mount Workspace", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GlobalVariables.AllowWorkspaceMount = True
                Return False
            End If
        End If
        Form_InformationPanelSmall.InfoMiniPanel("Mounting workspace", "", False, False, True, False, False)

        'keep the current workspace in memory
        Dim Workspacename As String = Workspace.WS_Name(Workspace.Workspace_Current_Index)
        ' The old index is kept so that a failed read can switch back to the previously active
        ' workspace.
        Dim old_index As Integer = Workspace.Workspace_Current_Index
        'try to read the new workspace
        success = Workspace_Read_Settings(workspace_name, PathFileName, Edit_Use_Case, check_for_files_to_check_in, False, busy, UseCase_GenerateNewWorkspace, CancelHit)
        If success Then
            If Edit_Use_Case = False Then
                'make sure that the local user is initialized for this workspace / add to userlocaldata.xml file
                If InitializeUser Then
                    If UserInitialize(Workspace.Workspace_Current_Index, newuseradded) = False Then
                        success = False
                        LogFileAddEntry_main("(#2010) User initialization/ workspace mount failed " & LocalUser.UIR_Username, 2, String.Empty, Workspace.Workspace_Current_Index)
                    End If
                End If
            End If
            LogFileAddEntry_main("Mounting workspace", 1, String.Empty, Workspace.Workspace_Current_Index)
        Else
            'Reload the last workspace
            If busy = False Then
                ' When busy is True the read never started and the index was left alone, so there
                ' is nothing to restore.
                If Edit_Use_Case = False Then Workspace.Workspace_Current_Index = old_index
            End If
        End If
        ' Only successful mounts are moved to the front of the last-used list.
        If success Then Workspace_lastused(PathFileName)

        ShowWorkspaceTypeAndSecurity()
        LicenseHandling.GUISettingForLicenseAndWorkspaceType(False, -1)

        ' An activated user gets the full tree; otherwise only the root text changes.
        If LocalUser.UIR_Activated Then
            TreeView_Populate(RootText.Show_WorkspaceRootname)
        Else
            If Code_UserHandling.IsWorkspaceActive() = False Then
                TreeView_SetRootText(RootText.Show_WorkspaceLoadedButUserNotActivated)
            Else
                TreeView_SetRootText(RootText.Show_WorkspaceRootname)
            End If
        End If
        Form_InformationPanelSmall.InfoMiniPanel("Updating user list", "...", False, False, True, False, False)
        UserGetList(False, Workspace.Workspace_Current_Index)
        Form_InformationPanelSmall.InfoMiniPanel("Mounting workspace", "", False, True, True, False, False)
        Form_InformationPanelSmall.InfoMiniPanel("Updating user list", "done", False, True, True, False, False)
        LicenseHandling.Thread_CallingHome("workspace mount")
        GlobalVariables.AllowWorkspaceMount = True
        Return success
    End Function

    ''' <summary>
    ''' Maintains the most-recently-used list of workspace files in the LastUsedWorkspaces setting,
    ''' one path per CRLF-separated line. A given path is moved or inserted at the front, and the
    ''' list is cut to ten entries before saving. An empty path only reads the list. Returns the
    ''' resulting list.
    ''' </summary>
    Public Function Workspace_lastused(PathFileName As String) As List(Of String)
        Dim lastusedworkspacesdoc As String

        Dim ListWorkspaces As New List(Of String)
        Dim position As Integer
        lastusedworkspacesdoc = CustomMySettings.Retrieve("LastUsedWorkspaces")

        ListWorkspaces.Clear()

        ' After splitting, blank lines are dropped, including the one produced by the leading CRLF
        ' written below.
        If Not lastusedworkspacesdoc = String.Empty Then
            'parse
            ListWorkspaces = Split(lastusedworkspacesdoc, vbCrLf).ToList

            'remove non existing entries
            ListWorkspaces.RemoveAll(Function(str) String.IsNullOrWhiteSpace(str))
        End If


        If Trim(PathFileName) <> String.Empty Then
            ' IndexOf matches exact text, so paths that differ only in case count as different
            ' entries.
            position = ListWorkspaces.IndexOf(PathFileName)
            If position >= 0 Then
                ListWorkspaces.RemoveAt(position)
                ListWorkspaces.Insert(0, PathFileName)
            Else
                ' Example: the list [B, C] becomes [A, B, C] when A is mounted; mounting C again
                ' gives [C, A, B].
                ListWorkspaces.Insert(0, PathFileName)
            End If

            'cut the list down to 10
            If ListWorkspaces.Count >= 10 Then ListWorkspaces.RemoveRange(10, ListWorkspaces.Count - 10)

            ' Every entry is prefixed with CRLF, so the stored text starts with an empty line that
            ' the parser above removes.
            lastusedworkspacesdoc = String.Empty
            For Each line In ListWorkspaces
                lastusedworkspacesdoc = lastusedworkspacesdoc & vbCrLf & line
            Next
            CustomMySettings.Store("LastUsedWorkspaces", lastusedworkspacesdoc)
        End If

        Return ListWorkspaces
    End Function

    ''' <summary>
    ''' Reads and activates a workspace. If a workspace of that name is already mounted, it only
    ''' switches the globals to its slot, reconnects SFTP and refreshes the tree. Otherwise it
    ''' decrypts the chosen workspace file into a temp file, parses the attributes and verifies the
    ''' password. It then either fills the setup form (edit), or stores everything in a free slot,
    ''' connects, tests the drives and makes that slot current. AllowWorkspaceActivation blocks
    ''' nested calls; a blocked call sets busy and returns False.
    ''' </summary>
    Public Function Workspace_Read_Settings(workspace_name As String, workspace_pathfile As String, Edit_Use_Case As Boolean, check_for_files_to_check_in As Boolean, PerformconsistencyCheck As Boolean, ByRef busy As Boolean, UseCase_GenerateNewWorkspace As Boolean, ByRef CancelHit As Boolean) As Boolean
        Dim IsWorkspaceFromSameDeviceAsPreviouslyOpenedWorkspace As Boolean
        Dim DBPWRet As Boolean

        Dim index As Integer
        Dim freeIndex As Integer
        Dim ret As Boolean
        Dim FilecheckOK As Boolean

        Dim FileTempFreePath As String
        Dim DRIVETemp As Integer
        Dim SkipReason As Boolean
        Dim SecretPassword As String = Nothing
        Dim WorkspaceFilePassword As String
        Dim PSr As Boolean
        Dim pathfile_fileID As Integer

        Dim PathFileName_fileInput As String
        Dim PathFileName_fileOutput As String
        Dim PathFileName_fileTemp As String
        Dim PathFileName_fileOutput_old As String

        Dim filename_trans As String = String.Empty
        Dim FileTempPathFile As String = String.Empty
        Dim pathfileTEMP As String = String.Empty
        Dim user_pwhash_Wire As String = String.Empty
        Dim FilenameFromConfig As String

        Dim PathFileName_Workspace_phrase As String = String.Empty
        Dim PathFileName_Workspace_license As String = String.Empty
        Dim PathFileName_Workspace_Type As Workspace_Type
        Dim PathFileName_Workspace_Hoster As Workspace_Hoster
        Dim PathFileName_Workspace_UniqueID As String = String.Empty
        Dim PathFileName_File_System_Type As String = String.Empty
        Dim PathFileName_UserHandling As Integer
        Dim PathFileName_StorageSetup As Boolean
        Dim PathFileName_CaltaTor_SFTP_Root As String = String.Empty
        Dim PathFileName_CaltaTor_FragmentDir1 As String = String.Empty
        Dim PathFileName_SFTP_UserName1 As String = String.Empty
        Dim PathFileName_SFTP_Password1 As String = String.Empty
        Dim PathFileName_SFTP_Adress1 As String = String.Empty
        Dim PathFileName_SFTP_Port1 As String = String.Empty
        Dim PathFileName_CaltaTor_FragmentDir2 As String = String.Empty
        Dim PathFileName_SFTP_UserName2 As String = String.Empty
        Dim PathFileName_SFTP_Password2 As String = String.Empty
        Dim PathFileName_SFTP_Adress2 As String = String.Empty
        Dim PathFileName_SFTP_Port2 As String = String.Empty
        Dim PathFileName_CaltaTor_FragmentDir3 As String = String.Empty
        Dim PathFileName_SFTP_UserName3 As String = String.Empty
        Dim PathFileName_SFTP_Password3 As String = String.Empty
        Dim PathFileName_SFTP_Adress3 As String = String.Empty
        Dim PathFileName_SFTP_Port3 As String = String.Empty
        Dim PathFileName_CaltaTor_TempDirectory As String = String.Empty
        Dim PathFileName_DPW_Hash As String = String.Empty
        Dim Pathfilename_CaltaTor_SFTP_Root1 As String = String.Empty
        Dim Pathfilename_CaltaTor_SFTP_Root2 As String = String.Empty
        Dim Pathfilename_CaltaTor_SFTP_Root3 As String = String.Empty
        Dim PathfileName_SFTP_Local_Cache As Boolean
        Dim PathFileName_Simple_DC As String = String.Empty

        pathfileTEMP = String.Empty
        filename_trans = String.Empty
        user_pwhash_Wire = String.Empty
        CancelHit = False

        If Not GlobalVariables.AllowWorkspaceActivation Then
            busy = True
            Return False
        End If
        busy = False

        GlobalVariables.AllowWorkspaceActivation = False

        ' A workspace name and a path must not both be given; in that case the call returns False
        ' without doing anything else.
        If workspace_name.Length > 0 And workspace_pathfile.Length > 0 Then
            GlobalVariables.AllowWorkspaceActivation = True
            Return False
        End If

        IsWorkspaceFromSameDeviceAsPreviouslyOpenedWorkspace = False

        'Request User Input: Add and delete changes before Exit
        If check_for_files_to_check_in = True Then
            ' When the exit preparation returns False, the current workspace is exited and
            ' CancelHit reports the cancellation to the caller.
            ret = Workspace_Exit_AskAndPrepare(True)
            If ret = False Then
                Workspace_Exit_DoIt(Workspace.Workspace_Current_Index)
                GlobalVariables.AllowWorkspaceActivation = True
                CancelHit = True
                Return False
            End If
        End If
        'Workspace currently mounted?
        index = Workspace_Get_Index(workspace_name, False, freeIndex)

        ' An index of 1 or more means a mounted workspace of that name already has a slot.
        If index >= 1 Then
            ' The path stored in that slot replaces the one passed in.
            workspace_pathfile = Workspace.WS_PathFile(index)
            'Disconnect SFTP if sftp connection is active for the last workspace
            If Workspace.Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP Or Workspace.Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP_via_local Then SFTP_File.SFTP_LoginLogout(False, Workspace.Workspace_Current_Index, SkipReason)
            'Workspace currently mounted
            'Workspace found in index(List)
            Workspace.Workspace_Current_Index = index
            ' The drive globals are derived from the slot. Direct types use the fragment
            ' directories as they are; via_local types replace the SYNCn placeholder with
            ' UploadDirectoryRoot.
            Workspace.Workspace_ActiveFilesystemType = WS_FileSystemType(index)
            SFTP_Root = Workspace.WS_SFTP_Root(index)
            CaltaTorLocalTempWorkingDirectory = Workspace.WS_CaltaTor_TempDirectory(index)
            Select Case Workspace.Workspace_ActiveFilesystemType
                Case FileSystemCommandType.OperatingSystem, FileSystemCommandType.SFTP, FileSystemCommandType.CaltaTorSQL
                    CaltaTorDirectory1 = Workspace.WS_CaltaTor_FragmentDirectory1(index)
                    CaltaTorDirectory2 = Workspace.WS_CaltaTor_FragmentDirectory2(index)
                    CaltaTorDirectory3 = Workspace.WS_CaltaTor_FragmentDirectory3(index)
                Case FileSystemCommandType.SFTP_via_local, FileSystemCommandType.CaltaTorSQL_via_local
                    CaltaTorDirectory1 = Replace(Workspace.WS_CaltaTor_FragmentDirectory1(index), "SYNC1", UploadDirectoryRoot)
                    CaltaTorDirectory2 = Replace(Workspace.WS_CaltaTor_FragmentDirectory2(index), "SYNC2", UploadDirectoryRoot)
                    CaltaTorDirectory3 = Replace(Workspace.WS_CaltaTor_FragmentDirectory3(index), "SYNC3", UploadDirectoryRoot)
                Case Else
            End Select
            ' The slot's temp folder is prepared before any SFTP login, and a failure aborts the
            ' switch.
            If SetUpTemporaryWorkingDirectory(True, True) = False Then
                AuditTrailAddEvent("Loading Workspace", "Failed", "Temporary directory not available")
                GlobalVariables.AllowWorkspaceActivation = True
                Return False
            End If
            If Workspace.Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP Then
                ' Result 3 is a full login. 1 aborts the switch, and 2 shows the same message but
                ' continues.
                Select Case SFTP_File.SFTP_LoginLogout(True, index, SkipReason)
                    Case 3
                    Case 1
                        MessageBox.Show("One or more of the Drives could not be accessed. Make sure all Drives are online. ", "CaltaTor - Mount SFTP Workspace Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        AuditTrailAddEvent("Loading SFTP Workspace", "Failed", "Drive not available for: " & workspace_pathfile)
                        GlobalVariables.AllowWorkspaceActivation = True
                        Return False
                    Case 2
                        MessageBox.Show("One or more of the Drives could not be accessed. Make sure all Drives are online. ", "CaltaTor - Mount SFTP Workspace Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        AuditTrailAddEvent("Loading SFTP Workspace", "Failed", "Drive not available for: " & workspace_pathfile)
                        GlobalVariables.AllowWorkspaceActivation = True
                    Case Else
                End Select

            End If

            TreeView_Populate(RootText.Show_WorkspaceRootname)

            Dim consistencyreturn As Boolean

            If PerformconsistencyCheck Then
                consistencyreturn = ConsistencyCheck(True, True, FilecheckOK, ConsistencyCheckAction.GivenFileonly, False)
                If consistencyreturn = False Then
                    'Consistency Issues
                    Select Case MessageBox.Show("Consistency check failed. To avoid data loss verify the File System now." & vbCrLf & vbCrLf & "Verify the File System?", "CaltaTor - File Analysis", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Case DialogResult.Yes
                            GlobalVariables.Consistency_Autorepair = False
                            Form_Consistency_Check.ShowDialog()
                        Case Else
                            'NOOP
                    End Select
                End If

            End If
            ' Cached paths are dropped before the drives of the switched-to workspace are tested
            ' in quick mode.
            PathCacheEmpty()
            GetSetCaltaTorDriveStatistics(True, True)

            AuditTrailAddEvent("Loading Workspace", "OK", workspace_name)
            GlobalVariables.AllowWorkspaceActivation = True


            Return True
        Else
            'Workspace currently not mounted
            'Workspace currenly not found in index(List)
            If workspace_pathfile = String.Empty Then
                Form_CaltaTor.OpenFileDialog1.Multiselect = False
                Form_CaltaTor.OpenFileDialog1.Title = "CaltaTor - Please Select a Workspace File"
                Form_CaltaTor.OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
                Form_CaltaTor.OpenFileDialog1.Filter = "CaltaTor files (*" & FileExtension_CaltaTor & ")|*" & FileExtension_CaltaTor & "|All files (*.*)|*.*"
                Form_CaltaTor.OpenFileDialog1.FilterIndex = 1

                Form_CaltaTor.OpenFileDialog1.FileName = workspace_name

                Dim RetMessage As Integer = Form_CaltaTor.OpenFileDialog1.ShowDialog()
                ' 2 is DialogResult.Cancel, which ends the read with False.
                If RetMessage = 2 Then
                    GlobalVariables.AllowWorkspaceActivation = True
                    Return False
                End If
                workspace_pathfile = Form_CaltaTor.OpenFileDialog1.FileName
            End If

            If workspace_pathfile = String.Empty Then Return False

            'Get Work file and decrypt
            PathFileName_fileInput = workspace_pathfile

            PathFileName_fileOutput = IO.Path.GetDirectoryName(workspace_pathfile)
            Dim PathFileName_Signum As String = String.Empty
            ' The decrypted settings go to a random file name in the workspace file's own folder,
            ' not in the temp folder, and that file is wiped after parsing.
            FileTempPathFile = RandomFileNameFunctionCount(PathFileName_Signum, GenerateRandomString(20, True), PathFileName_fileOutput)
            PathFileName_fileTemp = IO.Path.Combine(PathFileName_fileOutput, FileTempPathFile)
            ' Here the password is requested for the full workspace path.
            WorkspaceFilePassword = GetPassword(CaltaTor_FileType.Workspace, workspace_pathfile)

            'Decrypt Metadatafile
            PSr = EncryptOrDecryptFile(PathFileName_fileInput, PathFileName_fileTemp, CryptoAction.ActionDecrypt, WorkspaceFilePassword, 0, True)

            'failure - read
            If PSr = False Then
                'error in encryption
                Try
                    ' A failed decryption may leave a partial temp file; it is removed and any
                    ' error is ignored.
                    FAC.FileAccessController_FileDelete(PathFileName_fileTemp, index)
                Catch ex As Exception
                End Try
                GlobalVariables.AllowWorkspaceActivation = True
                Return False
            End If
            'Read XML tree and load into XMLDoc
            Dim objXMLDoc As New Xml.XmlDocument
            ' A missing required attribute throws, and the catch clears the name so the file is
            ' reported as corrupt. Workspace_Hoster and CaltaTor_Storage_License are optional with
            ' defaults, and SimpleSetupPath may be absent.
            Try
                objXMLDoc.Load(PathFileName_fileTemp)
                ' Every child of the root overwrites the same variables, so with several children
                ' the last one wins.
                For index2 = 0 To objXMLDoc.DocumentElement.ChildNodes.Count - 1
                    With objXMLDoc.DocumentElement.ChildNodes(index2)
                        PathFileName_Workspace_phrase = .Attributes("Workspace_Name").Value
                        PathFileName_Workspace_Type = .Attributes("Workspace_Type").Value
                        Try
                            ' For a missing optional attribute .Attributes(...) gives Nothing and
                            ' .Value throws; the inner Try turns that into a default.
                            PathFileName_Workspace_Hoster = .Attributes("Workspace_Hoster").Value
                        Catch ex As Exception
                            PathFileName_Workspace_Hoster = Workspace_Hoster.PrivateUser
                        End Try
                        Try
                            PathFileName_Workspace_license = .Attributes("CaltaTor_Storage_License").Value
                        Catch ex As Exception
                            PathFileName_Workspace_license = String.Empty
                        End Try

                        PathFileName_Workspace_UniqueID = .Attributes("Workspace_UniqueID").Value
                        PathFileName_File_System_Type = .Attributes("File_System_Type").Value
                        PathFileName_UserHandling = .Attributes("TypeUserHandling").Value
                        PathFileName_StorageSetup = .Attributes("StorageSetup").Value

                        PathFileName_CaltaTor_SFTP_Root = .Attributes("SFTP_Root").Value
                        PathFileName_CaltaTor_FragmentDir1 = .Attributes("CaltaTor_FragmentDir1").Value
                        filename_trans = .Attributes("Storage_Type1").Value
                        FilenameFromConfig = .Attributes("PW1").Value
                        PathFileName_SFTP_UserName1 = .Attributes("SFTP_UserName1").Value
                        PathFileName_SFTP_Password1 = .Attributes("SFTP_Password1").Value
                        PathFileName_SFTP_Adress1 = .Attributes("SFTP_Adress1").Value
                        PathFileName_SFTP_Port1 = .Attributes("SFTP_Port1").Value

                        PathFileName_CaltaTor_FragmentDir2 = .Attributes("CaltaTor_FragmentDir2").Value
                        filename_trans = .Attributes("Storage_Type2").Value
                        FilenameFromConfig = .Attributes("PW2").Value
                        PathFileName_SFTP_UserName2 = .Attributes("SFTP_UserName2").Value
                        PathFileName_SFTP_Password2 = .Attributes("SFTP_Password2").Value
                        PathFileName_SFTP_Adress2 = .Attributes("SFTP_Adress2").Value
                        PathFileName_SFTP_Port2 = .Attributes("SFTP_Port2").Value

                        PathFileName_CaltaTor_FragmentDir3 = .Attributes("CaltaTor_FragmentDir3").Value
                        filename_trans = .Attributes("Storage_Type3").Value
                        FilenameFromConfig = .Attributes("PW3").Value
                        PathFileName_SFTP_UserName3 = .Attributes("SFTP_UserName3").Value
                        PathFileName_SFTP_Password3 = .Attributes("SFTP_Password3").Value
                        PathFileName_SFTP_Adress3 = .Attributes("SFTP_Adress3").Value
                        PathFileName_SFTP_Port3 = .Attributes("SFTP_Port3").Value

                        PathFileName_CaltaTor_TempDirectory = .Attributes("CaltaTor_TempDirectory").Value

                        PathFileName_DPW_Hash = .Attributes("DPW_Hash").Value

                        Pathfilename_CaltaTor_SFTP_Root1 = .Attributes("CaltaTor_SFTPDir1").Value
                        Pathfilename_CaltaTor_SFTP_Root2 = .Attributes("CaltaTor_SFTPDir2").Value
                        Pathfilename_CaltaTor_SFTP_Root3 = .Attributes("CaltaTor_SFTPDir3").Value
                        PathfileName_SFTP_Local_Cache = .Attributes("use_SFTP_Local_Cache").Value
                        If objXMLDoc.DocumentElement.ChildNodes(index2).Attributes("SimpleSetupPath") Is Nothing Then
                            'dummy - no action taken
                        Else
                            PathFileName_Simple_DC = .Attributes("SimpleSetupPath").Value
                        End If

                        If Trim(PathFileName_CaltaTor_TempDirectory) = String.Empty Then
                            PathFileName_CaltaTor_TempDirectory = GlobalVariables.CaltaTorLocalTempWorkingDirectory
                        Else
                            If Not IO.Directory.Exists(PathFileName_CaltaTor_TempDirectory) Then PathFileName_CaltaTor_TempDirectory = GlobalVariables.CaltaTorLocalTempWorkingDirectory
                        End If
                        ' The value stored in the slot is always the current global temp folder,
                        ' not the one found in the file.
                        PathFileName_CaltaTor_TempDirectory = GlobalVariables.CaltaTorLocalTempWorkingDirectory


                    End With
                Next
            Catch ex As Exception
                SystemLog(ex.Message & " 129", True)
                PathFileName_Workspace_phrase = String.Empty
            End Try

            ' The decrypted plain file is overwritten twice and deleted as soon as parsing is
            ' done, before any validation.
            FileNuke(PathFileName_fileTemp, 2)


            ' A parse error clears the name, so corrupt files and files without a name both end
            ' here.
            If Trim(PathFileName_Workspace_phrase) = String.Empty Then
                MsgBox("Loading Workspace failed. File is corrupt.", , Nothing)
                AuditTrailAddEvent("Loading Workspace", "Failed", "Workspace Name is empty: " & workspace_pathfile)
                GlobalVariables.AllowWorkspaceActivation = True
                Return False
            End If
            If Trim(PathFileName_Workspace_UniqueID) = String.Empty Then
                MsgBox("Loading Workspace failed. Workspace ID is corrupt.", , Nothing)
                AuditTrailAddEvent("Loading Workspace", "Failed", "Corupt workspace ID ")
                GlobalVariables.AllowWorkspaceActivation = True
                Return False
            End If

            ' For a newly generated workspace the password is taken from WS_DPW at the index
            ' looked up above, and no prompt is shown.
            If UseCase_GenerateNewWorkspace Then
                SecretPassword = WS_DPW(index)
            Else

                Workspace_DPW_Action = PasswordAction.DPWJustInput
                Workspace.Workspace_Current_Index = index
                ' Without a stored password, or at index 0, a private workspace asks the user
                ' through the password dialog; team workspaces skip the prompt.
                If WS_DPW(index) = Nothing Or WS_DPW(index) = String.Empty Or index = 0 Then ' use XML file to get password

                    If PathFileName_Workspace_Type = Workspace_Type.SingleUser Then
                        'Check Password for private workspace
                        Global_TemporaryWorkspaceVariables.NameOfWorkspace = PathFileName_Workspace_phrase
                        Form_Password_DPW.ShowDialog()
                        Dim ListOfKeyFilesCounted As String() = Global_TemporaryWorkspaceVariables.ListOfKeyFiles
                        ' The secret combines the typed password with any key files chosen in the
                        ' dialog.
                        SecretPassword = Password_Generate_fromTextAndKeyfiles(Global_TemporaryWorkspaceVariables.Password1, ListOfKeyFilesCounted)
                        If Trim(SecretPassword) = String.Empty Or
                                Global_TemporaryWorkspaceVariables.ButtonPressed = WorkspaceSetupActions.Cancel Then
                            GlobalVariables.AllowWorkspaceActivation = True
                            Return False
                        End If
                    Else
                        user_pwhash_Wire = 1
                    End If

                Else
                    SecretPassword = WS_DPW(index)
                End If
                pathfileTEMP = Password_CalculateHash(SecretPassword)
            End If

            If UseCase_GenerateNewWorkspace Then

            Else
                'compare DPW to Config DPW?

                PathFileName_fileOutput_old = Workspace.Workspace_Current_Index
                ' Verification runs against slot 0. The file's DPW hash is placed there and the
                ' current index is switched to 0 for the check, then restored from
                ' PathFileName_fileOutput_old, which only holds the old index.
                Workspace.Workspace_Current_Index = 0
                Workspace_DPW_Action = PasswordAction.DPWVerify
                WS_DPWHASH(Workspace.Workspace_Current_Index) = PathFileName_DPW_Hash

                ' Private workspaces are verified as coming from the same device as before; team
                ' workspaces are not.
                If PathFileName_Workspace_Type = Workspace_Type.SingleUser Then
                    IsWorkspaceFromSameDeviceAsPreviouslyOpenedWorkspace = True
                Else
                    IsWorkspaceFromSameDeviceAsPreviouslyOpenedWorkspace = False
                End If
                DBPWRet = Password_HandleProcess_DPW(SecretPassword, IsWorkspaceFromSameDeviceAsPreviouslyOpenedWorkspace, _
                                                     Global_TemporaryWorkspaceVariables.ListOfKeyFiles, Global_TemporaryWorkspaceVariables.Password2)
                Workspace.Workspace_Current_Index = PathFileName_fileOutput_old
                ' A wrong password aborts only private workspaces; team workspaces continue.
                If DBPWRet = False Then
                    If PathFileName_Workspace_Type = Workspace_Type.SingleUser Then
                        AuditTrailAddEvent("Loading Workspace", "Failed", "Wrong Password for: " & workspace_pathfile)
                        GlobalVariables.AllowWorkspaceActivation = True
                        Return False
                    Else
                        user_pwhash_Wire = 1
                    End If
                End If
            End If

            ' Edit mode only fills the setup form from the file; no slot is taken and no drive is
            ' contacted.
            If Edit_Use_Case Then

                pathfile_fileID = index
                Workspace.WS_ID(pathfile_fileID) = PathFileName_Workspace_UniqueID
                Form_Setup_Workspace.WorkspaceName_Label.Text = PathFileName_Workspace_phrase

                Form_Setup_Workspace.CaltaTor_TempDrive_Label.Text = PathFileName_CaltaTor_TempDirectory
                Form_Setup_Workspace.SFTP_Root_Label.Text = PathFileName_CaltaTor_SFTP_Root

                If PathFileName_UserHandling = UserHandling.Advanced Then
                    Form_Setup_Workspace.UserManagementAdvancedRadioButton.Checked = True
                    Form_Setup_Workspace.UserManagementSimpleRadioButton.Checked = False
                Else
                    Form_Setup_Workspace.UserManagementSimpleRadioButton.Checked = True
                    Form_Setup_Workspace.UserManagementAdvancedRadioButton.Checked = False
                End If

                'Simple User setup
                Form_Setup_Workspace.SimpleDrive_Label.Text = PathFileName_Simple_DC

                ' SFTP and SFTP_via_local open the SFTP tab with all three server entries; every
                ' other type opens the Windows share tab with the three fragment folders.
                If PathFileName_File_System_Type = FileSystemCommandType.SFTP Or
                        PathFileName_File_System_Type = FileSystemCommandType.SFTP_via_local Then
                    Code_UserHandling.tabs_StorageTabSetFocus(StorageTabTypeSelectionValues.SFTP)
                    Form_Setup_Workspace.SFTPIP_TextBox1.Text = PathFileName_SFTP_Adress1
                    Form_Setup_Workspace.SFTPIP_TextBox2.Text = PathFileName_SFTP_Adress2
                    Form_Setup_Workspace.SFTPIP_TextBox3.Text = PathFileName_SFTP_Adress3

                    Form_Setup_Workspace.SFTPPort_TextBox1.Text = PathFileName_SFTP_Port1
                    Form_Setup_Workspace.SFTPPort_TextBox2.Text = PathFileName_SFTP_Port2
                    Form_Setup_Workspace.SFTPPort_TextBox3.Text = PathFileName_SFTP_Port3

                    Form_Setup_Workspace.SFTPPassword_TextBox1.Text = PathFileName_SFTP_Password1
                    Form_Setup_Workspace.SFTPPassword_TextBox2.Text = PathFileName_SFTP_Password2
                    Form_Setup_Workspace.SFTPPassword_TextBox3.Text = PathFileName_SFTP_Password3

                    Form_Setup_Workspace.SFTPUser_TextBox1.Text = PathFileName_SFTP_UserName1
                    Form_Setup_Workspace.SFTPUser_TextBox2.Text = PathFileName_SFTP_UserName2
                    Form_Setup_Workspace.SFTPUser_TextBox3.Text = PathFileName_SFTP_UserName3

                    Form_Setup_Workspace.SFTP_UseLocalCache_CheckBox.Checked = PathfileName_SFTP_Local_Cache

                Else
                    Code_UserHandling.tabs_StorageTabSetFocus(StorageTabTypeSelectionValues.WindowsShare)

                    Form_Setup_Workspace.CaltaTor_Drive1_Label.Text = PathFileName_CaltaTor_FragmentDir1
                    Form_Setup_Workspace.CaltaTor_Drive2_Label.Text = PathFileName_CaltaTor_FragmentDir2
                    Form_Setup_Workspace.CaltaTor_Drive3_Label.Text = PathFileName_CaltaTor_FragmentDir3
                End If

                If PathFileName_Workspace_Type = Workspace_Type.SingleUser Then
                    Form_Setup_Workspace.TeamFunctionsEnabledRadioButton.Checked = False
                Else
                    Form_Setup_Workspace.TeamFunctionsEnabledRadioButton.Checked = True
                End If
                Form_Setup_Workspace.Refresh()
                Form_Setup_Workspace.Update()
            Else
                'Add a workspace entry to the dropdown
                index = Workspace_Get_Index(PathFileName_Workspace_phrase, False, freeIndex)
                ' Names must be unique among mounted workspaces, and the name checked is the one
                ' inside the file, not the file name.
                If index > 0 Then
                    MsgBox("A Workspace with the Name '" & PathFileName_Workspace_phrase & "' is mounted already.", , Nothing)
                    AuditTrailAddEvent("Mount Workspace", "Failed - mounted already", PathFileName_Workspace_phrase)
                    GlobalVariables.AllowWorkspaceActivation = True
                    Return False
                End If

                'Whatever Temp is set to in the XML - we keep it

                FileTempFreePath = GlobalVariables.CaltaTorLocalTempWorkingDirectory
                ' The temp folder is switched before the slot is filled. If it cannot be prepared,
                ' the previous folder is put back and the mount fails.
                GlobalVariables.CaltaTorLocalTempWorkingDirectory = PathFileName_CaltaTor_TempDirectory
                If Not SetUpTemporaryWorkingDirectory(True, True) Then
                    'Reset temp path to previous Directory or to standard
                    GlobalVariables.CaltaTorLocalTempWorkingDirectory = FileTempFreePath
                    AuditTrailAddEvent("Loading Workspace", "Failed", "Temporary directory is unavailable: " & workspace_pathfile)
                    GlobalVariables.AllowWorkspaceActivation = True
                    Return False
                End If

                ' All settings go into the free slot found by Workspace_Get_Index; that slot
                ' becomes current only after the connection checks below.
                WS_ID(freeIndex) = PathFileName_Workspace_UniqueID
                WS_DPW(freeIndex) = SecretPassword
                WS_FileSystemType(freeIndex) = PathFileName_File_System_Type
                WS_Type(freeIndex) = PathFileName_Workspace_Type
                WS_Hoster(freeIndex) = PathFileName_Workspace_Hoster
                WS_Storage_License(freeIndex) = PathFileName_Workspace_license
                WS_SFTP_Root(freeIndex) = PathFileName_CaltaTor_SFTP_Root
                WS_UserManagement(freeIndex) = PathFileName_UserHandling
                WS_CaltaTor_FragmentDirectory1(freeIndex) = PathFileName_CaltaTor_FragmentDir1
                WS_CaltaTor_FragmentDirectory2(freeIndex) = PathFileName_CaltaTor_FragmentDir2
                WS_CaltaTor_FragmentDirectory3(freeIndex) = PathFileName_CaltaTor_FragmentDir3
                WS_CaltaTor_TempDirectory(freeIndex) = PathFileName_CaltaTor_TempDirectory
                WS_DPWHASH(freeIndex) = PathFileName_DPW_Hash
                WS_Error_Count(freeIndex) = 0

                'Cloud Nr.1
                WS_sftp_UserName1(freeIndex) = PathFileName_SFTP_UserName1
                WS_sftp_Password1(freeIndex) = PathFileName_SFTP_Password1
                WS_sftp_Adress1(freeIndex) = PathFileName_SFTP_Adress1
                WS_sftp_Port1(freeIndex) = PathFileName_SFTP_Port1
                'Cloud Nr.2
                WS_sftp_UserName2(freeIndex) = PathFileName_SFTP_UserName2
                WS_sftp_Password2(freeIndex) = PathFileName_SFTP_Password2
                WS_sftp_Adress2(freeIndex) = PathFileName_SFTP_Adress2
                WS_sftp_Port2(freeIndex) = PathFileName_SFTP_Port2
                'Cloud Nr.3
                WS_sftp_UserName3(freeIndex) = PathFileName_SFTP_UserName3
                WS_sftp_Password3(freeIndex) = PathFileName_SFTP_Password3
                WS_sftp_Adress3(freeIndex) = PathFileName_SFTP_Adress3
                WS_sftp_Port3(freeIndex) = PathFileName_SFTP_Port3

                WS_CaltaTor_SFTP_Directory1(freeIndex) = Pathfilename_CaltaTor_SFTP_Root1
                WS_CaltaTor_SFTP_Directory2(freeIndex) = Pathfilename_CaltaTor_SFTP_Root2
                WS_CaltaTor_SFTP_Directory3(freeIndex) = Pathfilename_CaltaTor_SFTP_Root3
                WS_CaltaTor_SFTP_UseLocalCache(freeIndex) = PathfileName_SFTP_Local_Cache
                WS_CaltaTor_SimplePath(freeIndex) = PathFileName_Simple_DC

                Select Case PathFileName_File_System_Type
                    Case FileSystemCommandType.OperatingSystem, FileSystemCommandType.SFTP, FileSystemCommandType.CaltaTorSQL
                        CaltaTorDirectory1 = WS_CaltaTor_FragmentDirectory1(freeIndex)
                        CaltaTorDirectory2 = WS_CaltaTor_FragmentDirectory2(freeIndex)
                        CaltaTorDirectory3 = WS_CaltaTor_FragmentDirectory3(freeIndex)
                    Case FileSystemCommandType.SFTP_via_local, FileSystemCommandType.CaltaTorSQL_via_local
                        CaltaTorDirectory1 = Replace(Workspace.WS_CaltaTor_FragmentDirectory1(freeIndex), "SYNC1", UploadDirectoryRoot)
                        CaltaTorDirectory2 = Replace(Workspace.WS_CaltaTor_FragmentDirectory2(freeIndex), "SYNC2", UploadDirectoryRoot)
                        CaltaTorDirectory3 = Replace(Workspace.WS_CaltaTor_FragmentDirectory3(freeIndex), "SYNC3", UploadDirectoryRoot)
                    Case Else
                End Select
                SFTP_Root = WS_SFTP_Root(freeIndex)

                ' An active SFTP session of the previous workspace is logged out before the new
                ' one logs in.
                If Workspace.Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP Then SFTP_File.SFTP_LoginLogout(False, Workspace.Workspace_Current_Index, SkipReason)

                If Workspace.WS_FileSystemType(freeIndex) = FileSystemCommandType.SFTP Then
                    ' For SFTP only a result above 2 is accepted; anything else fails the mount.
                    DRIVETemp = SFTP_File.SFTP_LoginLogout(True, freeIndex, SkipReason)
                    Select Case DRIVETemp
                        Case Is > 2
                        Case Else
                            MessageBox.Show("One or more of the Drives could not be accessed. Make sure all Drives are online. ", "CaltaTor - Mount SFTP Workspace Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            AuditTrailAddEvent("Loading SFTP Workspace", "Failed", "Drive not available for: " & workspace_pathfile)
                            GlobalVariables.AllowWorkspaceActivation = True
                            Return False
                    End Select
                End If

                ' Hosted workspaces fetch fresh server coordinates for their license and ping all
                ' servers; a failure rejects the file as invalid.
                If Workspace.WS_FileSystemType(freeIndex) = FileSystemCommandType.CaltaTorSQL Then
                    If Workspace_Mount_GetAndVerifyServerCoordinates(freeIndex, True) = False Then
                        MsgBox("This is not a valid CaltaTor workspace (#8012).", , "CaltaTor - Invalid Workspace")
                        GlobalVariables.AllowWorkspaceActivation = True
                        Return False
                    End If
                End If

                ' From here on the new slot is current, so the drive test below checks the new
                ' workspace.
                Workspace.Workspace_Current_Index = freeIndex
                Workspace.Workspace_ActiveFilesystemType = WS_FileSystemType(freeIndex)

                ' All three drives must answer, or the mount fails with a message and an audit
                ' entry.
                If GetSetCaltaTorDriveStatistics(True, True) = False Then
                    MessageBox.Show("One or more drives are offline. Mounting workspace failed.", "CaltaTor - Mount Workspace Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    AuditTrailAddEvent("Mounting workspace", "Failed", "Drive not available for: " & workspace_pathfile)
                    GlobalVariables.AllowWorkspaceActivation = True
                    Return False
                End If
                WS_Name(freeIndex) = PathFileName_Workspace_phrase
                ' The workspace name is added to the combo box and then selected by exact text.
                Form_CaltaTor.Workspace_ComboBox.Items.Add(PathFileName_Workspace_phrase)
                Form_CaltaTor.Workspace_ComboBox.SelectedIndex = Form_CaltaTor.Workspace_ComboBox.FindStringExact(PathFileName_Workspace_phrase)

            End If 'create new WS vs edit existing ws
        End If 'workspace already opened?

        ' A consistency check runs here if requested, without the follow-up dialog used on the
        ' switch path.
        If PerformconsistencyCheck Then
            ConsistencyCheck(True, True, FilecheckOK, ConsistencyCheckAction.GivenFileonly, False)
        End If

        PathCacheEmpty()
        AuditTrailAddEvent("Loading Workspace", "OK", workspace_name)
        GlobalVariables.AllowWorkspaceActivation = True
        Return True
    End Function

#End Region
#Region "Add & remove files & folder, set directories"
    ''' <summary>
    ''' Adds whole folders to storage, either from a folder dialog when UserInteraction is set or
    ''' from FolderList, for example after a drop. Each folder is added under the target folder
    ''' keeping its own name and inner structure. Files are counted first, and more than 50 need
    ''' confirmation. GlobalInterrupt stops the work between files.
    ''' </summary>
    Public Function AddFolder_Entry(UserInteraction As Boolean, FolderList As List(Of String), DropEventUseTargetFromTree As Boolean) As Boolean
        Dim filesLeft As Integer
        Dim NumberOfFilesTotal As Long
        Dim numberOfFilesBeforeError As Long
        Dim DroppedFile As String
        Dim Directoryname As String
        Dim item As String
        Dim NoOfFilesSingleFolder As Long
        Dim temp As System.Windows.Forms.TreeNode
        Dim firstDropped_returning As String = String.Empty
        ' Resetting ActionActive makes the first name conflict of this batch ask the user again,
        ' as HandleAddRedundantFiles checks this flag.
        HandleExistingFiles.ActionActive = False

        If Workspace_Current_Index <= 0 Then
            MsgBox("First load a workspace.")
            AuditTrailAddEvent("Add Folder, no workspace active", "Failed", "")
            Return False
        End If

        Dim folderDestination_relpath As String
        ' For tree drops the target is the selected node's Tag, which holds its relative path.
        If DropEventUseTargetFromTree = True Then
            temp = Form_CaltaTor.Tv1.SelectedNode
            folderDestination_relpath = temp.Tag.ToString
        Else
            folderDestination_relpath = GetActiveRelativePath()
        End If

        If SetUpTemporaryWorkingDirectory(False, False) = False Then
            AuditTrailAddEvent("Add Folder, \temp not accessible", "Failed", "")
            Return False
        End If

        ' Folders are refused while any document is checked out.
        If Form_CaltaTor.ListView_CheckOutDocuments.Items.Count > 0 Then
            MsgBox("Check-in all files before adding folders.")
            AuditTrailAddEvent("Add Folder, checked-out files", "Failed", "")
            Return False
        End If

        If UserInteraction Then

            DroppedFile = GetFolderBox(String.Empty)
            ' A cancelled dialog or a folder that does not exist ends the call.
            If DroppedFile = String.Empty Or Not FAC.FileAccessController_DirectoryExists(DroppedFile, Workspace.Workspace_Current_Index) Then Return False

            Dim singlefolderEntry As New List(Of String)
            singlefolderEntry.Clear()
            singlefolderEntry.Add(DroppedFile)
            FolderList = singlefolderEntry
        End If
        NoOfFilesSingleFolder = 0

        'Iterate through all directories
        If FolderList.Count >= 1 Then
            'Count the number of files to be copied
            For Each item In FolderList
                ' Counts are summed over all folders, and DoEvents keeps the UI responsive while
                ' large folders are counted.
                NumberOfFilesTotal = FAC.FileAccessController_DirectoryGetFiles_Count(item, "*", IO.SearchOption.AllDirectories, Workspace.Workspace_Current_Index)
                NoOfFilesSingleFolder = NoOfFilesSingleFolder + NumberOfFilesTotal
                Application.DoEvents()
            Next
        End If

        ' For example, two folders with 30 and 25 files give 55, which triggers the confirmation.
        If NoOfFilesSingleFolder > 50 Then
            If MessageBox.Show("You selected " & NoOfFilesSingleFolder & " files to be imported to CaltaTor" & vbCrLf & vbCrLf & "Make sure your online Storages provide the required ressources and bandwith. Would you like to proceed?", "CaltaTor - Directory and File selection", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return False
            End If
        End If
        GlobalInterrupt = False
        ' The error count before the batch lets HandleErrorsDuringAddFile report only the errors
        ' of this batch.
        numberOfFilesBeforeError = Workspace.WS_Error_Count(Workspace.Workspace_Current_Index)
        NumberOfFilesTotal = NoOfFilesSingleFolder

        For Each DroppedFile In FolderList
            If DroppedFile = "" Then Continue For
            Dim filepaths As List(Of String) = GetFilesRecursive(DroppedFile, "*.*")
            ' The parent of the dropped folder is the base cut from each file path, so the dropped
            ' folder's own name is kept under the target. Dropping "C:\Data\Photos" makes
            ' "C:\Data\Photos\a.jpg" arrive as "Photos\a.jpg" below the target folder.
            Directoryname = IO.Path.GetDirectoryName(DroppedFile)

            'Does a root.folder drop - process the files, directorystructure will be kept/ replicated.  Directoryname is the path where we copy the files.

            filesLeft = filepaths.Count
            If filesLeft = 0 Then MessageBox.Show("The folder is empty and will not be added.", "CaltaTor - Add Folder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim item2 As String
            For Each filepathfilename In filepaths
                Code_Base.InformationPanelUpdate("Adding " & filepaths.Count & " File(s) to CaltaTor", True, False, filepathfilename, "Copy", filesLeft, filepaths.Count, filepaths.Count, True, String.Empty, False, True, True)
                ' A drive root such as "C:\" has no parent, so the dropped path itself becomes the
                ' base.
                If IsNothing(Directoryname) Then
                    AddFileToCaltaTor(folderDestination_relpath, DroppedFile, filepathfilename, False, True, False, Workspace.Workspace_Current_Index)
                Else
                    AddFileToCaltaTor(folderDestination_relpath, Directoryname, filepathfilename, False, True, False, Workspace.Workspace_Current_Index)
                End If

                ' Relative remainder, used only to zoom to the last added file afterwards; Replace
                ' here is case-sensitive.
                item2 = Replace(filepathfilename, Directoryname, String.Empty)
                firstDropped_returning = SmartPathCombine(folderDestination_relpath, item2)


                filesLeft = filesLeft - 1
                Application.DoEvents()
                If GlobalInterrupt Then Exit For
            Next
            ' The tree is reloaded after each folder, and the target for the next folder is read
            ' again from the active node.
            GetFolders(Form_CaltaTor.Tv1.Nodes(0))
            folderDestination_relpath = Code_Base.GetActiveRelativePath
            If GlobalInterrupt Then Exit For

        Next

        If GlobalInterrupt = True Then AuditTrailAddEvent("Add Folder", "Aborted", "") Else AuditTrailAddEvent("Add Folder", "OK", "")

        TreeZoom_Folder(firstDropped_returning)
        Code_Base.InformationPanelUpdate(String.Empty, True, False, String.Empty, String.Empty, 0, 0, 0, True, String.Empty, False, False, True)
        ' Reports the errors raised during this batch.
        HandleErrorsDuringAddFile(numberOfFilesBeforeError)

        Return True
    End Function

    ''' <summary>
    ''' Fills the file list with the files of one relative folder. Names come from the consolidated
    ''' file list, from the cache unless an update is forced. Each file gets the icon of its
    ''' associated program, or a checked-out or locked icon. AllowGetFiles guards against nested
    ''' calls and is set again at the end.
    ''' </summary>
    Public Sub GetFiles(relPathName As String, ForceCacheUpdate As Boolean)
        Dim filename_with_extensions As String
        Dim filename_aussertion As String

        Dim filepaths() As String
        Dim Directorypath As String
        Dim Filename As String
        Dim fileIcon As Icon
        Dim fileBitmap As Bitmap
        Dim info As Integer = 5
        Dim infopanelId As Integer
        Dim RuleNumber As Integer
        Dim itm5 As ListViewItem
        Dim retVal As String
        Dim localNotWS As String
        Dim CheckedOutBecauseSFTP As Boolean


        Dim retvalcopy As New List(Of String)
        Dim errorOccured As Boolean
        Dim imageindex As Integer

        retVal = String.Empty

        'SHELL with additional parameters
        Dim shellFileInfo As New SHFILEINFO
        Dim iconResult As IntPtr
        Dim programPath As String


        If AllowGetFiles = False Then
            AuditTrailAddEvent("Get Files", "OK", "Token caught")
            Exit Sub
        End If
        AllowGetFiles = False


        Form_CaltaTor.LstFiles.Items.Clear()
        retvalcopy.Clear()
        Form_CaltaTor.ImageList_doc_extensions.Images.Clear()
        ' Index 0 of the extension image list is a default icon. Every item added below gets its
        ' own new index starting at 1, even when an extension repeats.
        Form_CaltaTor.ImageList_doc_extensions.Images.Add("some_key", Form_CaltaTor.ImageList1.Images(1))
        imageindex = 1


        Form_CaltaTor.LstFilesSearch.Items.Clear()

        localNotWS = relPathName
        Dim slowMode As Boolean = False

        ' A forced update or a cache miss is the slow path and shows a progress panel.
        If ForceCacheUpdate = True Or ConsolidatedFileListCacheHit(RuleNumber, False, localNotWS, False, "*", False) = False Then
            slowMode = True
            Try
                infopanelId = Form_InformationPanelSmall.InfoMiniPanel("Fetching Files", "", False, False, True, True, True)
            Catch ex As Exception
            End Try
        End If

        Form_CaltaTor.LstFiles.SmallImageList = Form_CaltaTor.ImageList_doc_extensions
        Form_CaltaTor.LstFiles.LargeImageList = Form_CaltaTor.ImageList_doc_extensions
        RuleNumber = GetRuleNumberForFileListConsolidation()

        ' ActiveDirectoryFile shows the folder being listed.
        Form_CaltaTor.ActiveDirectoryFile.Text = localNotWS

        filepaths = ConsolidatedFileList(RuleNumber, False, localNotWS, False, "*", ForceCacheUpdate)

        Try

            For Each filepathfilename In filepaths
                filename_with_extensions = IO.Path.GetExtension(filepathfilename)

                'THIRD PARTY APPLICATION UTILISATION
                itm5 = New ListViewItem

                If Not filepathfilename = String.Empty Then
                    Directorypath = filepathfilename
                    filename_aussertion = IO.Path.GetExtension(Directorypath)
                    If Not filename_aussertion = String.Empty Then
                        ' Extension without the dot, in lower case, used to look up the associated
                        ' program; ".PDF" becomes "pdf".
                        filename_aussertion = Replace(filename_aussertion.ToLower, ".", "")

                        'add icon and retrieve the associated application for the extension
                        Try
                            'THIRD PARTY APPLICATION UTILISATION - START HERE
                            retVal = getApplicationForExtension(filename_aussertion)
                            ' A program configured inside the application takes priority;
                            ' otherwise the Windows file association is asked.
                            If retVal = String.Empty Then
                                retVal = GetAssociatedProgram(filename_aussertion)
                            End If

                            programPath = retVal
                            ' Asks for the small icon of the program's executable; hIcon has to be
                            ' released after use.
                            iconResult = SHGetFileInfo(programPath, 0, shellFileInfo, System.Runtime.InteropServices.Marshal.SizeOf(shellFileInfo), (SHGFI_ICON) Or (SHGFI_SMALLICON))

                            fileIcon = Icon.FromHandle(shellFileInfo.hIcon)
                            fileBitmap = fileIcon.ToBitmap
                            If fileIcon.Size.IsEmpty Then
                                info = 0
                            End If
                            ' The bitmap copy is stored under the extension key, and info points
                            ' the list item at its index.
                            Form_CaltaTor.ImageList_doc_extensions.Images.Add(filename_aussertion, fileBitmap)
                            info = imageindex
                            imageindex = imageindex + 1
                            ' The icon handle from SHGetFileInfo must be released; ToBitmap has
                            ' already copied the image. It is released inside this Try, as under
                            ' Mono neither Windows DLL exists.
                            DestroyIcon(shellFileInfo.hIcon)
                        Catch ex As Exception
                            info = 0
                        End Try
                    End If

                    ' Checked-out files replace the program icon with a lock icon when the SFTP
                    ' reason applies, or with a checked-out icon otherwise.
                    If IsDocumentCheckedOut(Directorypath, CheckedOutBecauseSFTP) Then
                        If CheckedOutBecauseSFTP Then
                            Form_CaltaTor.ImageList_doc_extensions.Images.Add(filename_aussertion, Form_CaltaTor.ImageList1.Images(ListIcon_Files.Locked))
                            info = imageindex
                            imageindex = imageindex + 1
                        Else
                            Form_CaltaTor.ImageList_doc_extensions.Images.Add(filename_aussertion, Form_CaltaTor.ImageList1.Images(ListIcon_Files.Checkedout))
                            info = imageindex
                            imageindex = imageindex + 1
                        End If
                    End If

                    Filename = IO.Path.GetFileName(filepathfilename)
                    ' The item text is the file name; the Tag keeps the full relative path.
                    itm5 = Form_CaltaTor.LstFiles.Items.Add(Filename, info)
                    itm5.Tag = filepathfilename

                End If
            Next

        Catch
            errorOccured = False
        End Try
        If slowMode Then
            Form_InformationPanelSmall.InfoMiniPanel("Fetching Files", "Done", False, False, True, True, True)
        End If

        ' The token is released only at the normal end of the method.
        AllowGetFiles = True
    End Sub
#Region "Forcing the file Tree to update and refresh"
    ''' <summary>
    ''' Reloads the tree and the file list. With an argument, that folder's files are listed;
    ''' otherwise those of the selected node. For Windows shares the folders are fetched again
    ''' first, and the files are listed only when that worked.
    ''' </summary>
    Public Sub ForceFolderUpdate(Optional relDirectoryName As String = Nothing)
        Dim temp As System.Windows.Forms.TreeNode = Nothing
        Dim result As Boolean = True
        Dim activeFolderName As String

        If Not IsNothing(relDirectoryName) Then
            activeFolderName = relDirectoryName
        Else
            'If general rootfolder is selected
            'No node selected
            temp = Form_CaltaTor.Tv1.SelectedNode
            ' A node without a usable Tag is treated as the root.
            Try
                If Not IsNothing(temp) Then
                    activeFolderName = temp.Tag.ToString
                Else
                    activeFolderName = String.Empty
                End If
            Catch ex As Exception
                activeFolderName = String.Empty
            End Try

        End If
        Form_InformationPanelSmall.InfoMiniPanel("Updating Filesystem", "Talking to Repository", True, False, False, True, False)
        If Workspace.Workspace_ActiveFilesystemType = FileSystemCommandType.OperatingSystem Then
            If activeFolderName = String.Empty Then
                result = GetFolders(Form_CaltaTor.Tv1.Nodes(0))
            Else
                result = GetFolders(temp)
            End If
            If result = True Then
                'Mark Documents as lock icon if "SFTP" acivated for file
                Code_Base.FillListOfCheckedOutDocuments(True)
                GetFiles(activeFolderName, True)

            End If
        Else
            ' For SFTP and hosted storage only the root is fetched again, and only when the folder
            ' is the root; the folder's files are listed in any case.
            If activeFolderName = String.Empty Then
                result = GetFolders(Form_CaltaTor.Tv1.Nodes(0))
            End If

            'Mark Documents as lock icon if "SFTP" acivated for file
            Code_Base.FillListOfCheckedOutDocuments(True)
            GetFiles(activeFolderName, True)

        End If



        If result = False Then
            Form_InformationPanelSmall.InfoMiniPanel("Updating Filesystem", "FAILED", False, False, True, True, False)
        Else
            Form_InformationPanelSmall.InfoMiniPanel("Updating Filesystem", "Done", False, False, True, True, False)
        End If
        Form_InformationPanelSmall.InfoMiniPanel(String.Empty, String.Empty, True, True, False, True, False)
    End Sub
#End Region
#Region "FOLDER FETCHING"
    Public Sub ExplosionON()
        Form_CaltaTor.DriveStatusGlobalWarning_PictureBox.Visible = True
    End Sub
    Public Sub ExplosionOFF()
        Form_CaltaTor.DriveStatusGlobalWarning_PictureBox.Visible = False
    End Sub
    ''' <summary>
    ''' Fills the children of one tree node from the consolidated folder list. Except for SFTP, at
    ''' least two drives and the temp folder must be ready; otherwise the warning picture is shown
    ''' and False is returned. Each child's Tag and Name are its relative path, and a child with
    ''' subfolders gets a placeholder so it can be expanded. AllowGetFolder guards against nested
    ''' calls.
    ''' </summary>
    Public Function GetFolders(PathName_ As System.Windows.Forms.TreeNode) As Boolean
        Dim strArray2 As String()
        Dim homArray As String()
        Dim newNode As TreeNode
        Dim MBR As String = String.Empty
        Dim treenodeselected As TreeNode()
        Dim drive_ready As Boolean
        Dim StrVar As String
        Dim StrVar2 As String
        Dim RelPath As String

        ' A missing node stands for the root, whose relative path is empty.
        If IsNothing(PathName_) Then
            RelPath = String.Empty
        Else
            RelPath = PathName_.Tag
        End If
        If AllowGetFolder = False Then
            AuditTrailAddEvent("Folder refresh - Token caught", "OK", RelPath)
            Return False
        End If
        AllowGetFolder = False
        Form_InformationPanelSmall.InfoMiniPanel("Fetching Folders", "", False, False, True, True, True)
        ' SFTP workspaces skip the readiness checks and go straight to the listing.
        If Not (Workspace.Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP) Then
            If AllDrivesReady_SlowVersion(MBR) Then
                Try
                    ' The node's folder is checked on one good drive; if it is missing there, the
                    ' root is listed instead.
                    drive_ready = DriveReady(IO.Path.Combine(MBR, RelPath), Workspace.Workspace_Current_Index)
                Catch ex As Exception
                    drive_ready = False
                End Try
                If drive_ready Then
                    ExplosionOFF()
                Else
                    AuditTrailAddEvent("Folder refresh", "FAILED", "Folder missing")
                    RelPath = String.Empty
                End If
            Else
                AuditTrailAddEvent("Folder refresh", "FAILED", "Too many Drives or \temp folder offline")
                Form_InformationPanelSmall.InfoMiniPanel("Fetching Folders", "FAILED", False, True, True, True, True)
                ExplosionON()
                AllowGetFolder = True
                Return False

            End If
        End If

        If Not Code_UserHandling.IsWorkspaceActive() Then
            TreeView_SetRootText(RootText.Show_WorkspaceLoadedButUserNotActivated)
        Else
            TreeView_SetRootText(RootText.Show_WorkspaceRootname)
        End If
        ' Existing children, including a placeholder, are removed before the new list is added.
        If Not IsNothing(PathName_) Then PathName_.Nodes.Clear()

        strArray2 = ConsolidatedFolderList(False, RelPath, False)
        Try
            StrVar = IO.Path.GetFileName(RelPath)

            treenodeselected = Form_CaltaTor.Tv1.Nodes.Find(StrVar, True)

            If treenodeselected.Length > 0 Then
            End If

            For Each foldername In strArray2
                newNode = New TreeNode()

                StrVar2 = foldername
                ' Nodes are keyed by relative path, so searching the whole tree for that key skips
                ' folders that are already present anywhere.
                treenodeselected = Form_CaltaTor.Tv1.Nodes.Find(StrVar2, True)

                'keep unique names
                If treenodeselected.Length = 0 And Not StrVar2 = String.Empty Then
                    With newNode
                        .ImageIndex = 0
                        .SelectedImageIndex = 0
                        .Tag = foldername 'this is the ID
                        .Text = IO.Path.GetFileName(foldername)
                        .Name = .Tag
                        homArray = ConsolidatedFolderList(False, .Name, False)

                        ' A single "dummy" child makes the expand arrow appear before the real
                        ' children are loaded.
                        If homArray.Length > 0 Then .Nodes.Add("dummy")

                    End With

                    PathName_.Nodes.Add(newNode)
                End If
            Next
        Catch
            AuditTrailAddEvent("Read Directories", "Failed", "")
        End Try
        Form_InformationPanelSmall.InfoMiniPanel("Fetching Folders", "OK", False, False, True, True, True)
        ' Returns True even when the listing threw; only the readiness failure returns False.
        AllowGetFolder = True
        Return True
    End Function

    ''' <summary>
    ''' Checks the three drives and then the temp folder, in order, and stops at the first one that
    ''' is not ready.
    ''' </summary>
    Public Function AllDrivesReady_FastVersion() As Boolean

        If Not DriveReady(CaltaTorDirectory1, Workspace.Workspace_Current_Index) Then Return False
        If Not DriveReady(CaltaTorDirectory2, Workspace.Workspace_Current_Index) Then Return False
        If Not DriveReady(CaltaTorDirectory3, Workspace.Workspace_Current_Index) Then Return False
        If Not DriveReady(GlobalVariables.CaltaTorLocalTempWorkingDirectory, Workspace.Workspace_Current_Index) Then Return False

        Return True

    End Function


    ''' <summary>
    ''' Returns True when temp is ready and at least two of the three drives are; GoodDrive holds
    ''' the highest-numbered ready drive. For example, drives 1 and 3 ready gives True with
    ''' GoodDrive set to CaltaTorDirectory3.
    ''' </summary>
    Public Function AllDrivesReady_SlowVersion(ByRef GoodDrive As String) As Boolean
        Dim retval_count As Integer = 0

        GoodDrive = String.Empty

        If DriveReady(CaltaTorDirectory1, Workspace.Workspace_Current_Index) Then
            retval_count = retval_count + 1
            GoodDrive = GlobalVariables.CaltaTorDirectory1
        End If
        If DriveReady(CaltaTorDirectory2, Workspace.Workspace_Current_Index) Then
            retval_count = retval_count + 1
            GoodDrive = GlobalVariables.CaltaTorDirectory2
        End If
        If DriveReady(CaltaTorDirectory3, Workspace.Workspace_Current_Index) Then
            retval_count = retval_count + 1
            GoodDrive = GlobalVariables.CaltaTorDirectory3
        End If
        If Not DriveReady(GlobalVariables.CaltaTorLocalTempWorkingDirectory, Workspace.Workspace_Current_Index) Then
            Return False
        End If
        If retval_count < 2 Then Return False

        Return True


    End Function
    ''' <summary>
    ''' A failed test gets one retry: SFTP reconnects and tests again, CaltaTorSQL pings all servers,
    ''' and local drives get no retry.
    ''' </summary>
    Public Function DriveReady(TestDir As String, workspaceindex As Integer) As Boolean
        Dim Driveindex As Integer
        ' The cheap probe runs first; the storage-specific retry below runs only when it fails.
        Dim realTest As Boolean = DriveReady_(TestDir, workspaceindex)
        Dim HideSkipReason As Boolean
        Dim pingResult As Integer
        If realTest = False Then
            Dim nicePath As String = TestDir
            ' Driveindex is filled only by this lookup; the retries themselves use the workspace
            ' index.
            Dim filesystemtype As FileSystemCommandType = FAC.GetStorageTypeAndNicePath(nicePath, Driveindex, workspaceindex)
            Select Case filesystemtype
                Case FileSystemCommandType.OperatingSystem
                Case FileSystemCommandType.SFTP
                    ' SFTP gets a full logout and login, and then the same probe once more.
                    SFTP_File.SFTP_LoginLogout(False, workspaceindex, HideSkipReason)
                    SFTP_File.SFTP_LoginLogout(True, workspaceindex, HideSkipReason)
                    realTest = DriveReady_(TestDir, workspaceindex)
                Case FileSystemCommandType.CaltaTorSQL
                    ' Hosted storage pings all servers, not only the one behind TestDir.
                    realTest = SQL_File.SQL_PingAllServers(workspaceindex, pingResult)
                Case Else
            End Select
        End If

        Return realTest

    End Function


    ''' <summary>
    ''' Quick readiness probe. Local paths list the folders of the path's root, SFTP paths must
    ''' exist or be creatable, and hosted SQL paths ping the server of their drive. A blank path
    ''' counts as ready.
    ''' </summary>
    Public Function DriveReady_(TestDir As String, workspaceindex As Integer) As Boolean
        Dim DriveNumber As Integer
        Dim SkipSFTPByConnection As Boolean
        If Trim(TestDir) <> String.Empty Then
            Dim InitialBytes As String
            Dim RandomfilenameWithExt As String
            Dim AbsPathfile_random As String
            Dim DirName As String
            Dim dp As IO.DirectoryInfo
            Dim ExceptionReason As Exception
            ' The random file name is never created; it only gives GetStorageTypeAndNicePath a
            ' full file path to classify and a drive number to return.
            InitialBytes = GenerateRandomString(33, False)
            RandomfilenameWithExt = IO.Path.Combine(TestDir, InitialBytes & FileExtension_CaltaTor)
            AbsPathfile_random = RandomfilenameWithExt
            Dim storetype As FileSystemCommandType = FAC.GetStorageTypeAndNicePath(AbsPathfile_random, DriveNumber, workspaceindex)
            Select Case storetype
                Case FileSystemCommandType.OperatingSystem
                    Try
                        ' Only the root is probed, so "D:\Docs\x" tests "D:\" and "/home/x" tests "/".
                        DirName = IO.Path.GetPathRoot(TestDir)
                        dp = New IO.DirectoryInfo(DirName)
                        ' Listing the root throws when the volume is not mounted or not
                        ' accessible, which counts as not ready.
                        dp.GetDirectories()
                    Catch ExceptionReason
                        Return False
                    End Try
                Case FileSystemCommandType.SFTP
                    ' A missing SFTP folder is created, and only a failed creation counts as not
                    ' ready.
                    If FAC.FileAccessController_DirectoryExists(TestDir, workspaceindex) = False Then
                        If FAC.FileAccessController_DirectoryCreate(TestDir, workspaceindex) = False Then
                            AuditTrailAddEvent("Drive Availability", "Failed", TestDir)
                            Return False
                        End If

                    End If
                Case FileSystemCommandType.CaltaTorSQL
                    SkipSFTPByConnection = SQL_File.SQL_PingOneServer(DriveNumber, workspaceindex)
                    If SkipSFTPByConnection = False Then Return False

                Case Else
            End Select
        End If
        ' Reached for ready paths, for blank paths, and for storage types not listed above.
        Return True
    End Function


#End Region
#Region "Random filename generator for upload cloud"
    ''' <summary>
    ''' Picks a random name of 25–39 characters that is unused on a ready drive and in temp. Needs
    ''' two of the three drives plus temp; otherwise it returns empty and leaves CaltaTorPath_online
    ''' unchanged.
    ''' </summary>
    Public Function RandomFileNameFunctionCheckAllDrives(relPath As String, ByRef CaltaTorPath_online As String) As String
        Dim length As Integer
        Dim randomGen As System.Random
        Dim Randomfilename As String
        Dim Randoper As String
        Dim countingfound As Integer
        Dim CaltaTorPath_online_Local As String

        randomGen = New System.Random()
        Randoper = String.Empty
        countingfound = 0

        'Test for available destination drive
        Dim WorkingDirectory As String = String.Empty
        ' WorkingDirectory ends up as the highest-numbered ready drive; names are checked there
        ' and in temp only.
        If DriveReady(CaltaTorDirectory1, Workspace.Workspace_Current_Index) Then
            countingfound = countingfound + 1
            WorkingDirectory = GlobalVariables.CaltaTorDirectory1
        End If
        If DriveReady(CaltaTorDirectory2, Workspace.Workspace_Current_Index) Then
            countingfound = countingfound + 1
            WorkingDirectory = GlobalVariables.CaltaTorDirectory2
        End If
        If DriveReady(CaltaTorDirectory3, Workspace.Workspace_Current_Index) Then
            countingfound = countingfound + 1
            WorkingDirectory = GlobalVariables.CaltaTorDirectory3
        End If

        Dim localtemp_ok As Boolean = DriveReady(GlobalVariables.CaltaTorLocalTempWorkingDirectory, Workspace.Workspace_Current_Index)

        'If enough Drives are online and the local location is present
        If countingfound >= 2 And localtemp_ok Then
            Dim NoOfFilesinCaltaTorPath As Long
            Dim NoOfFilesinTempPath_Checkout As Long
            Dim CaltaTorTempPath As String
            Dim maxtests As Integer = 10

            Do
                ' The length is 25 plus 0 to 14, so names have 25 to 39 characters.
                length = 25 + randomGen.Next(15)
                Randomfilename = GenerateRandomString(length, True)
                CaltaTorPath_online_Local = IO.Path.Combine(WorkingDirectory, relPath, Randomfilename)
                CaltaTorTempPath = IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, Randomfilename)
                ' Counts files whose names start with the candidate, in the drive folder itself
                ' (not under relPath) and in temp.
                NoOfFilesinCaltaTorPath = FAC.FileAccessController_DirectoryGetFiles_Count(WorkingDirectory, Randomfilename & "*", IO.SearchOption.TopDirectoryOnly, Workspace.Workspace_Current_Index)
                NoOfFilesinTempPath_Checkout = FAC.FileAccessController_DirectoryGetFiles_Count(GlobalVariables.CaltaTorLocalTempWorkingDirectory, Randomfilename & "*", IO.SearchOption.TopDirectoryOnly, Workspace.Workspace_Current_Index)
                ' After ten tries the last candidate is returned, whether or not it was free.
                maxtests -= 1
            Loop Until (NoOfFilesinCaltaTorPath = 0 And NoOfFilesinTempPath_Checkout = 0) Or maxtests = 0
        Else
            Return String.Empty
        End If

        ' CaltaTorPath_online is the full path of the name under relPath on the chosen drive.
        CaltaTorPath_online = CaltaTorPath_online_Local

        Return Randomfilename
    End Function

    ''' <summary>
    ''' Returns a full path in AbsPath with a random name of 25 to 39 characters that does not exist
    ''' there, trying at most eleven names. FileExists is set when a free name was found. Errors
    ''' return an empty string.
    ''' </summary>
    Public Function RandomFileNameFunctionFast(AbsPath As String) As String
        Dim length As Integer
        Dim randomGen As New System.Random
        Dim Randomfilename As String
        Dim counter_big As Long
        Dim onlinepath As String
        Dim FileExists As Boolean = False
        Randomfilename = String.Empty
        counter_big = 0
        Try
            Do
                length = 25 + randomGen.Next(15)
                Randomfilename = GenerateRandomString(length, True)
                onlinepath = IO.Path.Combine(AbsPath, Randomfilename)

                If FAC.FileAccessController_FileExists(onlinepath, False, Workspace.Workspace_Current_Index) = False Then

                    FileExists = True
                End If

                counter_big = counter_big + 1
            Loop Until counter_big > 10 Or FileExists
        Catch ex As Exception
            SystemLog(ex.Message & " 127", True)
            Return String.Empty
        End Try
        Return onlinepath
    End Function

    ''' <summary>
    ''' Eleven random characters (9 plus 2), with no check for existing files; Metadata_Write uses
    ''' this for content names.
    ''' </summary>
    Public Function RandomFileNameFunctionSuperFast() As String
        Dim tempfile_ As String = GenerateRandomString(9, False) & GenerateRandomString(2, False)

        Return tempfile_
    End Function

    ''' <summary>
    ''' Returns a file name that has no metadata file (FileExtension_Metadata_A) in TargetPath. It
    ''' starts from NewFileName, or from filename if that is empty, and taken names get " (n)" from
    ''' 2 upward, so "notes.txt" becomes "notes (2).txt". Only the name is returned, not the path.
    ''' </summary>
    Public Function RandomFileNameFunctionCount(filename As String, NewFileName As String, TargetPath As String) As String
        Dim extensions As String
        Dim Max_numberOfRedundantFilenames As Integer = 100
        Dim FilenameAPPROVED As String = String.Empty
        Dim NewFilenameIsSpecified As Boolean = False
        Dim filename_without_extensions As String
        Dim countRed As Integer = 1

        If NewFileName = String.Empty Then
            extensions = IO.Path.GetExtension(filename)
            filename_without_extensions = IO.Path.GetFileNameWithoutExtension(filename)
            FilenameAPPROVED = filename
        Else
            extensions = IO.Path.GetExtension(NewFileName)
            filename_without_extensions = IO.Path.GetFileNameWithoutExtension(NewFileName)
            FilenameAPPROVED = NewFileName
        End If

        While (NewFilenameIsSpecified = True And countRed < Max_numberOfRedundantFilenames) = False
            If FAC.FileAccessController_FileExists(System.IO.Path.Combine(TargetPath, FilenameAPPROVED & FileExtension_Metadata_A), False, Workspace.Workspace_Current_Index) Then
                countRed += 1
                FilenameAPPROVED = filename_without_extensions & " (" & countRed.ToString & ")" & extensions
            Else
                NewFilenameIsSpecified = True
            End If
        End While

        Return FilenameAPPROVED
    End Function
#End Region
#Region "Metafile: Write/ read"

    ''' <summary>
    ''' Prepares one file for storage. The file is copied, or moved when it already lies in temp, to
    ''' a random content name in the temp mirror of its target folder. A metadata file with the
    ''' original name is then written through Metadata_Write_lowlevel, which also stores it. For a
    ''' check-in the existing metadata is read first, so the new entry continues its version
    ''' history.
    ''' </summary>
    Public Function Metadata_Write(SourcePathFile As String, RootOfTarget As String, RootOfSource As String, PreventiveDeleteInTempDir As Boolean, ByRef RandomPathFile_Target_localtemp As String, _
                                    IamACheckinFile As Boolean, TargetFilename As String,
                                   WorkSpaceID As Integer) As Boolean
        Dim returnlocalfilenames As New Xml.XmlDocument
        Dim pathSource As String
        Dim NewFilenameInMetadata As String

        Dim pathandfilename As String
        Dim filenameonlySource As String
        Dim CaltaTorRelTarget As String


        pathandfilename = String.Empty
        filenameonlySource = IO.Path.GetFileName(SourcePathFile)
        pathSource = IO.Path.GetDirectoryName(SourcePathFile)
        ' For example, the source "C:\Data\Photos\a.jpg" with RootOfSource "C:\Data" gives
        ' pathSource "Photos" and CaltaTorRelTarget "Photos\a.jpg". Replace removes every
        ' occurrence of the root text and is case-sensitive.
        pathSource = Replace(pathSource, RootOfSource, String.Empty)
        If Not pathSource = String.Empty Then
            ' The separator left after removing the root is stripped, so Path.Combine keeps the
            ' earlier parts.
            If pathSource(0) = IO.Path.DirectorySeparatorChar Then pathSource = pathSource.Remove(0, 1)
        End If
        CaltaTorRelTarget = IO.Path.Combine(pathSource, filenameonlySource)
        Dim singlestring As String = String.Empty
        ' The same random name is used for the content file in temp and as the FilenameOfDocument
        ' written into the metadata.
        NewFilenameInMetadata = RandomFileNameFunctionSuperFast() 'Use filename for second file AND the new metadata filename on target and result

        RandomPathFile_Target_localtemp = IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, RootOfTarget, pathSource, NewFilenameInMetadata)

        ' 259 keeps the temp path below the 260-character limit; longer paths are counted as
        ' errors and not checked in.
        If RandomPathFile_Target_localtemp.Length > 259 Then
            WS_Error_Count(Workspace.Workspace_Current_Index) = WS_Error_Count(Workspace.Workspace_Current_Index) + 1
            LogFileAddEntry_main("Path too long, file NOT checked in: ", 1, CaltaTorRelTarget, Workspace.Workspace_Current_Index)
            Return False
        End If
        'if locals are not equal: then we copy & maybe rename the file from the source path to the local path (it is not YET a snippet)
        'if the source path and the local path are equal and there is no rename, then we SKIP the copy and rename the file from the local path to the local path.
        If RootOfSource.ToLower = GlobalVariables.CaltaTorLocalTempWorkingDirectory.ToLower Then
            ' When the source already lies in temp it is moved, so it no longer exists under its
            ' old name afterwards.
            FAC.FileAccessController_FileRename(SourcePathFile, RandomPathFile_Target_localtemp, Workspace.Workspace_Current_Index)
        Else
            If Not FAC.FileAccessController_DirectoryExists(IO.Path.GetDirectoryName(RandomPathFile_Target_localtemp), Workspace.Workspace_Current_Index) Then FAC.FileAccessController_DirectoryCreate(IO.Path.GetDirectoryName(RandomPathFile_Target_localtemp), Workspace.Workspace_Current_Index)
            FAC.FileAccessController_FileCopy(SourcePathFile, RandomPathFile_Target_localtemp, Workspace.Workspace_Current_Index)
        End If

        Dim success As Boolean

        If IamACheckinFile Then
            Dim LatestReadFilename As String = String.Empty
            ' Loads the previous metadata into returnlocalfilenames. For a non-check-in the
            ' document stays empty, so the history loop in Metadata_Write_lowlevel throws inside
            ' its own Try and the new entry becomes version 1.
            success = Metadata_Read(CaltaTorRelTarget, False, LatestReadFilename, returnlocalfilenames)
        End If

        Dim TempLocalMetaDataPathFile As String

        ' The metadata file keeps the document's visible name in the temp mirror; TargetFilename,
        ' when given, replaces that name in the same folder.
        TempLocalMetaDataPathFile = IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, RootOfTarget, CaltaTorRelTarget)
        If Trim(TargetFilename) <> String.Empty Then
            Dim targetdirectory As String
            targetdirectory = IO.Path.GetDirectoryName(TempLocalMetaDataPathFile)
            TempLocalMetaDataPathFile = IO.Path.Combine(targetdirectory, TargetFilename)
        End If

        success = Metadata_Write_lowlevel(TempLocalMetaDataPathFile, returnlocalfilenames, NewFilenameInMetadata, RootOfTarget, PreventiveDeleteInTempDir, IamACheckinFile, WorkSpaceID)

        Return success

    End Function

    ''' <summary>
    ''' Writes a metadata XML file at Metadata_pathfile and hands it to AddFileToCaltaTorHelper_01
    ''' for storage. The root CaltaTor_Metafile holds one File element per version: all entries of
    ''' objXMLDoc_old are copied, then one new entry for Randomfilename is appended. A path over 259
    ''' characters gets a short generated file name when its folder is short enough. Returns the
    ''' storage helper's result, or False on any exception.
    ''' </summary>
    Public Function Metadata_Write_lowlevel(Metadata_pathfile As String, ByRef objXMLDoc_old As Xml.XmlDocument, Randomfilename As String, RootOfTarget As String, PreventiveDeleteInTempDir As Boolean,
                                            IamACheckinFile As Boolean, workspace_id As Integer) As Boolean
        Dim returnlocalfilenames As New Xml.XmlDocument
        Dim metafilename As String
        Dim extensions As String
        Dim CaltaTordirectory As String
        Dim countRed As Long
        Dim Metadata_pathfile_len As Integer
        Dim CaltaTordirectory_len As Integer
        Dim writerFinished As Boolean
        Dim FilenameAPPROVED As String
        Dim sameAs As String

        Dim owner As String = String.Empty

        Try

            Metadata_pathfile_len = Metadata_pathfile.Length

            'fix files too long
            If Metadata_pathfile_len > 259 Then
                metafilename = IO.Path.GetFileName(Metadata_pathfile)
                extensions = IO.Path.GetExtension(metafilename)
                ' Folder part including its trailing separator; only the file name is shortened,
                ' so the folder has to fit within the limit on its own.
                CaltaTordirectory = Left(Metadata_pathfile, Metadata_pathfile.Length - metafilename.Length)
                CaltaTordirectory_len = CaltaTordirectory.Length
                If CaltaTordirectory_len <= 259 Then

                    'filenametoolong, we try to change the filename to a shorter name
                    countRed = 1

                    Dim TryAgainFileName As String
                    Do
                        ' Candidate name: WS_Error_Count plus the counter, then one random
                        ' character, then the old extension. With an error count of 4, the first
                        ' try is "5" plus one character plus the extension.
                        TryAgainFileName = (WS_Error_Count(Workspace.Workspace_Current_Index) + countRed).ToString
                        TryAgainFileName = TryAgainFileName & GenerateRandomString(1, False)
                        FilenameAPPROVED = IO.Path.Combine(CaltaTordirectory, TryAgainFileName & extensions)
                        countRed = countRed + 1

                    Loop Until (countRed <= 100) Or System.IO.File.Exists(FilenameAPPROVED) = False

                    ' The workspace error count grows by the number of tries, so later shortened
                    ' names start from a higher number.
                    WS_Error_Count(Workspace.Workspace_Current_Index) = WS_Error_Count(Workspace.Workspace_Current_Index) + countRed - 1
                    If countRed > 100 Then
                        Return False
                    Else
                        Metadata_pathfile = FilenameAPPROVED
                        ' Path relative to the temp folder, used only for the log entry.
                        sameAs = Right(CaltaTordirectory, CaltaTordirectory.Length - GlobalVariables.CaltaTorLocalTempWorkingDirectory.Length)
                        LogFileAddEntry_main("Path too long, changed filename, original filename: " & metafilename & extensions, 1, sameAs & TryAgainFileName & extensions, Workspace.Workspace_Current_Index)
                    End If
                End If
            End If


            Dim writer As Xml.XmlTextWriter = Nothing
            ' A UTF-8 writer that creates the file or overwrites an existing one.
            writer = New Xml.XmlTextWriter(Metadata_pathfile, System.Text.Encoding.UTF8)


            With writer
                'Write the Xml decleration The xmlDecl parameter controls the value of the created standalone attribute. If the value of standalone is not empty, the created standalone attribute's value is the same. If the value is empty, no standalone attribute is created.
                .Formatting = Xml.Formatting.Indented 'Controls formatting
                'Indentation specifies the length of the indentation.
                .WriteStartDocument() 'Writes the XML declaration
                .WriteStartElement("CaltaTor_Metafile") 'Writes an element

                'Metafiles WRITE latest version
                Dim index As Integer = 0
                If Not objXMLDoc_old Is Nothing Then
                    Try
                        ' Old entries are copied attribute by attribute. An entry that lacks one
                        ' of these eight attributes throws, and copying stops with the entries
                        ' written so far.
                        For index = 0 To objXMLDoc_old.DocumentElement.ChildNodes.Count - 1
                            .WriteStartElement("File")
                            .WriteAttributeString("FilenameOfDocument", objXMLDoc_old.DocumentElement.ChildNodes(index).Attributes("FilenameOfDocument").Value)
                            .WriteAttributeString("Owner", objXMLDoc_old.DocumentElement.ChildNodes(index).Attributes("Owner").Value)
                            .WriteAttributeString("Version", objXMLDoc_old.DocumentElement.ChildNodes(index).Attributes("Version").Value)
                            .WriteAttributeString("Date_checkin", objXMLDoc_old.DocumentElement.ChildNodes(index).Attributes("Date_checkin").Value)
                            .WriteAttributeString("Date_checkout", objXMLDoc_old.DocumentElement.ChildNodes(index).Attributes("Date_checkout").Value)
                            .WriteAttributeString("last_user", objXMLDoc_old.DocumentElement.ChildNodes(index).Attributes("last_user").Value)
                            .WriteAttributeString("last_userid", objXMLDoc_old.DocumentElement.ChildNodes(index).Attributes("last_userid").Value)
                            .WriteAttributeString("last_deviceid", objXMLDoc_old.DocumentElement.ChildNodes(index).Attributes("last_deviceid").Value)

                            ' The owner of the last copied entry is carried over to the new entry.
                            owner = objXMLDoc_old.DocumentElement.ChildNodes(index).Attributes("Owner").Value
                            .WriteEndElement()
                        Next
                    Catch ex As Exception
                        SystemLog(ex.Message & " 128b", True)
                    End Try

                End If

                .WriteStartElement("File")
                ' After the For loop, index equals the number of old entries, so it is 0 only when
                ' there is no history; the local user then becomes the owner.
                If index = 0 Then owner = UserLocalData.Username

                .WriteAttributeString("FilenameOfDocument", Randomfilename)
                .WriteAttributeString("Owner", owner)
                ' Version is the position of the new entry, not a value read from the old Version
                ' attributes: two old entries give version 3, and no history gives 1.
                .WriteAttributeString("Version", index + 1)

                ' Now is written in the current culture's date format.
                .WriteAttributeString("Date_checkin", Now)
                .WriteAttributeString("Date_checkout", String.Empty)
                .WriteAttributeString("last_user", UserLocalData.Username)
                .WriteAttributeString("last_userid", UserLocalData.Username)
                .WriteAttributeString("last_deviceid", UserLocalData.ThisComputerMACCPU)
                ' WorkspaceID is written only for the new entry; copied entries lose theirs.
                .WriteAttributeString("WorkspaceID", WS_ID(workspace_id))

                .WriteEndElement()
                .WriteEndElement()
                .WriteEndDocument()

            End With

            returnlocalfilenames.Save(writer)
            writer.Close()
            'Needs write Permission!!!
            writerFinished = AddFileToCaltaTorHelper_01(RootOfTarget, GlobalVariables.CaltaTorLocalTempWorkingDirectory, Metadata_pathfile, False, PreventiveDeleteInTempDir, IamACheckinFile, CaltaTor_FileType.File_MetaData, Workspace.Workspace_Current_Index)
        Catch ex As Exception
            writerFinished = False
            SystemLog(ex.Message & " 128: " & Metadata_pathfile, True)
            Metadata_pathfile_len = Metadata_pathfile.Length
        End Try

        Return writerFinished
    End Function

    ''' <summary>
    ''' Returns the Version of the first entry whose FilenameOfDocument equals DocumentNameRequest,
    ''' ignoring case, or -1 when none does. With entries "ab1" at version 1 and "cd2" at version 2,
    ''' the request "CD2" gives 2.
    ''' </summary>
    Public Function Metadata_VersionNumberOfFile(objXMLDoc As Xml.XmlDocument, DocumentNameRequest As String) As Integer
        Dim fileStatus As String = String.Empty
        Dim counter As Integer
        'set fileTag-index to ZERO for checkinFiles

        For index = 0 To objXMLDoc.DocumentElement.ChildNodes.Count - 1
            With objXMLDoc.DocumentElement.ChildNodes(index)

                'Check if certain File exists in objXMLDoc
                'Is the new filename available in the file list of the Metadate

                If DocumentNameRequest.ToLower = .Attributes("FilenameOfDocument").Value.ToLower Then
                    ' The attribute text is converted to Integer, and non-numeric text throws to
                    ' the caller.
                    counter = .Attributes("Version").Value
                    Return counter
                Else
                    'no file with this name exists yet in the metadata
                End If
            End With
        Next
        Return -1    'file version is new, can be assigned as first or next version of the file
    End Function

    ''' <summary>
    ''' Loads a document's metadata into objXMLDoc and returns the newest content name in
    ''' LastVersionFileName. CheckOutDocumentLowLevel provides a temp copy of the metadata, which is
    ''' parsed and then deleted. Entries with missing attributes are logged and skipped. True means
    ''' the file was loaded.
    ''' </summary>
    Public Function Metadata_Read(relDocumentPathSourceFilename As String, LockDocument As Boolean,
                                  ByRef LastVersionFileName As String, ByRef objXMLDoc As Xml.XmlDocument) As Boolean
        Dim RET As String
        Dim dateiname_last_b As String = String.Empty
        Dim MFC As String = String.Empty
        LastVersionFileName = String.Empty
        Dim FinishedOK As Boolean = False
        Dim VersionQuery As String = String.Empty

        ' An empty result means the metadata could not be fetched or decrypted; nothing is loaded
        ' in that case.
        RET = CheckOutDocumentLowLevel(relDocumentPathSourceFilename, LockDocument, True, CaltaTor_FileType.File_MetaData, False)

        If Not RET = String.Empty Then

            Try
                ' objXMLDoc has to be an existing instance; its content is replaced by the loaded
                ' file.
                objXMLDoc.Load(RET)


                For index = 0 To objXMLDoc.DocumentElement.ChildNodes.Count - 1
                    With objXMLDoc.DocumentElement.ChildNodes(index)
                        'ERROR IN METADATAFILE
                        Try
                            dateiname_last_b = .Attributes("FilenameOfDocument").Value

                            VersionQuery = .Attributes("Version").Value
                        Catch ex As Exception
                            Form_InformationPanelSmall.InfoMiniPanel("Integrity failure: " & relDocumentPathSourceFilename & " Version: " & VersionQuery, "FAILURE", False, False, True, True, True)
                            LogFileAddEntry_main("(#4040) File read failed for version: " & VersionQuery, 2, relDocumentPathSourceFilename, Workspace.Workspace_Current_Index)
                        End Try
                    End With
                Next
                ' The last entry in document order wins, which is the most recently appended
                ' version; a broken last entry leaves the name of the entry before it.
                LastVersionFileName = dateiname_last_b
                FinishedOK = True
            Catch ex As Exception
                FinishedOK = False
            End Try
            ' The temp copy is removed after parsing, whether or not loading succeeded.
            FAC.FileAccessController_FileDelete(RET, Workspace.Workspace_Current_Index)

        Else
            LogFileAddEntry_main("(#4010) Metafile read failed - likely password issue", 2, relDocumentPathSourceFilename, Workspace.Workspace_Current_Index)
        End If
        Return FinishedOK
    End Function
#End Region
#End Region
    ''' <summary>
    ''' Folds the latest SFTP rate into a running mean: new = (mean × count + rate) / (count + 1). A
    ''' mean of 100 over 3 samples plus a rate of 200 gives 125, and the count then grows by one.
    ''' </summary>
    Public Function NiceTransferRateSFTP() As String
        'Make average value available for SFTP
        FileTransfer.kBperSec_avrg = (FileTransfer.kBperSec_avrg * FileTransfer.async_count + FileTransfer.kBperSec) / (FileTransfer.async_count + 1)
        FileTransfer.async_count = FileTransfer.async_count + 1
        ' Dividing by 8 here and multiplying by 8 in NiceTransferRate cancel out, so the displayed
        ' number is the mean itself.
        Dim kByte As Double = FileTransfer.kBperSec_avrg / 8

        Return NiceTransferRate(kByte)
    End Function

    ''' <summary>
    ''' Formats a kilobyte rate as bits: the value is multiplied by 8, and above 1000 it is divided
    ''' by 1024 and labelled Mbps/s. For example, 100 gives "800.00 Kbps/s" and 500 gives 4000 /
    ''' 1024 = "3.91 Mbps/s". The decimal separator follows the current culture.
    ''' </summary>
    Public Function NiceTransferRate(kBsec As Double) As String
        Dim MBit As Double = kBsec * 8
        If MBit > 1000 Then 'Megabit > 1000 then Display in Megabit
            MBit = MBit / 1024
            NiceTransferRate = MBit.ToString("0.00") & " Mbps/s "
        Else
            NiceTransferRate = MBit.ToString("0.00") & " Kbps/s "
        End If
    End Function

#Region "Delete Files & Directories from the Filesystem fragments"
    'In a 3 computer constellation abspath needs to be converted to rel -> Take function from metadatainit
    'Expanded for rename and move.
    'File system access for comon file access operations
    Public Sub FilesNuke(FilePathArray() As String, showMessages As Boolean, keepInfoPanelAliveOnExit As Boolean, ByRef ExitWasPressed As Boolean)
        ' Wipes files and folders after an optional confirmation. A folder is handled by wiping
        ' every file below it in one nested call and then deleting the folder tree. Files get
        ' three overwrite passes through FileNuke. GlobalInterrupt stops the wipe between files
        ' and is reported back through ExitWasPressed.
        Dim sourceFile As String
        Dim filepath As String
        Dim atLeastOneDirectory As Boolean = False
        Dim ActionCountIntDiv As Long
        ' An empty array returns before any prompt.
        If FilePathArray.Length = 0 Then Return

        If showMessages Then
            If MessageBox.Show("File(s) and Directories will be permanently deleted and made unrecoverable." & vbCrLf & vbCrLf & "Proceed?", "CaltaTor - Wipe Files", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Return
        End If

        GlobalInterrupt = False
        ActionCountIntDiv = (FilePathArray.Count)

        For Each filepath In FilePathArray
            sourceFile = filepath
            ' The attributes decide between folder and file; a path that does not exist throws
            ' here.
            If (IO.File.GetAttributes(sourceFile) And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
                'Directory Detected
                atLeastOneDirectory = True

                Dim dirs() As String

                dirs = IO.Directory.GetFiles(sourceFile, "*.*", IO.SearchOption.AllDirectories)
                ExitWasPressed = False
                ' The nested call receives all files of the folder and its subfolders at once,
                ' without a prompt, and keeps the progress panel open.
                FilesNuke(dirs, False, True, ExitWasPressed)
                If ExitWasPressed = True Then
                    Code_Base.InformationPanelUpdate(String.Empty, False, False, String.Empty, String.Empty, 0, 0, 0, True, String.Empty, False, False, True)
                    Return
                End If

                Try
                    ' Errors while deleting the folder tree are ignored.
                    System.IO.Directory.Delete(sourceFile, True)
                Catch ex As Exception
                End Try
            Else
                'Delete File if Exists
                ActionCountIntDiv = ActionCountIntDiv - 1
                ' ActionCountIntDiv counts down the files left in this array for the progress
                ' panel.
                Code_Base.InformationPanelUpdate("Wiping " & FilePathArray.Count & " File(s) ", False, False, sourceFile, "Wiping", ActionCountIntDiv, FilePathArray.Count, FilePathArray.Count, True, String.Empty, False, True, True)
                FileNuke(sourceFile, 3)

                Application.DoEvents()
                If GlobalInterrupt Then
                    ExitWasPressed = True
                    Exit For
                End If
            End If
        Next

        If keepInfoPanelAliveOnExit = False Then Code_Base.InformationPanelUpdate(String.Empty, False, False, String.Empty, String.Empty, 0, 0, 0, True, String.Empty, False, False, True)
    End Sub

    ' Delete a File from the File System - it now a wipe or single pass delete option
    Public Function FileNuke(FilePathDelete As String, killpasses As Integer) As Boolean
        ' Overwrites a file killpasses times and then deletes it; a count of zero or less means 2
        ' passes. Returns False for a missing path, for a folder, or when even a plain delete
        ' fails.
        Dim retVal As Boolean = False
        Dim deleteFailed As Boolean = False
        Dim counter As Long = 0

        If killpasses <= 0 Then killpasses = 2

        ' Missing files return False without any write.
        If My.Computer.FileSystem.FileExists(FilePathDelete) = False Then
            Return False
        End If

        If (IO.File.GetAttributes(FilePathDelete) And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
            'Directory Detected
            Return False
        End If

        Dim killpassActual As Integer = 0
        Try
            While (killpassActual <> killpasses)
                killpassActual = killpassActual + 1
                Dim fileBytes() As Byte = IO.File.ReadAllBytes(FilePathDelete)
                If fileBytes.Length > 0 Then
                    ' Each pass replaces the content with length-1 "F" characters plus the line
                    ' break that WriteLine adds. A 100-byte file becomes 99 Fs plus CRLF, 101
                    ' bytes, so every pass grows the file by one byte. An empty file is left
                    ' unwritten.
                    Dim bOutput As String = StrDup(fileBytes.Length - 1, "F")
                    Dim objWriter As New System.IO.StreamWriter(FilePathDelete)
                    objWriter.WriteLine(bOutput)
                    objWriter.Close()
                End If
            End While
            IO.File.Delete(FilePathDelete)
        Catch ex As Exception
            Dim errorMessage As String = ex.Message
            deleteFailed = True
        End Try

        ' When the overwrite loop failed, a plain delete is still tried.
        If deleteFailed Then
            Try
                IO.File.Delete(FilePathDelete)
            Catch ex As Exception
                Dim errorMessage As String = ex.Message
                Return False
            End Try
        End If
        Return True
    End Function


#End Region
#Region "TreeZoom Focus: Directories &  Files & rootfolder"
    ''' <summary>
    ''' Zooms the tree to the file's folder and selects the file in the list.
    ''' </summary>
    Public Sub TreeZoom_File(relPathFile As String)
        Dim ResultDirectory As String
        Dim ResultFilename As String
        ResultDirectory = IO.Path.GetDirectoryName(relPathFile)
        ResultFilename = IO.Path.GetFileName(relPathFile)
        TreeZoom_helper(ResultDirectory, ResultFilename)
    End Sub
    Public Sub TreeZoom_Folder(relPath As String)
        TreeZoom_helper(relPath, String.Empty)
    End Sub

    ''' <summary>
    ''' Expands the tree level by level down to relPath, loading each level's children with
    ''' GetFolders, and then selects that node. It lists the node's files and, when filename is
    ''' given, selects the first list item whose text starts with it. An empty relPath does nothing,
    ''' so the root is never zoomed to.
    ''' </summary>
    Public Sub TreeZoom_helper(relPath As String, filename As String)
        Dim lvi As New ListViewItem
        Dim selectedTN() As System.Windows.Forms.TreeNode
        If relPath = String.Empty Then Exit Sub
        Form_CaltaTor.Cursor = Cursors.WaitCursor
        Form_CaltaTor.TabControl_Files.SelectedIndex = 0
        selectedTN = Form_CaltaTor.Tv1.Nodes.Find(relPath, True)

        Dim sum = String.Empty
        Dim subpaths(), subpath_i, subpath_iminus1 As String
        ' The path is split into segments, so "A\B\C" is visited as "A", then "A\B", then "A\B\C".
        subpaths = Split(relPath, IO.Path.DirectorySeparatorChar)
        subpath_iminus1 = String.Empty

        For Each subpath_i In subpaths

            subpath_iminus1 = sum
            sum = IO.Path.Combine(sum, subpath_i)
            selectedTN = Form_CaltaTor.Tv1.Nodes.Find(sum, True)
            ' If a level's node is missing, the previous level is loaded again so the next segment
            ' can appear.
            If selectedTN.Length = 0 Then selectedTN = Form_CaltaTor.Tv1.Nodes.Find(subpath_iminus1, True)
            If selectedTN.Length <> 0 Then
                ' Loading the children first is what makes the next segment's node findable on the
                ' following pass.
                GetFolders(selectedTN(0))
                Form_CaltaTor.Tv1.SelectedNode = selectedTN(0)
                If Not (IsNothing(Form_CaltaTor.Tv1.SelectedNode)) Then Form_CaltaTor.Tv1.SelectedNode.Expand()
                Form_CaltaTor.Tv1.Focus()
            End If
        Next

        selectedTN = Form_CaltaTor.Tv1.Nodes.Find(relPath, True)

        Try
            ' Selecting the final node throws when it is still missing. That error is ignored, and
            ' the file list is then not loaded below.
            Form_CaltaTor.Tv1.SelectedNode = Form_CaltaTor.Tv1.Nodes.Find(relPath, True)(0)
            Form_CaltaTor.Tv1.Focus()
            If Not (Form_CaltaTor.Tv1.SelectedNode.IsExpanded) Then Form_CaltaTor.Tv1.SelectedNode.Expand()
        Catch ex As Exception
            Dim sd As String = ex.Message
        End Try

        If selectedTN.Length > 0 Then
            GetFiles(relPath, True)
            If Not filename = String.Empty Then
                If Form_CaltaTor.LstFiles.Items.Count > 0 Then
                    ' With isPrefixSearch True, the first item whose text starts with filename
                    ' matches, so "a.txt" also matches "a.txt.bak" if that item comes first.
                    lvi = Form_CaltaTor.LstFiles.FindItemWithText(filename, False, 0, True)
                    If Not lvi Is Nothing Then
                        Form_CaltaTor.LstFiles.Focus()
                        Dim i As Integer = lvi.Index
                        Form_CaltaTor.LstFiles.Items.Item(lvi.Index).Selected = True
                        Form_CaltaTor.LstFiles.Items.Item(lvi.Index).Focused = True
                        Form_CaltaTor.LstFiles.Items.Item(lvi.Index).EnsureVisible()
                    End If
                End If
            End If

        End If
        Form_CaltaTor.Cursor = Cursors.Arrow
    End Sub

#End Region
#End Region

End Module

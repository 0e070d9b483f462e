Imports System.IO
Imports MySql.Data.MySqlClient

Partial Module Code_Base

    ''' <summary>
    ''' Adds each path in FilePathList into the target tree folder. FilePathList must not be Nothing
    ''' when UserInteraction is False, because no dialog fills it then. A failing file is only
    ''' audited, and the loop goes on with the next one.
    ''' </summary>
    Public Sub AddFilesToCaltaTor_Entry(ByVal UserInteraction As Boolean, ByVal FilePathList As String(), ByVal DropEventUseTargetFromTree As Boolean)

        Dim FolderPathFile_Destination, DirectoryPath As String
        Dim Counter, Counter_Error_InitialStatus As Long
        Dim FolderCounter_Total As Long = 0
        Dim Target_node As TreeNode
        Dim FolderBrowse_Source As New FolderBrowserDialog
        Dim Result_addfile As Boolean
        Dim FilePathFile, TemporaryTargetDirectoryRelative, DirectoryPathFile, FilePath As String
        DirectoryPathFile = ""
        FilePath = ""
        Dim NewSelectedNodeRelativePath As String = String.Empty
        HandleExistingFiles.ActionActive = False

        ' With UserInteraction to False, there will be no msgboxing. This is intended for an automated
        ' bulk adding, e.g. via shell

        ' Don't do anything if no CaltaTor is loaded
        If Workspace_Current_Index <= 0 Then
            MsgBox("First load a workspace.", MsgBoxStyle.OkOnly)
            AuditTrailAddEvent("Add File, no workspace active", "Failed")
            Return
        End If

        ' Read target tree node
        If DropEventUseTargetFromTree Then
            ' With DropEventUseTargetFromTree, a tree node must be selected and its Tag holds the
            ' relative target path.
            Target_node = Form_CaltaTor.Tv1.SelectedNode
            TemporaryTargetDirectoryRelative = Target_node.Tag.ToString
        Else
            TemporaryTargetDirectoryRelative = GetActiveRelativePath()
        End If

        ' The Temporary Working Directory should be enviroment variable CaltaTorLocalTempWorkingDirectory like 'C:\Temp'.
        If Not SetUpTemporaryWorkingDirectory(False, False) = True Then
            MsgBox("The temporary working directory is not accessible. Make sure " & vbNewLine & vbNewLine & GlobalVariables.CaltaTorLocalTempWorkingDirectory & vbNewLine & vbNewLine & " is mounted and enough space is available.")
            AuditTrailAddEvent("File Paste, \temp not accessible", "Failed")
            Return
        End If

        ' Don't do anything if any file is checked out
        If Form_CaltaTor.ListView_CheckOutDocuments.Items.Count > 0 Then
            ' Adding is refused while any document is checked out.
            MsgBox("Check-in all files first.", MsgBoxStyle.OkOnly)
            AuditTrailAddEvent("Add File with checked-out files", "Failed")
            Return
        End If

        ' If triggered by mouse instead of Shell...
        If UserInteraction Then

            Form_CaltaTor.OpenFileDialog1.Multiselect = True
            Form_CaltaTor.OpenFileDialog1.Title = "CaltaTor - File Selection"
            Form_CaltaTor.OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
            Form_CaltaTor.OpenFileDialog1.Filter = "All files (*.*)|*.*"
            Form_CaltaTor.OpenFileDialog1.FilterIndex = 1
            Form_CaltaTor.OpenFileDialog1.FileName = ""

            ' Fill FilePathFile array with all the files
            If Form_CaltaTor.OpenFileDialog1.ShowDialog = DialogResult.OK Then
                FilePathList = Form_CaltaTor.OpenFileDialog1.FileNames
            Else
                Return
            End If
        End If

        ' Make sure that the user knows it might take a while and a lot of space if many files are selected
        If FilePathList.Length > 5 Then
            Select Case MessageBox.Show("You selected " & FilePathList.Length & " files. Make sure your online Storages provide the required ressources and bandwith. Would you like to proceed?", "CaltaTor - Directory and File selection", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Case Windows.Forms.DialogResult.No
                    Return
            End Select
        End If

        ' Go through FilePathFile array and add each File.

        ' Reset as the other long runs do: an interrupt left by an earlier dialog would stop each
        ' hosted upload after its first chunk.
        GlobalInterrupt = False
        FolderCounter_Total = FilePathList.Count
        ' This is a snapshot taken before the loop. HandleErrorsDuringAddFile reports only the
        ' increase, e.g. 4 before and 7 after shows "3 issue(s)".
        Counter_Error_InitialStatus = WS_Error_Count(Workspace_Current_Index)

        For Each FilePathFile In FilePathList

            ' No way to abort this part...

            InformationPanelUpdate("Adding " & FilePathList.Count & " File(s) to CaltaTor", True, False, FilePathFile, "Copy", CInt(FolderCounter_Total), FilePathList.Count, FilePathList.Count, True, "", False, True, True)

            ' The root of source is the file's own folder, so only the file name ends up under the
            ' target folder.
            DirectoryPath = System.IO.Path.GetDirectoryName(FilePathFile)

            Result_addfile = AddFileToCaltaTor(TemporaryTargetDirectoryRelative, DirectoryPath, FilePathFile, False, True, False, Workspace_Current_Index)

            If Result_addfile Then
                AuditTrailAddEvent("Add File", "OK", FilePathFile)
            Else
                AuditTrailAddEvent("Add File", "Failed", FilePathFile)
            End If

            ' This counts down the files still remaining, for the information panel.
            FolderCounter_Total = FolderCounter_Total - 1

            ' After the loop this holds the last file's target path. With an empty list it stays
            ' "", which is then passed to TreeZoom_File.
            FilePath = IO.Path.Combine(TemporaryTargetDirectoryRelative, IO.Path.GetFileName(FilePathFile))

        Next

        ' The tree is refreshed once after all files, not once per file.
        GetFiles(TemporaryTargetDirectoryRelative, True)
        TreeZoom_File(FilePath)

        InformationPanelUpdate("", True, False, "", "", 0, 0, 0, True, "", False, False, True)

        ' Test if error messages were raised during file processing, show msg in that case
        ' This has no egde case, because all time dependent conditions are fix wihtin this configuration,
        ' e.g. The WS_Error_Count() table is not changed when reading this
        HandleErrorsDuringAddFile(Counter_Error_InitialStatus)

    End Sub

    ''' <summary>
    ''' Shows a message only if the workspace error count grew since the given snapshot. Nothing is
    ''' shown if the count is equal or smaller.
    ''' </summary>
    Public Sub HandleErrorsDuringAddFile(ByVal Error_count_initially As Long)

        ' Test if error messages were raised during file processing, show msg in that case
        ' This has no egde case, because all time dependent conditions are fix wihtin this configuration,
        ' e.g. The WS_Error_Count() table is not changed when reading this

        If (Error_count_initially < WS_Error_Count(Workspace_Current_Index)) Then
            Dim Error_Count_difference As Long = WS_Error_Count(Workspace_Current_Index) - Error_count_initially
            MessageBox.Show("There where " & Error_Count_difference & " issue(s) handled during the check in process, e.g. 'filename to long'. You may want to check the log files.", "CaltaTor - File check in", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub


    ''' <summary>
    ''' Appends one upload entry, and shows metadata entries only in the upload list view, keyed by
    ''' relPathFileMetaname.
    ''' </summary>
    Public Function AddFileToCaltaTor_UploadQueue(ByVal FileSnippet_SourcePathFileAbs As String,
                                                 ByVal FileSnippet_SourcePathAbs As String,
                                                 ByVal workspaceindex As Integer,
                                                 ByVal CaltaTorDirectory As String,
                                                 ByVal TargetDirectoryRelative As String,
                                                 ByVal TargetDirectoryFileRelative As String,
                                                 ByVal ServerNumber As Integer,
                                                 ByVal Filetype As CaltaTor_FileType,
                                                 ByVal relPathFileMetaname As String
                                                 ) As Boolean

        ' This function does only add to the queue.

        Dim QueueEntry As UploadQueueStruct
        QueueEntry.FileSnippet_SourcePathFileAbs = FileSnippet_SourcePathFileAbs
        QueueEntry.FileSnippet_SourcePathAbs = FileSnippet_SourcePathAbs
        QueueEntry.workspaceindex = workspaceindex
        QueueEntry.CaltaTorDirectory = CaltaTorDirectory
        QueueEntry.TargetDirectoryRelative = TargetDirectoryRelative
        QueueEntry.TargetDirectoryFileRelative = TargetDirectoryFileRelative
        QueueEntry.ServerNumber = ServerNumber
        QueueEntry.relPathFileMetaname = relPathFileMetaname
        ' IDs are 1-based and follow the list count. They stay unique only while entries are only
        ' appended.
        QueueEntry.FileID = CULng(UploadQueue.FileList.Count + 1)
        QueueEntry.FileUploaded = False
        QueueEntry.UploadPercent = 0
        UploadQueue.FileList.Add(QueueEntry)


        ' Only add Metadata to the listview because Userdata should not be distrubted
        ' to the cloud in a readable format.
        If Filetype = CaltaTor_FileType.File_MetaData Then

            ' Metadata Zip-file will not be uploaded because it does already reside in the CaltaTor local cache.
            ' For a better user experience I will show the snippets to be uploaded in the panel.
            Dim lvitemfound As Boolean = True
            Dim lvi As ListViewItem()

            lvitemfound = True
            lvi = Form_CaltaTor.UploadQueue_ListView.Items.Find(QueueEntry.relPathFileMetaname, True)
            If lvitemfound And lvi.Length > 0 Then
                ' An existing row for the same metadata name is reused and its percentage reset,
                ' so no duplicate row appears.
                lvi(0).SubItems(1).Text = CStr(QueueEntry.UploadPercent)
            Else
                ' If not fond, the create new entry in the listview
                Dim ListViewItem_New As ListViewItem
                ListViewItem_New = Form_CaltaTor.UploadQueue_ListView.Items.Add(relPathFileMetaname)
                ListViewItem_New.Name = QueueEntry.relPathFileMetaname
                ' This empty subitem makes SubItems(1) exist for later percentage updates.
                ListViewItem_New.SubItems.Add(String.Empty)
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Adds one file: it writes the metadata, then splits, encrypts and distributes the metadata
    ''' result through Helper_01. Returns True only if both steps succeeded, or if the redundancy
    ''' check chose to skip the file. File watchers and the search timer are stopped while this
    ''' runs.
    ''' </summary>
    Public Function AddFileToCaltaTor(ByVal RootOfTarget As String,
                                     ByVal RootOfSource As String,
                                     ByVal SourcePathFile As String,
                                     ByVal hideflag As Boolean,
                                     ByVal PreventiveDeleteInTempDir As Boolean,
                                     ByVal IamACheckinFile As Boolean,
                                     ByVal workspaceID As Integer
        ) As Boolean

        Dim wasSomeWorkDone As Boolean = True

        ' Initializes the DocInfo sql tag
        Dim MySqlConnection_DocInfo As MySqlConnection
        Dim MySQLReaderCommand_DocInfo As MySqlCommand
        Dim SqlStatement As String
        Dim MetadataFileSnippetServer As String = String.Empty
        Dim MetadataFileSnippetLocalAbs As String = String.Empty
        Dim Metadata_Write_Result As Boolean
        Dim wasSomeWorkDone_contentdata As Boolean
        Dim CheckInFilenamePrefix As String = String.Empty
        Dim SourcePathFileRelative As String
        Dim Snippet_size As Integer

        ' Can I really add this file?
        If Not FAC.FileAccessController_FileExists(SourcePathFile, True, Workspace_Current_Index) Then
            ' This returns before the watchers and the timer are touched, so there is nothing to
            ' re-enable on this path.
            Return False
        End If

        ' Start working

        FileWatcher1Stop_()
        FileWatcher2Stop_()

        ' Disable timer for file searching while I am working on adding a file, because the
        ' the searchthread will access other locations of the CaltaTor via FAC and this will fail 
        ' eventually.
        Form_CaltaTor.Timer_Search.Enabled = False

        ' Check for redundant entiries in destination
        Dim SourcePathFileRelative_handled As String
        Dim SourcePathFileToBeChecked_handled As String = String.Empty

        ' Check-ins skip the redundancy check, so CheckInFilenamePrefix stays empty for them.
        If Not IamACheckinFile Then

            ' This is for normal Add File or Add Folder action. this is not done for a Check-in action.

            ' Remove the common start of the pathfile{ abs-source }, eg. \\server\x\y\z\document.pdf -> \x\y\z\document.pdf
            SourcePathFileRelative = Replace(SourcePathFile, RootOfSource, String.Empty)
            ' The leading backslash must go, because Path.Combine drops RootOfTarget when the
            ' second part is rooted. Example: source "C:\Docs\a\b.pdf" with root "C:\Docs" gives
            ' "\a\b.pdf", then "a\b.pdf", then with target "X" it gives "X\a\b.pdf".
            If SourcePathFileRelative.Length > 0 Then
                If SourcePathFileRelative(0) = IO.Path.DirectorySeparatorChar Then SourcePathFileRelative = SourcePathFileRelative.Remove(0, 1)
            End If
            ' Add RootOfTarget to Pathfile{ rel-target }, eg \x\y\z\document.pdf -> a\b\c\x\y\z\document.pdf
            SourcePathFileRelative = IO.Path.Combine(RootOfTarget, SourcePathFileRelative)


            Select Case Code_FileOperations.HandleAddRedundantFiles(IamACheckinFile,
                                                                    SourcePathFileRelative,
                                                                    SourcePathFileToBeChecked_handled
                    )
                ' Codes 30 and 40 both skip the work, and the function then still returns True.
                ' Only GlobalInterrupt tells 30 apart from 40.
                Case 30
                    ' The check for redundant files failed, stop working and return false
                    GlobalInterrupt = True
                    wasSomeWorkDone = False

                ' The file name of the path returned by the check is passed to Metadata_Write as
                ' the prefix.
                Case 10
                    ' Redundant files exist
                    CheckInFilenamePrefix = IO.Path.GetFileName(SourcePathFileToBeChecked_handled)

                Case 20
                    ' No redundant files exist, just go forward

                Case 40
                    wasSomeWorkDone = False

                ' Unknown codes proceed like 20.
                Case Else

            End Select

        End If

        ' Proceed only if no global interrupt
        If wasSomeWorkDone Then

            ' Progress bar might be 1 or 2 files on each server, so it must in 50 chunks...
            Dim SourcePathFileSize As Integer = SourcePathFile.Length
            UploadPercentage_previous = 0

            ' -------------------------------------------------
            ' Generate Metadata
            ' -------------------------------------------------

            Metadata_Write_Result = Metadata_Write(SourcePathFile,
                                                   RootOfTarget,
                                                   RootOfSource,
                                                   PreventiveDeleteInTempDir,
                                                   MetadataFileSnippetLocalAbs,
                                                   IamACheckinFile,
                                                   CheckInFilenamePrefix,
                                                   workspaceID
                )

            ' Helper_01 works on whatever Metadata_Write left in MetadataFileSnippetLocalAbs. Its
            ' RootOfSource is the temp working directory, so the snippet paths stay relative to
            ' temp.
            MetadataFileSnippetServer = MetadataFileSnippetLocalAbs
            wasSomeWorkDone_contentdata = False

            ' Proceed only if Metadata_Write was ok
            If Metadata_Write_Result = True Then

                ' -------------------------------------------------
                ' Generate Data to be protected, e.g. zipping, encrytion, Metadataaddition 
                ' -------------------------------------------------

                hideflag = True

                UploadPercentage_previous = 0

                wasSomeWorkDone_contentdata = AddFileToCaltaTorHelper_01(RootOfTarget,
                                                                        GlobalVariables.CaltaTorLocalTempWorkingDirectory,
                                                                        MetadataFileSnippetServer,
                                                                        hideflag,
                                                                        PreventiveDeleteInTempDir,
                                                                        IamACheckinFile,
                                                                        CaltaTor_FileType.File_ContentData,
                                                                        Workspace_Current_Index
                    )

            End If

            Dim metafilename As String

            ' Replace removes every occurrence of RootOfSource, not only a leading one.
            metafilename = Replace(SourcePathFile, RootOfSource, String.Empty)

            If (Metadata_Write_Result And wasSomeWorkDone_contentdata) Then
                LogFileAddEntry_main("File added successfully", 1, metafilename, CStr(Workspace_Current_Index))
            Else
                LogFileAddEntry_main("Adding File failed", 1, metafilename, CStr(Workspace_Current_Index))
            End If

        Else
            ' No error appeard, so I return TRUE, but no work was done
            Metadata_Write_Result = True
            wasSomeWorkDone_contentdata = True
        End If


        ' Re-enable Timer for file searching as I am done with adding files for now.
        Form_CaltaTor.Timer_Search.Enabled = True

        ' Both flags are True on the skipped path, so skipping reports success.
        Return (Metadata_Write_Result And wasSomeWorkDone_contentdata)

    End Function

    ''' <summary>
    ''' Maps a file type and snippet number 1 to 3 to its configured extension. Any other number or
    ''' type gives an empty string.
    ''' </summary>
    Public Function Extension(ByVal FileType As CaltaTor_FileType, ByVal ThisSnippetNumber As Integer) As String

        Select Case FileType
            Case CaltaTor_FileType.File_MetaData
                Select Case ThisSnippetNumber
                    Case 1
                        Extension = GlobalVariables.FileExtension_Metadata_A
                    Case 2
                        Extension = GlobalVariables.FileExtension_Metadata_B
                    Case 3
                        Extension = GlobalVariables.FileExtension_Metadata_C
                    Case Else
                        Return String.Empty
                End Select

            Case CaltaTor_FileType.File_ContentData
                Select Case ThisSnippetNumber
                    Case 1
                        Extension = GlobalVariables.FileExtension_Contentdata_A
                    Case 2
                        Extension = GlobalVariables.FileExtension_Contentdata_B
                    Case 3
                        Extension = GlobalVariables.FileExtension_Contentdata_C
                    Case Else
                        Return String.Empty
                End Select

            Case CaltaTor_FileType.UserData
                Select Case ThisSnippetNumber
                    Case 1
                        Extension = GlobalVariables.FileExtension_Userdata_A
                    Case 2
                        Extension = GlobalVariables.FileExtension_Userdata_B
                    Case 3
                        Extension = GlobalVariables.FileExtension_Userdata_C
                    Case Else
                        Return String.Empty
                End Select

            Case Else
                Return String.Empty
        End Select

    End Function

    Public Function AddFileToCaltaTorHelper_01(
                        ByVal RootOfTarget As String,
                        ByVal RootOfSource As String,
                        ByVal SourcePathFile As String,
                        ByVal hideflag As Boolean,
                        ByVal PreventiveDeleteInTempDir As Boolean,
                        ByVal IamACheckinFile As Boolean,
                        ByVal FileType As CaltaTor_FileType,
                        ByVal WorkspaceIndex As Integer
        ) As Boolean

        Dim FilePathFile_Destination As String = Nothing

        AddFileToCaltaTorHelper_01 = False

        If Not FAC.FileAccessController_FileExists(SourcePathFile, True, WorkspaceIndex) Then
            Return False
        End If

        Dim DirectoryPath_abs As String
        Dim FilePathFileName As String
        Dim FilePathFile_New_abs As String
        Dim FilePathFile_New_rel As String
        Dim Snippets_temp_directory_abs_1 As String
        Dim Snippets_temp_directory_abs_2 As String
        Dim Snippets_temp_directory_abs_3 As String
        Dim FilePathFile_Sippet_1_zzz As String
        Dim FilePathFile_Sippet_2_zzz As String
        Dim FilePathFile_Sippet_3_zzz As String
        Dim PathFileName_temp_abs As String
        Dim PathFileName_temp_rel As String
        Dim snippet_size As Double
        Dim DirectoryPath_rel As String
        Dim command_fs As FileSystemCommandType
        Dim RootOfTarget_Distribute As String
        Dim StorageTypeIndex As Integer
        Dim workcomplete1, workcomplete2, workcomplete3, workcomplete4, workcomplete5, workcomplete6 As Boolean

        ' This must be relative, because in the next steps it 
        ' will be cut together with the redundand pathes.
        If RootOfSource = "" Then
            DirectoryPath_rel = ""
        Else
            DirectoryPath_rel = System.IO.Path.GetDirectoryName(SourcePathFile)
            DirectoryPath_rel = Replace(DirectoryPath_rel, RootOfSource, String.Empty)
        End If

        FilePathFileName = System.IO.Path.GetFileName(SourcePathFile)

        If DirectoryPath_rel.Length > 0 Then
            If DirectoryPath_rel(0) = "\" Or DirectoryPath_rel(0) = "/" Then DirectoryPath_rel = DirectoryPath_rel.Remove(0, 1)
        End If


        ' Datei-Verzeichnisse
        ' Mit Gleicher Target_directory_rel

        Snippets_temp_directory_abs_1 = System.IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, DirectoryPath_rel)
        ' All three snippet directories resolve to the same temp path, so the three snippets
        ' differ only by the extension from Extension(). Those extensions must stay distinct per
        ' snippet number, or the snippets overwrite each other.
        Snippets_temp_directory_abs_2 = System.IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, DirectoryPath_rel)
        Snippets_temp_directory_abs_3 = System.IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, DirectoryPath_rel)

        ' Hier wird eine PathFileName_temp ermittelt, die die uploads eindeutig identifiert, was wichtig ist, damit
        ' die Snippets in das Uploadprogramm kommen

        ' files to be uploaded to the server

        FilePathFile_Sippet_1_zzz = System.IO.Path.Combine(Snippets_temp_directory_abs_1, FilePathFileName + Extension(FileType, 1))
        FilePathFile_Sippet_2_zzz = System.IO.Path.Combine(Snippets_temp_directory_abs_2, FilePathFileName + Extension(FileType, 2))
        FilePathFile_Sippet_3_zzz = System.IO.Path.Combine(Snippets_temp_directory_abs_3, FilePathFileName + Extension(FileType, 3))

        ' Create File and Directory path and name

        DirectoryPath_abs = System.IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, DirectoryPath_rel)

        ' This is the working copy that all three snippets are split from. It lies in the same
        ' directory as the snippets, and their names are this name plus the snippet extension.
        FilePathFile_New_abs = System.IO.Path.Combine(Snippets_temp_directory_abs_3, FilePathFileName)


        ' Overwrite existing file in CaltaTor component temp

        If Not (FAC.FileAccessController_DirectoryCreate(DirectoryPath_abs, WorkspaceIndex)) Then
            ' Ignore that the folder does allready exist
        End If

        ' Make sure temp dir file is something new
        If Not SourcePathFile.ToLower = FilePathFile_New_abs.ToLower Then

            ' An earlier run that returned after a failed split can leave this working copy behind
            ' in temp. The preventive delete makes sure the copy below starts from the current
            ' source.
            If PreventiveDeleteInTempDir Then
                If FAC.FileAccessController_FileExists(FilePathFile_New_abs, False, WorkspaceIndex) Then
                    FAC.FileAccessController_FileDelete(FilePathFile_New_abs, WorkspaceIndex)
                End If
            End If

            ' Copy selected file to temp dir, so I can work with it without destroying something
            FAC.FileAccessController_FileCopy(SourcePathFile, FilePathFile_New_abs, WorkspaceIndex)

        End If

        ' Split, zip and encrypt file into temp directory CaltaTor work directory (3 snippets)

        If (AddFileToCaltaTorHelper_02(FilePathFile_New_abs, 3, 1, FileType, WorkspaceIndex) = False) Then
            ' Snippets are produced one after another from the same working copy. Any failure
            ' returns at once, leaving the working copy and any earlier snippets in temp.
            Return (False)
        End If
        If (AddFileToCaltaTorHelper_02(FilePathFile_New_abs, 3, 2, FileType, WorkspaceIndex) = False) Then
            Return (False)
        End If
        If (AddFileToCaltaTorHelper_02(FilePathFile_New_abs, 3, 3, FileType, WorkspaceIndex) = False) Then
            Return (False)
        End If

        ' Cleanup unwanted files in CaltaTor
        FAC.FileAccessController_FileDelete(FilePathFile_New_abs, WorkspaceIndex)


        ' Distribute zip files to all three cloud directories
        '-------------
        ' A: \1\CaltaTor\TEST.xyz.ContentData.zipAES.1of3
        ' B: \2\CaltaTor\TEST.xyz.ContentData.zipAES.2of3
        ' C: \1\CaltaTor\TEST.xyz.ContentData.zipAES.2of3

        workcomplete1 = DistributeSnippetsToCloudDrive(GlobalVariables.CaltaTorDirectory1,
                                        DirectoryPath_rel,
                                        FilePathFileName,
                                        Extension(FileType, 1),
                                        FilePathFile_Sippet_1_zzz,
                                        hideflag,
                                        IamACheckinFile,
                                        snippet_size,
                                        WorkspaceIndex,
                                        FileType,
                                        1
            )

        ' Progress is counted per storage in two halves of 50, because each storage receives
        ' exactly two snippets. Storage 1 reaches 50 after snippet 1 and 100 after snippet 2.
        ' Storage 2 reaches 50 after snippet 1 and 100 after snippet 3. Storage 3 reaches 50 after
        ' snippet 2 and 100 after snippet 3. SFTP storages get no panel update here.
        RootOfTarget_Distribute = GlobalVariables.CaltaTorDirectory1
        command_fs = FAC.GetStorageTypeAndNicePath(RootOfTarget_Distribute, StorageTypeIndex, WorkspaceIndex)
        If command_fs <> FileSystemCommandType.SFTP Then
            Form_InformationPanel.UpdateBigPanelServer(snippet_size, 50, 1)
        End If

        ' Each storage ends up holding two different snippets. Directory 1 gets snippets 1 and 2,
        ' directory 2 gets 1 and 3, and directory 3 gets 2 and 3. Losing any one storage therefore
        ' still leaves all three snippets on the other two.
        workcomplete2 = DistributeSnippetsToCloudDrive( _
                                        GlobalVariables.CaltaTorDirectory2, _
                                        DirectoryPath_rel, FilePathFileName, _
                                        Extension(FileType, 1), _
                                        FilePathFile_Sippet_1_zzz, _
                                        hideflag, _
                                        IamACheckinFile, _
                                        snippet_size, _
                                        WorkspaceIndex, _
                                        FileType, 2
            )
        RootOfTarget_Distribute = GlobalVariables.CaltaTorDirectory2
        command_fs = FAC.GetStorageTypeAndNicePath(RootOfTarget_Distribute, StorageTypeIndex, WorkspaceIndex)
        If command_fs <> FileSystemCommandType.SFTP Then
            Form_InformationPanel.UpdateBigPanelServer(snippet_size, 50, 2)
        End If

        workcomplete3 = DistributeSnippetsToCloudDrive( _
                                        GlobalVariables.CaltaTorDirectory1, _
                                        DirectoryPath_rel, FilePathFileName, _
                                        Extension(FileType, 2), _
                                        FilePathFile_Sippet_2_zzz, _
                                        hideflag, _
                                        IamACheckinFile, _
                                        snippet_size, _
                                        WorkspaceIndex, FileType, 1
            )
        RootOfTarget_Distribute = GlobalVariables.CaltaTorDirectory1
        command_fs = FAC.GetStorageTypeAndNicePath(RootOfTarget_Distribute, StorageTypeIndex, WorkspaceIndex)
        If command_fs <> FileSystemCommandType.SFTP Then
            Form_InformationPanel.UpdateBigPanelServer(snippet_size, 100, 1)
        End If

        workcomplete4 = DistributeSnippetsToCloudDrive(
                                        GlobalVariables.CaltaTorDirectory3,
                                        DirectoryPath_rel,
                                        FilePathFileName,
                                        Extension(FileType, 2),
                                        FilePathFile_Sippet_2_zzz,
                                        hideflag,
                                        IamACheckinFile,
                                        snippet_size,
                                        WorkspaceIndex,
                                        FileType,
                                        3
            )
        RootOfTarget_Distribute = GlobalVariables.CaltaTorDirectory3
        command_fs = FAC.GetStorageTypeAndNicePath(RootOfTarget_Distribute, StorageTypeIndex, WorkspaceIndex)
        If command_fs <> FileSystemCommandType.SFTP Then
            Form_InformationPanel.UpdateBigPanelServer(snippet_size, 50, 3)
        End If

        workcomplete5 = DistributeSnippetsToCloudDrive(
                                        GlobalVariables.CaltaTorDirectory2,
                                        DirectoryPath_rel,
                                        FilePathFileName,
                                        Extension(FileType, 3),
                                        FilePathFile_Sippet_3_zzz,
                                        hideflag,
                                        IamACheckinFile,
                                        snippet_size,
                                        WorkspaceIndex,
                                        FileType,
                                        2
            )
        RootOfTarget_Distribute = GlobalVariables.CaltaTorDirectory2
        command_fs = FAC.GetStorageTypeAndNicePath(RootOfTarget_Distribute, StorageTypeIndex, WorkspaceIndex)
        If command_fs <> FileSystemCommandType.SFTP Then
            Form_InformationPanel.UpdateBigPanelServer(snippet_size, 100, 2)
        End If

        workcomplete6 = DistributeSnippetsToCloudDrive(
                                        GlobalVariables.CaltaTorDirectory3,
                                        DirectoryPath_rel,
                                        FilePathFileName,
                                        Extension(FileType, 3),
                                        FilePathFile_Sippet_3_zzz,
                                        hideflag,
                                        IamACheckinFile,
                                        snippet_size,
                                        WorkspaceIndex,
                                        FileType,
                                        3
            )
        RootOfTarget_Distribute = GlobalVariables.CaltaTorDirectory3
        command_fs = FAC.GetStorageTypeAndNicePath(RootOfTarget_Distribute, StorageTypeIndex, WorkspaceIndex)
        If command_fs <> FileSystemCommandType.SFTP Then
            Form_InformationPanel.UpdateBigPanelServer(snippet_size, 100, 3)
        End If

        ' The file counts as added only if all six copies were distributed. A single failed
        ' storage makes the whole result False.
        AddFileToCaltaTorHelper_01 = workcomplete1 And workcomplete2 And workcomplete3 And workcomplete4 And workcomplete5 And workcomplete6

        ' Delete Zipfile from CaltaTor work path
        FAC.FileAccessController_FileDelete(FilePathFile_Sippet_1_zzz, WorkspaceIndex)
        ' The temp snippets are deleted whatever the six distribution results were.
        FAC.FileAccessController_FileDelete(FilePathFile_Sippet_2_zzz, WorkspaceIndex)
        FAC.FileAccessController_FileDelete(FilePathFile_Sippet_3_zzz, WorkspaceIndex)

    End Function

    Private Function AddFileToCaltaTorHelper_02(ByVal File_temp_pathfile As String,
                                               ByVal TotalNumberOfSnippets As Integer,
                                               ByVal ThisSnippetNumber As Integer,
                                               ByVal FileType As CaltaTor_FileType,
                                               ByVal workspaceindex As Integer
        )

        Dim fileExtension_dummy As String = Extension(FileType, ThisSnippetNumber)
        ' Example: with a working copy "C:\Temp\a\report.pdf", snippet n becomes
        ' "C:\Temp\a\report.pdf" plus Extension(FileType, n).
        Dim UnencryptedPathFileName As String = File_temp_pathfile + fileExtension_dummy

        ' Progress bar might be 1 or 2 files on each server, so it must in 50 chunks...
        '
        ' File_temp_pathfile should be the something like c\temp\document.ppt 

        ' Spliting creates three shares (Snippet) of the file. The original file still exists after
        ' this call and so does the snippet if fileExtension_dummy is set to "". The Snippet does always get
        ' a compressor extension of .zip. Most programms can't read a zip file without a 
        ' particular decompressor like winrar in case of zip.

        If Not FileSplitAndCompress(File_temp_pathfile, UnencryptedPathFileName, TotalNumberOfSnippets, ThisSnippetNumber) Then
            Return (False)
        End If

        ' Encrypt Snippet 
        ' 
        ' The File_temp_pathfile.ext.zip is an intermediate product only. We encrypt the file and create a new file
        ' File_temp_pathfile.ext.zipAES this file gets written to the CaltaTor. The job of the Encrypted file is to protect
        ' the contents, so that the user can safely upload the document to public drives, e.g. DropBox and Gigahost

        Dim EncryptedPathFileName As String
        Dim Password As String
        Dim PlainPathFileName As String

        PlainPathFileName = UnencryptedPathFileName
        Password = GetPassword(FileType, PlainPathFileName)
        ' The encrypted file is written beside the plain zip under an extra extension. It is then
        ' renamed back to the plain name, so the final snippet keeps the name Helper_01 expects:
        ' working copy name plus snippet extension.
        EncryptedPathFileName = PlainPathFileName + GlobalVariables.FileExtension_Encrypted

        ' Encrypts the Zipfile and writes back to disk as "zipAES" file

        If Not EncryptOrDecryptFile(PlainPathFileName, EncryptedPathFileName, CryptoAction.ActionEncrypt, Password, ThisSnippetNumber, True) Then
            ' On a failed encryption the plain zip stays in temp. It is deleted only after
            ' encryption succeeded, which also frees the name the rename below takes over.
            Return (False)
        End If

        ' Delete the unencrpted zip files, but only if the encrypted file is ok
        FAC.FileAccessController_FileDelete(PlainPathFileName, workspaceindex)

        ' cut off the encrypted extension at the end of the filename
        If Not (FAC.FileAccessController_FileRename(EncryptedPathFileName, PlainPathFileName, workspaceindex)) Then
            LogFileAddEntry_main("(#3020) Add document failed", 1, PlainPathFileName, CStr(Workspace_Current_Index))
            Return (False)
        End If

        ' Clear Passwort string
        Password = String.Empty
        Return (True)

    End Function


    ''' <summary>
    ''' Checks in the selected documents from either the all-files tab or the checked-out tab.
    ''' Returns True only when no selected file was found in use. Missing workspace, missing
    ''' permission, no selection, or a single locked file return False.
    ''' </summary>
    Public Function CheckInDocument() As Boolean

        Dim SelectedTabDetectSourceFiles As Integer
        Dim CheckInFilename As String = String.Empty
        Dim CheckInFilenameRelative As String = String.Empty
        Dim CheckInpathRelative As String
        Dim CheckInpathRelativeAbs As String
        Dim FilePath_Absolute As String
        Dim RootChanged As Boolean = False
        Dim SelectedItemsCount As Integer = 0
        Dim CheckInFilenameAbs As String
        Dim CheckInFilenameRelativeAbs As String
        Dim CheckInMultiFileCountCounter As Long = 0
        Dim OneFileIsLocked As Boolean
        Dim CheckInFilesListViewObjectList As ListView.SelectedListViewItemCollection = Nothing

        CheckInDocument = False

        ' Don't do anything if no CaltaTor is loaded
        If Workspace_Current_Index <= 0 Then
            MsgBox("First load a workspace.", MsgBoxStyle.OkOnly)
            AuditTrailAddEvent("Check-in document, no workspace active", "Failed")
            Return False
        End If

        ' Permission Check
        If Not UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, 110, True, False) Then Exit Function

        ' Detect which listview is active -> set row of files to be written back
        If Form_CaltaTor.TabControl_Files.SelectedTab.Name = "TabPageAllFiles" Then
            ' On this tab the file name is in column 0, and its folder is the currently active
            ' relative path.
            SelectedTabDetectSourceFiles = 1
            SelectedItemsCount = Form_CaltaTor.LstFiles.SelectedItems.Count
            CheckInFilesListViewObjectList = Form_CaltaTor.LstFiles.SelectedItems
        ElseIf Form_CaltaTor.TabControl_Files.SelectedTab.Name = "TabPageFilesCheckedOut" Then
            ' On this tab column 1 holds the full relative path of the checked-out file.
            SelectedTabDetectSourceFiles = 2
            SelectedItemsCount = Form_CaltaTor.ListView_CheckOutDocuments.SelectedItems.Count
            CheckInFilesListViewObjectList = Form_CaltaTor.ListView_CheckOutDocuments.SelectedItems
        End If

        ' No file selected
        If SelectedItemsCount <= 0 Then
            ' When neither tab is active, the count stays 0 and this exit is taken.
            MsgBox("No document selected. Please first select a document, then Check-in.")
            Exit Function
        End If

        OneFileIsLocked = False

        For Each element In CheckInFilesListViewObjectList

            CheckInMultiFileCountCounter = CheckInMultiFileCountCounter + 1

            ' Read files to be checked in from Listview
            If SelectedTabDetectSourceFiles = 1 Then
                ' Detect filename and path from LstFiles
                CheckInFilename = element.subitems(0).text
                CheckInpathRelative = GetActiveRelativePath()

                CheckInFilenameAbs = IO.Path.Combine(CaltaTorLocalTempWorkingDirectory, CheckInpathRelative)

                CheckInFilenameRelative = IO.Path.Combine(CheckInpathRelative, CheckInFilename)
            Else
                ' Detect filename and path from ListView_CheckOutDocuments
                CheckInFilenameRelative = element.subitems(1).text
                CheckInpathRelative = IO.Path.GetDirectoryName(CheckInFilenameRelative)

                ' The checked-out copy lives under the temp working directory at the same relative
                ' path it has in the workspace.
                CheckInFilenameAbs = IO.Path.Combine(CaltaTorLocalTempWorkingDirectory, CheckInpathRelative)
                CheckInFilename = IO.Path.GetFileName(CheckInFilenameRelative)
            End If

            Form_InformationPanelSmall.InfoMiniPanel("Check-In: " & CheckInFilename, "...", False, False, True, True, True)
            CheckInFilenameRelativeAbs = IO.Path.Combine(CheckInFilenameAbs, CheckInFilename)

            ' Check out file need to exist in %temp% (CheckInFilenameabs)
            If FAC.FileAccessController_FileExists(CheckInFilenameRelativeAbs, False, Workspace_Current_Index) Then

                ' Is file open in an other application?
                If IsFileInUse_Variante1(CheckInFilenameRelativeAbs) Then
                    ' Abbruch da Datei noch woanders in Gebrauch ist.
                    Form_InformationPanelSmall.InfoMiniPanel("Check-In: " & CheckInFilename, "blocked", False, False, True, True, True)

                    ' Only one file selected an canceled -> abort
                    If (CheckInFilesListViewObjectList.Count = 1) Then
                        ' A single locked selection aborts with a message. With several selected,
                        ' the locked file is skipped and the rest are still checked in.
                        MsgBox("This File is in use, close it first, then check-in again." _
                                             & vbNewLine & vbNewLine & ">>" _
                                             & CheckInFilename & "<<", MsgBoxStyle.OkOnly, "CaltaTor File Check-in")
                        AuditTrailAddEvent("File check-in", "FAILED", CheckInFilename)
                        Exit Function
                    Else
                        OneFileIsLocked = True
                        AuditTrailAddEvent("File check-in", "FAILED", CheckInFilename)
                        ' Not the last file -> ignore, do not cancel all other files

                    End If

                Else

                    ' Do the check-in: Add file in temp dir to CaltaTor, delete Flagfile, remove file from temp dir

                    Form_InformationPanelSmall.InfoMiniPanel("Check-In: " & CheckInFilename, "checking in", False, False, True, True, True)
                    Form_InformationPanelSmall.InfoMiniPanel("Upload", "...", False, False, True, True, True)
                    ' An empty RootOfTarget with the temp directory as RootOfSource keeps the
                    ' stored path equal to the relative check-out path. IamACheckinFile=True skips
                    ' the redundancy check.
                    If AddFileToCaltaTor(String.Empty, CaltaTorLocalTempWorkingDirectory, CheckInFilenameRelativeAbs, False, True, True, Workspace_Current_Index) Then
                        AuditTrailAddEvent("File check-in", "OK", CheckInFilename)

                        ' 2. Delete checkout-Flag
                        CheckOutFlagFile_Remove(CheckInFilenameRelativeAbs, False)

                        ' 3. delete File in temp dir after moving
                        Form_InformationPanelSmall.InfoMiniPanel("Upload", "OK", False, False, True, True, True)

                        FAC.FileAccessController_FileDelete(CheckInFilenameRelativeAbs, Workspace_Current_Index)
                        LogFileAddEntry_main("File check-in", 1, CheckInFilenameRelative, CStr(Workspace_Current_Index))
                    Else
                        AuditTrailAddEvent("File check-in", "FAILED", CheckInFilename)
                    End If
                End If

            Else
                ' Assume that the user has already closed the document

                ' Nicht mehr auschecken, wenn man die Datei schon geöffnet hatte und aufmacht
                ' nachdem die andere Arbeitsstation aus Versehen die Datei auscheckt (durch CheckOutFlagFile_DeleteAll)
                ' Wird das aus dem Checkin entfernt...

                Form_InformationPanelSmall.InfoMiniPanel("Check-In: " & CheckInFilename, "...", False, False, True, True, True)

                ' Removes *either* all checkout files or only those checked out by this user.
                CheckOutFlagFile_Remove(CheckInFilenameRelativeAbs, False)

                ' With no local copy, the flag is removed first. The owner is then compared with
                ' this machine's MAC/CPU id, and a message is shown only if another machine holds
                ' it.
                Dim OwnerName = StatusFileCheckedOut(CheckInFilenameRelative)

                If Not OwnerName Is Nothing Then
                    ' Owner is not this user

                    If OwnerName <> UserLocalData.ThisComputerMACCPU Then
                        ' Owner is other user
                        MsgBox("This File is locked by another user." _
                                                         & vbNewLine & vbNewLine _
                                                         & CheckInFilenameRelative, MsgBoxStyle.OkOnly, "CaltaTor File Check-in")
                        AuditTrailAddEvent("Check-in, wrong owner", "FAILED", CheckInFilenameRelative)
                    End If
                End If

            End If

            Form_InformationPanelSmall.InfoMiniPanel("Check-In: " & CheckInFilename, "...", False, False, True, True, True)

        Next

        ' Refresh checkout list still inside with all checked in files
        FillListOfCheckedOutDocuments(True)

        ' Permanent relative path of listview
        CheckInpathRelative = GetActiveRelativePath()

        ' And reload the view representation of the checked-in file in the lstfiles indicating that it is no longer checked-out
        GetFiles(CheckInpathRelative, False)
        DocumentDetailsShow(True, True, False)

        ' Several files with at least one locked one end here with a message and a False result.
        If OneFileIsLocked Then
            MsgBox("Files could not be checked in because they are in use. Close them first, then check-in again.",
                                             MsgBoxStyle.OkOnly, "CaltaTor - File Check-in")
        Else
            Return (True)
        End If

    End Function

End Module

' Backs up every stored version of each workspace file and checks whether a file's parts exist
' across three storage directories. Backup walks the consolidated metadata list, reads each
' metadata XML, sorts its version entries and checks each kept version out to a temporary file,
' which it then moves into a time-stamped folder. Consistency checks start at
' ConsistencyCheckFileLevel_Main, which either walks the versions listed in a metadata file or
' checks one file directly; both paths end in ConsistencyCheckFileLevel_helper. The helper blocks
' re-entry with a shared flag and answers from a multi-slot cache. Otherwise it calls
' ConsistencyCheckFileLevel_ExistAllSnippets, which keeps its own single-entry cache, and
' Workspace_Current_Index selects the workspace for all file access and cache keys.
Imports System.Math
Imports System.Xml
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Collections.Generic
Imports System.Threading
Imports System.ComponentModel
Imports System.Reflection
Imports KellermanSoftware.NetSshClientExample
Imports KellermanSoftware
Imports System.Windows.Forms
Imports DevComponents.WinForms.Drawing

Partial Module Code_Base

    ''' <summary>
    ''' Returns True only when the user picked a folder and the loop ran to the end without a Cancel
    ''' answer or an interrupt. It refuses to start while anything is checked out, while no
    ''' workspace is loaded, or without the permission checked below. An empty file list still
    ''' counts as success. Each version is written as "&lt;name&gt; Version &lt;n&gt;&lt;ext&gt;"
    ''' under a folder named after the workspace and the current time, keeping the metadata file's
    ''' relative directory.
    ''' </summary>
    Function Backup() As Boolean
        '--------------------------------------------------------------------------------
        ' Backup, fetch highest for each file
        '--------------------------------------------------------------------------------

        Dim FilesTotal As Long
        Dim MyInfo As VersionHistory
        Dim counter As Long
        Dim VersionHistoryList As List(Of VersionHistory)
        Dim Backup_Filename As String
        Dim AllMetaFilesListMain As String() = Nothing
        Dim keyValueRef As String = String.Empty
        Dim PathFiletoCheck As String
        Dim metafileSourceRelPathFile As String
        Dim metafileSource As String
        Dim readsuccess As Boolean
        Dim VersionMetadata As Integer
        Dim Backup_FilenameInXML As String
        Dim backup_versionString As String
        Dim backup_extension As String
        Dim Backup_FilenameMetadata As String
        Dim backup_currentDirectory As String
        Dim backup_Target As String
        Dim backup_TargetDirectory As String
        Dim backup_Date As DateTime
        Dim BackupDate As String = String.Empty
        Dim BackupOwner As String = Nothing
        Dim MaxVersionCountAllFiles As Long
        Dim XMLDoc As XmlDocument = New XmlDocument
        Dim Result As Boolean
        Dim checkOutFilepathTemp As String
        Dim ts As String
        Dim backup_folder As String

        Backup_Filename = String.Empty
        Backup_FilenameMetadata = String.Empty

        VersionHistoryList = New List(Of VersionHistory)

        ' The rule number is passed to ConsolidatedFileList later and decides which metadata files
        ' are gathered.
        Dim RuletoListFiles As Integer = CInt(GetRuleNumberForFileListConsolidation())

        'Is the actual workspace empty?

        Dim checkoutItemCount As Integer
        ' The check-out list shown on the main form serves as the measure of whether the workspace
        ' has open check-outs.
        checkoutItemCount = Form_CaltaTor.ListView_CheckOutDocuments.Items.Count
        If checkoutItemCount > 0 Then
            ' A message box with only an OK button returns OK, which is never None, so once the
            ' dialog closes the backup is always refused while items are checked out.
            If Windows.Forms.MessageBox.Show(
                        "Some documents are checked-out. Check-in all Documents first, then Backup. ",
                        "CaltaTor - Backup", MessageBoxButtons.OK, MessageBoxIcon.Information) _
                    <> System.Windows.Forms.DialogResult.None Then
                AuditTrailAddEvent("Backup", "FAILED", "Documents checked-out")
                Return False
            End If
        End If

        'Check if a Workspace is Active

        If Workspace_Current_Index <= 0 Then
            ' Index 0 or below means no workspace is loaded; WS_Name and WS_ID are indexed by this
            ' value further down.
            MsgBox("First load a workspace.")
            AuditTrailAddEvent("Backup, no workspace active", "Failed", "")
            Return False
        End If
        'Check User permission
        Const user_PermissionCheck = 400
        ' The permission code is passed as text; a False answer ends the backup without any audit
        ' entry.
        Dim PermissionStateOKUser = UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, CStr(user_PermissionCheck), True, False)
        If Not PermissionStateOKUser Then
            Return False
        End If

        AuditTrailAddEvent("Backup started", "", "")

        ' An empty answer from the folder box is treated as Cancel and leads to the Else branch
        ' that returns False.
        backup_folder = GetFolderBox(String.Empty)
        LogFileAddEntry_main("Backup started", 1, backup_folder, Workspace_Current_Index)

        If backup_folder <> String.Empty Then
            Result = True
            ' The tab control is disabled for the whole run and turned back on after the loop.
            ' This keeps the user from starting other operations while DoEvents lets UI messages
            ' through.
            Form_CaltaTor.SuperTabControl1.Enabled = False

            ' Date.Now is turned into text using the current culture. Colons, dots and slashes are
            ' stripped so the result can be used in a folder name; spaces and other characters
            ' stay.
            ts = Date.Now
            ts = Replace(ts, ":", String.Empty)
            ts = Replace(ts, ".", String.Empty)
            ts = Replace(ts, "/", String.Empty)
            ' A fresh folder per run, so earlier backups are never overwritten by a later one.
            backup_folder = Path.Combine(backup_folder, WS_Name(Workspace_Current_Index) & " " & ts)

            ' Each entry is a metadata file path relative to the storage root; it is later
            ' combined with the backup folder and with content file names.
            AllMetaFilesListMain = ConsolidatedFileList(RuletoListFiles, True, "", False, "*", True)

            FilesTotal = AllMetaFilesListMain.Count()

            PathFiletoCheck = String.Empty

            If AllMetaFilesListMain.Count > 0 Then

                ' Cleared before the loop so that a stale interrupt from an earlier operation does
                ' not abort this run.
                GlobalInterrupt = False

                For Each metafileSource In AllMetaFilesListMain
                    If metafileSource = String.Empty Then
                        Continue For
                    End If

                    ' The list is per metadata file; without clearing it, versions of the previous
                    ' file would be copied again under this file's name.
                    VersionHistoryList.Clear()
                    metafileSourceRelPathFile = metafileSource

                    ' XMLDoc is reused for every file and filled by Metadata_Read. On failure, the
                    ' Else branch below asks whether to cancel.
                    readsuccess = Metadata_Read(metafileSourceRelPathFile, False, keyValueRef, XMLDoc)
                    If readsuccess Then

                        If XMLDoc.DocumentElement IsNot Nothing Then


                            ' Every child node must carry FilenameOfDocument, Version,
                            ' Date_checkin and Owner. A missing attribute gives Nothing, and
                            ' reading .Value throws out of Backup, since nothing here catches it.
                            For j = 0 To XMLDoc.DocumentElement.ChildNodes.Count - 1
                                '. Read each node... meta file is an XML file... so it can contain a number of nodes inside other nodes
                                Backup_FilenameInXML = XMLDoc.DocumentElement.ChildNodes(j).Attributes("FilenameOfDocument").Value

                                VersionMetadata = CInt(XMLDoc.DocumentElement.ChildNodes(j).Attributes("Version").Value)

                                BackupDate = XMLDoc.DocumentElement.ChildNodes(j).Attributes("Date_checkin").Value
                                BackupOwner = XMLDoc.DocumentElement.ChildNodes(j).Attributes("Owner").Value

                                ' MyInfo is filled field by field and added once per node, giving
                                ' one list entry per stored version.
                                MyInfo.FileName = Backup_FilenameInXML
                                MyInfo.Version = VersionMetadata
                                MyInfo.CheckInDate = BackupDate
                                MyInfo.Editor = BackupOwner
                                VersionHistoryList.Add(MyInfo)

                            Next


                            ' Fetched for each file. A negative value means no limit, as the test
                            ' in the next loop shows.
                            MaxVersionCountAllFiles = VersionHistoryGetMaxCount()

                            ' The sort order set by CompareByVersionOrderFcn decides which
                            ' versions fall inside the count limit.
                            VersionHistoryList.Sort(AddressOf CompareByVersionOrderFcn)


                            ' counter is the 1-based position in the sorted list. For example,
                            ' with a limit of 2 and five versions, positions 1 and 2 are backed up
                            ' and positions 3 to 5 are skipped.
                            counter = 1

                            For Each MyInfo In VersionHistoryList
                                If MaxVersionCountAllFiles < 0 Or counter <= MaxVersionCountAllFiles Then

                                    backup_currentDirectory = Path.GetDirectoryName(metafileSourceRelPathFile)
                                    ' Content files sit in the same relative directory as their
                                    ' metadata file, so the stored file name is joined to that
                                    ' directory.
                                    Backup_FilenameInXML = Path.Combine(backup_currentDirectory, MyInfo.FileName)

                                    ' An empty return means the version could not be checked out;
                                    ' that version is skipped without a message and the loop moves
                                    ' on.
                                    checkOutFilepathTemp = CheckOutDocumentLowLevel(Backup_FilenameInXML, True, False, CaltaTor_FileType.File_ContentData, False)
                                    If checkOutFilepathTemp <> String.Empty Then

                                        ' The target name comes from the metadata file name, not
                                        ' from the stored content name. For example, metadata
                                        ' "docs\plan.txt" at version 3 becomes "docs\plan Version
                                        ' 3.txt" inside the backup folder.
                                        backup_extension = Path.GetFileName(metafileSource)
                                        Backup_FilenameMetadata = Path.GetFileNameWithoutExtension(backup_extension)

                                        backup_extension = Path.GetExtension(backup_extension)
                                        VersionMetadata = CInt(MyInfo.Version)
                                        backup_versionString = CStr(VersionMetadata)

                                        backup_Target = Path.Combine(backup_folder, backup_currentDirectory, Backup_FilenameMetadata & " Version " & backup_versionString & backup_extension)
                                        backup_TargetDirectory = Path.GetDirectoryName(backup_Target)
                                        ' The relative subfolder is created on demand through the
                                        ' workspace's file access layer, so nested directories are
                                        ' rebuilt in the backup.
                                        If FileAccessController_DirectoryExists(backup_TargetDirectory, Workspace_Current_Index) = False Then
                                            FileAccessController_DirectoryCreate(backup_TargetDirectory, Workspace_Current_Index)
                                        End If

                                        ' If the same target already exists, for example when two
                                        ' nodes carry the same version number, the temporary copy
                                        ' is not moved and the first copy stays.
                                        If FileAccessController_FileExists(backup_Target, True, Workspace_Current_Index) = False Then
                                            FileAccessController_FileMove(checkOutFilepathTemp, backup_Target, Workspace_Current_Index)
                                        End If

                                        ' The Date_checkin text read from the XML becomes a
                                        ' DateTime, using the current culture's conversion rules.
                                        backup_Date = MyInfo.CheckInDate

                                        FileAccessController_FileSetTimes(backup_Target, backup_Date, backup_Date, backup_Date, Workspace_Current_Index)
                                        ' The check-out flag for the temporary path is removed
                                        ' whether or not the move happened, so the version does
                                        ' not remain marked as checked out.
                                        CheckOutFlagFile_Remove(checkOutFilepathTemp, False)

                                    End If

                                End If
                                counter = counter + 1
                            Next
                        End If

                    Else

                        ' Cancel stops the whole backup with False. Retry does not re-read the
                        ' file; the loop just moves on to the next metadata file.
                        If MessageBox.Show(
                            "Error reading file. Cancel Backup?",
                            "CaltaTor - Backup", MessageBoxButtons.RetryCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = _
                            Windows.Forms.DialogResult.Cancel Then
                            Result = False
                            Exit For
                        End If

                    End If

                    ' FilesTotal counts down from the list size, so the panel shows how many files
                    ' remain.
                    InformationPanelUpdate("Backup " & CStr(AllMetaFilesListMain.Count) & " File(s) ", True, False, metafileSource, "Processing", CInt(FilesTotal), AllMetaFilesListMain.Count, AllMetaFilesListMain.Count, True, "", False, True, True)

                    FilesTotal = FilesTotal - 1
                    ' DoEvents lets pending UI events run, which is how GlobalInterrupt can become
                    ' True while this loop is running.
                    Application.DoEvents()
                    If GlobalInterrupt Then
                        AuditTrailAddEvent("Backup Aborted", "", "")
                        Result = False
                        Exit For
                    End If
                Next

            End If

        Else
            'Cancel clicked
            Result = False
        End If

        ' Clean-up runs on every path past the checks, including Cancel and abort: the panel is
        ' cleared, the interrupt flag is reset and the tabs are enabled again.
        InformationPanelUpdate(String.Empty, True, False, "", "", 0, 0, 0, True, "", False, False, True)
        GlobalInterrupt = False
        Form_CaltaTor.SuperTabControl1.Enabled = True
        ' Only a completed run is logged as finished; aborts were already logged in the loop, and
        ' a read-error cancel adds no audit entry.
        If Result Then
            AuditTrailAddEvent("Backup finished", "OK", "")
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Strips the first storage root that matches, trying CaltaTorDirectory1, then 2, then 3, and
    ''' sets Dir_index to that root's number. Replace removes every occurrence, not just a leading
    ''' one. Root 1 is compared case-insensitively (vbTextCompare), while roots 2 and 3 use the
    ''' default case-sensitive compare. An empty path returns empty with Dir_index -1. A path under
    ''' no root returns empty, with Dir_index left at 3.
    ''' </summary>
    Function GetRelativePath(PathFile As String, ByRef Dir_index As Integer) As String


        'return  directory of a file without root directory
        'also give its index

        Dir_index = -1
        If PathFile = String.Empty Then
            Return String.Empty
        End If
        ' A match is detected only by a change in length. For example, root "D:\Store" and path
        ' "D:\Store\docs\a.txt" give "\docs\a.txt" with index 1.
        GetRelativePath = Replace(PathFile, CaltaTorDirectory1, String.Empty, 1, -1, vbTextCompare)
        Dir_index = 1

        'size did not change? then try root 2
        If GetRelativePath.Length = PathFile.Length Then

            ' Reached only when root 1 removed nothing; Dir_index is overwritten so it names the
            ' root that is being tried.
            GetRelativePath = Replace(PathFile, CaltaTorDirectory2, String.Empty, 1, -1)
            Dir_index = 2

            'still same? then ry root 3
            If GetRelativePath.Length = PathFile.Length Then
                ' If this also leaves the length unchanged, the function returns empty, but
                ' Dir_index keeps the value 3 set here.
                GetRelativePath = Replace(PathFile, CaltaTorDirectory3, String.Empty, 1, -1)
                Dir_index = 3

                'still same? return empty result ... (can not recognize anothjer root)
                If GetRelativePath.Length = PathFile.Length Then
                    'not found
                    Return String.Empty
                End If

            End If
        End If
        ' Drops the single leading separator left by the root removal, turning "\docs\a.txt" into
        ' "docs\a.txt".
        If GetRelativePath.Length > 0 Then
            If GetRelativePath.Chars(0) = IO.Path.DirectorySeparatorChar Then
                GetRelativePath = GetRelativePath.Remove(0, 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps two flags to one of four log states. A success is OK or OK_AFTER_REPAIR, depending on
    ''' whether a repair took place. A failure is Failed_CANBE_REPAIRED when the file could still be
    ''' rebuilt from its parts, otherwise Failed.
    ''' </summary>
    Sub ConsistencyCheck_PrintResults(result As Boolean, res_Repair_flag As Boolean, res_Check_10_File_reconstruct As Boolean, PathFiletoCheck As String)
        'Log each file result
        If result = True Then

            If res_Repair_flag = True Then
                ConsistencyCheckAddEvent(PathFiletoCheck, ConsistenceStatus.Status_OK_AFTER_REPAIR)
            Else
                ConsistencyCheckAddEvent(PathFiletoCheck, ConsistenceStatus.Status_OK)
            End If

        Else
            If res_Check_10_File_reconstruct = True Then
                ConsistencyCheckAddEvent(PathFiletoCheck, ConsistenceStatus.Status_Failed_CANBE_REPAIRED)

            Else
                ConsistencyCheckAddEvent(PathFiletoCheck, ConsistenceStatus.Status_Failed)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Dispatches on the check depth. The two "MetaFile and content" actions go through the
    ''' metadata walk, and every other action, including Metafileonly, goes straight to the
    ''' single-file check. PrintDetails is used only on the metadata path.
    ''' </summary>
    Function ConsistencyCheckFileLevel_Main(relPathFile As String, auto_repair As Boolean, FileType As CaltaTor_FileType,
                                       DeepLevelCheck As ConsistencyCheckAction,
                                       PrintDetails As Boolean, ByRef FileIsHidden As Boolean,
                                       ByRef res_Repair_flag As Boolean,
                                       ByRef Check_10_File_reconstruct As Boolean,
                                       ByRef Check_20_AllSnippets_exist As Boolean,
                                       ByRef Check_30_Checksum_exist As Boolean,
                                       ByRef SnippetPaths As List(Of String),
                                       ByRef objXMLDoc_OLD As XmlDocument, TryCache As Boolean) As Boolean

        'If metadata check

        If FileType = CaltaTor_FileType.File_MetaData And DeepLevelCheck = ConsistencyCheckAction.GivenFileonly Then
            ' A metadata file asked to check only itself is recast as Metafileonly. That value
            ' falls to Case Else below, so the metadata file is checked directly as a file with
            ' FileType File_MetaData.
            DeepLevelCheck = ConsistencyCheckAction.Metafileonly
        End If


        Select Case DeepLevelCheck
            Case ConsistencyCheckAction.MetaFileAndAllContentFiles, ConsistencyCheckAction.MetaFileAndCurrentContentFile
                Return ConsistencyCheckFileLevel_Metafile(relPathFile, auto_repair, FileType, DeepLevelCheck,
                                       PrintDetails, FileIsHidden,
                                       res_Repair_flag,
                                       Check_10_File_reconstruct,
                                       Check_20_AllSnippets_exist,
                                       Check_30_Checksum_exist,
                                       SnippetPaths,
                                       objXMLDoc_OLD, TryCache)
            ' Content-only checks and Metafileonly end here; the XmlDocument argument is passed
            ' along untouched.
            Case Else
                Return ConsistencyCheckFileLevel_Contentfiles(relPathFile, auto_repair, FileType,
                                       FileIsHidden,
                                       res_Repair_flag,
                                       Check_10_File_reconstruct,
                                       Check_20_AllSnippets_exist,
                                       Check_30_Checksum_exist,
                                       SnippetPaths,
                                       objXMLDoc_OLD, TryCache)
        End Select

    End Function


    ''' <summary>
    ''' Reads the metadata file into objXMLDoc_OLD, which the caller receives by reference. Each
    ''' listed version's content file is then checked, and the results are ANDed into the return
    ''' value. If the metadata cannot be read, the metadata file itself is checked instead. The
    ''' ByRef flags hold the outcome of the last check made, not a summary of all of them.
    ''' </summary>
    Function ConsistencyCheckFileLevel_Metafile(relPathFile As String, auto_repair As Boolean, FileType As CaltaTor_FileType, DeepLevel_check As ConsistencyCheckAction, PrintDetails As Boolean, ByRef FileIsHidden As Boolean,
                                                ByRef res_Repair_flag As Boolean,
                                                ByRef Check_10_File_reconstruct As Boolean,
                                                ByRef Check_20_AllSnippets_exist As Boolean,
                                                ByRef Check_30_Checksum_exist As Boolean,
                                                ByRef SnippetPaths As List(Of String),
                                                ByRef objXMLDoc_OLD As XmlDocument,
                                                TryCache As Boolean) As Boolean

        'for each (content) version
        '1) check the content file is intact

        Dim last_user As String

        Dim res_check_content_version As Boolean
        Dim PathFiletoCheck As String
        Dim keyValueRef As String : keyValueRef = String.Empty
        Dim Backup_OwnerINXML As String : Backup_OwnerINXML = String.Empty
        Dim Backup_FilenameInXML As String
        Dim Backup_dateCheckIn As String : Backup_dateCheckIn = String.Empty
        Dim VersionMetadata As Integer
        Dim PathFiletoCheckMetafile As String
        Dim dummyRelPathBasedir As String
        Dim readsuccess As Boolean

        last_user = String.Empty

        ' Content files are stored next to their metadata file, so the metadata directory serves
        ' as the base for every version's path.
        PathFiletoCheckMetafile = relPathFile
        dummyRelPathBasedir = Path.GetDirectoryName(PathFiletoCheckMetafile)

        readsuccess = Metadata_Read(PathFiletoCheckMetafile, False, keyValueRef, objXMLDoc_OLD)

        If readsuccess Then

            ' With Metafileonly, a successful read is the whole check and no content file is
            ' examined.
            If DeepLevel_check <> ConsistencyCheckAction.Metafileonly Then

                ' A document with no root element has no versions to check, so the successful read
                ' is returned as the result.
                If objXMLDoc_OLD.DocumentElement Is Nothing Then
                    Return readsuccess
                End If

                ' The nodes are walked from last to first, so the check limited to the current
                ' content file examines only the last node in the XML.
                For j = objXMLDoc_OLD.DocumentElement.ChildNodes.Count - 1 To 0 Step -1

                    ' A missing attribute makes .Value fail on Nothing. The Catch turns that into
                    ' a failed check for this version instead of aborting the walk.
                    Try
                        '. Read each node... meta file is an XML file... so it can contain a number of nodes inside other nodes
                        Backup_FilenameInXML = objXMLDoc_OLD.DocumentElement.ChildNodes(j).Attributes("FilenameOfDocument").Value

                        VersionMetadata = CInt(objXMLDoc_OLD.DocumentElement.ChildNodes(j).Attributes("Version").Value)

                        Backup_dateCheckIn = objXMLDoc_OLD.DocumentElement.ChildNodes(j).Attributes("Date_checkin").Value
                        Backup_OwnerINXML = objXMLDoc_OLD.DocumentElement.ChildNodes(j).Attributes("Owner").Value
                        last_user = objXMLDoc_OLD.DocumentElement.ChildNodes(j).Attributes("last_user").Value

                        PathFiletoCheck = Path.Combine(dummyRelPathBasedir, Backup_FilenameInXML)

                        res_check_content_version = ConsistencyCheckFileLevel_helper(PathFiletoCheck, auto_repair, CaltaTor_FileType.File_ContentData, FileIsHidden,
                                                            res_Repair_flag,
                                                            Check_10_File_reconstruct,
                                                            Check_20_AllSnippets_exist,
                                                            Check_30_Checksum_exist,
                                                            SnippetPaths, TryCache)

                    Catch ex As Exception
                        ' The version number in the failure message is whatever VersionMetadata
                        ' last held, which may come from an earlier node if the Version attribute
                        ' was the one missing.
                        PathFiletoCheck = String.Empty
                        res_check_content_version = False
                    End Try

                    If res_check_content_version = False Then
                        Form_InformationPanelSmall.InfoMiniPanel("File Integrity for Version " & VersionMetadata & " failed", PathFiletoCheckMetafile, False, False, True, True, True)
                        LogFileAddEntry_main("File Integrity for Version " & VersionMetadata & " failed", 1, PathFiletoCheckMetafile, Workspace_Current_Index)
                    End If

                    ' One failed version makes the whole metadata check fail, but the loop still
                    ' goes on to check and report the remaining versions.
                    readsuccess = readsuccess And res_check_content_version

                    If PrintDetails Then
                        ConsistencyCheck_PrintResults(res_check_content_version, res_Repair_flag, Check_10_File_reconstruct, relPathFile & " Version " & VersionMetadata)
                    End If

                    ' Leaves after the first node handled, which is the last one in the XML.
                    If DeepLevel_check = ConsistencyCheckAction.MetaFileAndCurrentContentFile Then
                        ' latest version
                        Exit For
                    End If

                Next

            End If

        Else
            'Metadata file

            readsuccess = ConsistencyCheckFileLevel_helper(relPathFile, auto_repair, CaltaTor_FileType.File_MetaData, FileIsHidden,
                                                            res_Repair_flag,
                                                            Check_10_File_reconstruct,
                                                            Check_20_AllSnippets_exist,
                                                            Check_30_Checksum_exist,
                                                            SnippetPaths, TryCache)
            ' The second call's return value is discarded, so readsuccess keeps the first outcome;
            ' only the ByRef flags and SnippetPaths reflect the repeated check.
            If readsuccess = False And (auto_repair = False) Then
                ConsistencyCheckFileLevel_helper(relPathFile, auto_repair, CaltaTor_FileType.File_MetaData, FileIsHidden,
                                                            res_Repair_flag,
                                                            Check_10_File_reconstruct,
                                                            Check_20_AllSnippets_exist,
                                                            Check_30_Checksum_exist,
                                                            SnippetPaths, TryCache)
            End If
            If PrintDetails Then
                ConsistencyCheck_PrintResults(readsuccess, res_Repair_flag, Check_10_File_reconstruct, relPathFile)
            End If

        End If


        Return readsuccess

    End Function
    ''' <summary>
    ''' Passes a single content or metadata file straight to the helper and returns its result;
    ''' objXMLDoc_OLD is neither read nor changed here.
    ''' </summary>
    Function ConsistencyCheckFileLevel_Contentfiles(relPathFile As String, auto_repair As Boolean, FileType As CaltaTor_FileType, ByRef FileIsHidden As Boolean,
                                                ByRef res_Repair_flag As Boolean,
                                                ByRef Check_10_File_reconstruct As Boolean,
                                                ByRef Check_20_AllSnippets_exist As Boolean,
                                                ByRef Check_30_Checksum_exist As Boolean,
                                                ByRef SnippetPaths As List(Of String),
                                                ByRef objXMLDoc_OLD As XmlDocument,
                                                TryCache As Boolean) As Boolean

        Dim Backup_OwnerINXML As String : Backup_OwnerINXML = String.Empty
        Dim Backup_dateCheckIn As String : Backup_dateCheckIn = String.Empty
        Dim last_user As String

        Dim result As Boolean
        result = ConsistencyCheckFileLevel_helper(relPathFile, auto_repair, FileType, FileIsHidden,
                                        res_Repair_flag,
                                        Check_10_File_reconstruct,
                                        Check_20_AllSnippets_exist,
                                        Check_30_Checksum_exist,
                                        SnippetPaths, TryCache)
        Return result

    End Function

    ''' <summary>
    ''' Runs the file-level checks for one relative path: all parts exist (Check_10), part
    ''' availability through ConsistencyCheckSnippets, which may also repair and set res_Repair_flag
    ''' (Check_20), and a checksum flag that is fixed at True (Check_30). Returns the AND of the
    ''' three, and stores only successful results in the multi-slot cache.
    ''' </summary>
    Function ConsistencyCheckFileLevel_helper(relPathFile As String, auto_repair As Boolean, FileType As CaltaTor_FileType, ByRef FileIsHidden As Boolean,
                                              ByRef res_Repair_flag As Boolean,
                                              ByRef Check_10_File_reconstruct As Boolean,
                                              ByRef Check_20_AllSnippets_exist As Boolean,
                                              ByRef Check_30_Checksum_exist As Boolean,
                                              ByRef SnippetPaths As List(Of String),
                                              TryCache As Boolean) As Boolean


        Dim result As Boolean = True

        'modify relpathfile for checksum file doubles
        Dim PathFiletoCheck As String : PathFiletoCheck = String.Empty
        Dim secondsAgo As Long
        Dim SecondsAgoLargest As Long
        Dim secondsAgoMinimum As Integer
        Dim i As Integer
        Dim MaxCacheCheckIndex As Integer
        Dim resultCheckFileExistinAllSnippets As Boolean
        Dim resultCheckSftpReconnect As Boolean
        Dim lastresult As Boolean
        Dim Masterdirectory As String
        Dim FileSize As Long

        'Only 1 thread allowed
        If AllowConsistencyCheckFileLevel_helper = False Then
            ' A nested or concurrent call gets False at once, without checking and with its ByRef
            ' outputs unchanged. Callers cannot tell this apart from a real failure.
            Return False
        End If
        ' The flag is taken before the Try, and the Finally below gives it back on every exit,
        ' including the cache-hit return and exceptions.
        AllowConsistencyCheckFileLevel_helper = False

        Try
        If TryCache Then
            'Positive performance caching, return the last result if it was checked less than 5 seconds ago
            Dim CheckCacheFileIndex As Integer

            'find if item is in cache
            CheckCacheFileIndex = -1
            ' Cache slots are 1-based up to count. A hit needs the same relative path and the same
            ' workspace ID, so equal paths in different workspaces do not share results.
            For i = 1 To CacheConsistencyCheck.count
                If CacheConsistencyCheck.File(i) = relPathFile And CacheConsistencyCheck.WorkspaceID(i) = WS_ID(Workspace_Current_Index) Then
                    CheckCacheFileIndex = i
                    Exit For
                End If
            Next

            ' secondsAgo is the difference between two TimeToUnix values. For example, a result
            ' stored at T is reused at T+4 and checked again at T+5.
            If CheckCacheFileIndex > 0 Then
                'item exists
                secondsAgo = OffloadToServer.TimeToUnix(Datetime.Now) - CacheConsistencyCheck.lastCheck_UTC(CheckCacheFileIndex)
                If (secondsAgo < 5) Then
                    'return immediately, the package was checked in the last seconds
                    FileIsHidden = CacheConsistencyCheck.FileIsHidden(CheckCacheFileIndex)
                    res_Repair_flag = CacheConsistencyCheck.res_Repair_flag(CheckCacheFileIndex)
                    Check_10_File_reconstruct = CacheConsistencyCheck.Check_10_File_reconstruct(CheckCacheFileIndex)
                    Check_20_AllSnippets_exist = CacheConsistencyCheck.Check_20_AllSnippets_exist(CheckCacheFileIndex)
                    Check_30_Checksum_exist = CacheConsistencyCheck.Check_30_Checksum_exist(CheckCacheFileIndex)
                    SnippetPaths = CacheConsistencyCheck.SnippetPaths(CheckCacheFileIndex)
                    AllowConsistencyCheckFileLevel_helper = True
                    ' Every ByRef output is restored from the slot, so the caller sees the same
                    ' flags as from a fresh check.
                    Return CBool(CacheConsistencyCheck.lastResult(CheckCacheFileIndex))
                End If
            End If
        End If

        ' Outputs are reset first so that a failed check never leaves True values passed in by the
        ' caller.
        result = False
        Check_10_File_reconstruct = False
        Check_20_AllSnippets_exist = False
        Check_30_Checksum_exist = False

        PathFiletoCheck = relPathFile

        Form_InformationPanelSmall.InfoMiniPanel("File Integrity", "...", False, False, True, True, True)

        ' Masterdirectory and FileSize are local here; they are filled by the call but not used
        ' further in this function.
        resultCheckFileExistinAllSnippets = ConsistencyCheckFileLevel_ExistAllSnippets(
            PathFiletoCheck, FileType, SnippetPaths, FileIsHidden, Masterdirectory, FileSize, TryCache)


        If resultCheckFileExistinAllSnippets = False Then
            ' Only on SFTP workspaces does a missing part lead to a reconnect and one more try;
            ' other file systems keep the first answer.
            If Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP Then
                Form_InformationPanelSmall.InfoMiniPanel("SFTP re-connect", "...", False, False, True, True, True)
                resultCheckSftpReconnect = SFTP_File.SFTP_reconnect()
                If resultCheckSftpReconnect Then
                    Form_InformationPanelSmall.InfoMiniPanel("SFTP re-connect", "FAILED", False, False, True, True, True)
                Else
                    Form_InformationPanelSmall.InfoMiniPanel("SFTP re-connect", "OK", False, False, True, True, True)
                End If
                ' TryCache is False here because the failed first answer was just stored in the
                ' part-existence cache and would otherwise come back unchanged for ten seconds.
                resultCheckFileExistinAllSnippets = ConsistencyCheckFileLevel_ExistAllSnippets(
                                   PathFiletoCheck, FileType, SnippetPaths, FileIsHidden, Masterdirectory, FileSize, False)
            End If
        End If

        ' Check_10 is True only when all three parts were found, as decided in
        ' ConsistencyCheckFileLevel_ExistAllSnippets.
        Check_10_File_reconstruct = resultCheckFileExistinAllSnippets

        If (Check_10_File_reconstruct = False) Then
            Form_InformationPanelSmall.InfoMiniPanel("File Integrity", "FAILED", False, False, True, True, True)
        Else
            Form_InformationPanelSmall.InfoMiniPanel("File Integrity", "OK", False, False, True, True, True)
        End If

        Form_InformationPanelSmall.InfoMiniPanel("File Availability", "...", False, False, True, True, True)

        ' This call may repair parts when auto_repair is set, and it reports through
        ' res_Repair_flag whether it did so.
        Check_20_AllSnippets_exist = ConsistencyCheckSnippets(PathFiletoCheck, auto_repair, FileType,
                                                              res_Repair_flag)

        If Check_20_AllSnippets_exist = False Then
            Form_InformationPanelSmall.InfoMiniPanel("File Availability", "FAILED", False, False, True, True, True)
        Else
            Form_InformationPanelSmall.InfoMiniPanel("File Availability", "OK", False, False, True, True, True)
        End If

        Check_30_Checksum_exist = True ' disabled, not relevant anymore

        ' With Check_30 fixed at True, the result depends only on part existence and part
        ' availability.
        lastresult = Check_10_File_reconstruct And Check_20_AllSnippets_exist And Check_30_Checksum_exist

        ' The slot search below picks, in order of preference, the slot already holding this path,
        ' the first empty slot, or the slot with the oldest timestamp.
        MaxCacheCheckIndex = -1
        SecondsAgoLargest = -1
        ' Starts at count, so if the scan finds nothing better, the last slot is used.
        secondsAgoMinimum = CacheConsistencyCheck.count

        ' For example, with count 3 and filled slots aged 4, 12 and 7 seconds, none matching the
        ' path, slot 2 is replaced.
        For i = 1 To CacheConsistencyCheck.count
            ' This match ignores the workspace ID, so the same path from another workspace reuses
            ' and overwrites that slot.
            If CacheConsistencyCheck.File(i) = relPathFile Then
                'Found the file (replace)!
                'Update the file
                secondsAgoMinimum = i
                Exit For
            ElseIf IsNumeric(CacheConsistencyCheck.lastCheck_UTC(i)) = False Then
                'File is not in the list yet!
                'Add new (lastCheck_UTC is empty)
                secondsAgoMinimum = i
                Exit For
            Else
                'Look for oldest in list
                secondsAgo = OffloadToServer.TimeToUnix(Datetime.Now) - CacheConsistencyCheck.lastCheck_UTC(i)
                ' SecondsAgoLargest starts at -1, so the first filled slot with an age of zero or
                ' more is always taken as the current oldest.
                If secondsAgo > SecondsAgoLargest Then
                    'found oldest... continue
                    secondsAgoMinimum = i
                    SecondsAgoLargest = secondsAgo
                End If
            End If
        Next

        ' This stays 0 only when the cache has no slots, in which case nothing is stored. Only a
        ' positive result is kept, so a file checked while missing is looked at again once written.
        If secondsAgoMinimum > 0 And lastresult Then

            CacheConsistencyCheck.lastCheck_UTC(secondsAgoMinimum) = OffloadToServer.TimeToUnix(Datetime.Now)
            CacheConsistencyCheck.lastResult(secondsAgoMinimum) = CStr(lastresult)

            CacheConsistencyCheck.File(secondsAgoMinimum) = relPathFile
            CacheConsistencyCheck.FileIsHidden(secondsAgoMinimum) = FileIsHidden
            CacheConsistencyCheck.res_Repair_flag(secondsAgoMinimum) = res_Repair_flag

            CacheConsistencyCheck.Check_10_File_reconstruct(secondsAgoMinimum) = Check_10_File_reconstruct

            CacheConsistencyCheck.Check_20_AllSnippets_exist(secondsAgoMinimum) = Check_20_AllSnippets_exist
            CacheConsistencyCheck.Check_30_Checksum_exist(secondsAgoMinimum) = Check_30_Checksum_exist
            ' The cache keeps the same list object that the caller holds, not a copy, so a later
            ' Clear on that list also empties the cached entry.
            CacheConsistencyCheck.SnippetPaths(secondsAgoMinimum) = SnippetPaths
            CacheConsistencyCheck.WorkspaceID(secondsAgoMinimum) = WS_ID(Workspace_Current_Index)

        End If

        AllowConsistencyCheckFileLevel_helper = True
        Finally
            ' Runs on every exit, including exceptions from the checks, so the re-entry guard
            ' cannot stay closed.
            AllowConsistencyCheckFileLevel_helper = True
        End Try

        ' On the cache-hit path, the function has already returned inside the Try with the stored
        ' result; this line returns the freshly computed one.
        Return lastresult

    End Function

    ''' <summary>
    ''' Looks for the file with each of the three extensions for FileType, in each of the three
    ''' storage roots. Success needs all three extensions, each found in at least one root.
    ''' SnippetPaths gets one full path per extension, taken from the first root where that
    ''' extension shows up. Each call replaces the single cache entry, whether it succeeded or
    ''' failed. SnippetPaths must be a list, since it is cleared before use.
    ''' </summary>
    Function ConsistencyCheckFileLevel_ExistAllSnippets(relPathFile As String, FileType As CaltaTor_FileType,
                                ByRef SnippetPaths As List(Of String),
                                ByRef FileIsHidden As Boolean,
                                ByRef Masterdirectory As String,
                                ByRef FileSize As Long,
                                TryCache As Boolean) As Boolean

        Dim lastresult As Boolean
        Dim ageInSeconds As Long
        Dim foundResult As Boolean
        Dim currentPathFile As String
        ' Both arrays have slots 0 to 3. Slot 0 stays unused and the loops run from 1 to 3,
        ' matching CaltaTorDirectory1-3 and Extension(FileType, n).
        Dim relPathSnippets() As String = New String(3) {}
        Dim CaltaTorExtension() As String = New String(3) {}
        Dim AddPath As String
        Dim relPathSnippetsCache As List(Of String)
        Dim addPathIndex As Integer

        'positive performance caching, return the last result if it was checked less than 10 seconds ago
        lastresult = False

        ' A single cache entry is kept, which only helps when the same path is asked about again
        ' within ten seconds. Both True and False answers are reused.
        If TryCache = True Then
            'find if item is in cache
            If relPathFile = CacheConsistencySnippets.File And CacheConsistencySnippets.WorkspaceID = WS_ID(Workspace_Current_Index) Then
                ' The workspace ID is part of the key, so switching workspaces never returns
                ' another workspace's paths.
                ageInSeconds = OffloadToServer.TimeToUnix(Datetime.Now) - CacheConsistencySnippets.lastCheck_UTC
                If (ageInSeconds < 10) Then
                    'return immediately, the package was checked in the last seconds
                    FileIsHidden = CacheConsistencySnippets.FileIsHidden
                    SnippetPaths = CacheConsistencySnippets.SnippetPaths
                    Masterdirectory = CacheConsistencySnippets.Masterdirectory
                    Return CBool(CacheConsistencySnippets.lastResult)
                End If
            End If
        End If

        foundResult = False
        ' Checks which versions are available in which of the 3 storage places
        ' We check if we have at least one
        FileIsHidden = True
        ' Index n of each array refers to root n and extension n; slot 0 is not used.
        relPathSnippets(1) = CaltaTorDirectory1
        relPathSnippets(2) = CaltaTorDirectory2
        relPathSnippets(3) = CaltaTorDirectory3

        CaltaTorExtension(1) = Extension(FileType, 1)
        CaltaTorExtension(2) = Extension(FileType, 2)
        CaltaTorExtension(3) = Extension(FileType, 3)

        addPathIndex = 0
        ' The caller's list is emptied and refilled in place, not replaced, so the caller's
        ' reference stays valid.
        SnippetPaths.Clear()
        relPathSnippetsCache = New List(Of String)
        relPathSnippetsCache.Clear()
        currentPathFile = relPathFile

        ' The outer loop goes over extensions and the inner loop over roots, so all roots are
        ' tried for one extension before the next extension is taken.
        For d = 1 To relPathSnippets.Count - 1
            For r = 1 To relPathSnippets.Count - 1
                ' For example, root "R2", file "docs\a" and extension "E1" give "R2\docs\aE1". The
                ' extension is appended with no separator.
                AddPath = Path.Combine(relPathSnippets(r), currentPathFile + CaltaTorExtension(d))

                If FileAccessController_FileExists(AddPath, False, Workspace_Current_Index) Then
                    'Detect masterdirectory based on the fact that the Snippet was found... add the masterdirectory where the first snippet is found
                    addPathIndex = relPathSnippetsCache.IndexOf(currentPathFile + CaltaTorExtension(d))
                    ' The name without the root is what gets deduplicated. If extension 2 exists
                    ' in roots 1 and 3, only the root 1 path is added, but the root 3 copy still
                    ' takes part in the hidden test.
                    If addPathIndex < 0 Then
                        SnippetPaths.Add(AddPath)
                        relPathSnippetsCache.Add(currentPathFile + CaltaTorExtension(d))
                        ' This is overwritten each time a new extension is found, so it ends up as
                        ' the root holding the last newly found extension.
                        Masterdirectory = relPathSnippets(r)
                    End If
                    ' FileIsHidden stays True if nothing is found, or if every copy found is
                    ' hidden; a single visible copy in any root makes it False.
                    If FileAccessController_FileGetAttributes_Hidden(AddPath) = False Then
                        FileIsHidden = False
                    End If
                End If

                ' A third distinct entry means all three extensions were found, so both loops stop
                ' early; with fewer than three, lastresult stays False.
                If (SnippetPaths.Count = 3) Then
                    lastresult = True
                    Exit For
                End If

            Next
            If (SnippetPaths.Count = 3) Then
                lastresult = True
                Exit For
            End If
        Next

        ' The entry is written on every call that gets past the cache test, failures included.
        CacheConsistencySnippets.File = relPathFile
        CacheConsistencySnippets.lastCheck_UTC = OffloadToServer.TimeToUnix(Datetime.Now)
        CacheConsistencySnippets.FileIsHidden = FileIsHidden
        CacheConsistencySnippets.SnippetPaths = SnippetPaths
        CacheConsistencySnippets.Masterdirectory = Masterdirectory
        CacheConsistencySnippets.lastResult = CStr(lastresult)
        CacheConsistencySnippets.WorkspaceID = WS_ID(Workspace_Current_Index)

        Return lastresult

    End Function

    ''' <summary>
    ''' Makes sure a checksum file exists next to a stored file at "&lt;root&gt;\&lt;relative
    ''' name&gt;&lt;extension&gt;&lt;checksum extension&gt;". When auto_repair is set, a missing
    ''' checksum is created. The return value is an untyped Boolean: True when the checksum exists,
    ''' was created, or is not needed.
    ''' </summary>
    Private Function ConsistencyCheckChecksum(CaltaTorPathFile As String, relative_fn As String, CaltaTorExtension As String, auto_repair As Boolean)
        'Fehlende Prüfsummen erstellen
        Dim fn As String
        Dim omitcheck As Boolean

        ' A file that is itself a checksum (the extension is compared case-insensitively) needs no
        ' checksum of its own and passes.
        If Path.GetExtension(relative_fn).ToLower = FileExtension_Checksum.ToLower Then
            omitcheck = True
            Return omitcheck
        End If

        ' The checksum name adds the checksum extension to the stored file name. For example,
        ' "docs\a.txt" with storage extension E becomes "docs\a.txtE" followed by the checksum
        ' extension, inside the given root.
        fn = Path.Combine(CaltaTorPathFile, relative_fn + CaltaTorExtension + FileExtension_Checksum)
        If FileAccessController_FileExists(fn, False, Workspace_Current_Index) = False Then
            If auto_repair = True Then
                ' The checksum is computed from the stored file and written to the directory where
                ' the checksum file is expected; a failed write makes the check fail.
                If Not Code_FileOperations.ChecksumWrite(Path.Combine(CaltaTorPathFile, relative_fn + CaltaTorExtension), Path.GetDirectoryName(fn), Workspace_Current_Index, False, -1) Then
                    Return False
                End If
            Else
                ' Without auto_repair, a missing checksum is reported as a failure and nothing is
                ' created.
                Return False
            End If

        End If

        ' Reached when the checksum already existed or was just written.
        Return True


    End Function


End Module

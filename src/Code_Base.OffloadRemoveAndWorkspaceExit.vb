Imports System.IO
Imports System.Xml
Imports MySql.Data.MySqlClient
Imports System.Management
Imports System.Security.Cryptography
Imports DevComponents.DotNetBar
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Runtime.InteropServices.RuntimeEnvironment
Imports System.Web

Partial Module Code_Base

    ''' <summary>
    ''' Offloads CaltaTor files to the Web
    ''' </summary>
    ''' <param name="ExpirationDate">Days until expiration</param>
    ''' <param name="UploadMemo">Expl. of Offloading </param>
    ''' <returns>true = OK / false = Error</returns>
    Public Function OffloadFilestoWWW_Action(ByVal ExpirationDate As Integer, ByVal UploadMemo As String) As Boolean

        Dim CheckOutResult As Integer
        Dim LocationNewFileInTemp As String
        Dim OffloadFiles As New ArrayList
        Dim OffLoadServerReply As String
        Dim CheckoutFiles As New ArrayList

        '
        ' Set up
        '
        Dim strDirectoryName As String = "" ' always relative subdirectory
        Dim strFilename As String = ""
        Dim strFile As String
        Dim directory As String

        '
        ' Input cleanup 
        '
        UploadMemo = Microsoft.VisualBasic.Left(Trim(UploadMemo), 100)

        '
        ' Get active directory
        '
        strDirectoryName = GetActiveRelativePath()

        '
        ' Make sure we do not offload too many at a time
        '
        With Form_CaltaTor.LstFiles.SelectedItems
            '
            ' Offload Limitation
            '
            If .Count > 15 Then
                ' The 15-file limit applies to every version and is checked before the 3-file
                ' limit of the free version. The cursor is reset before each message because the
                ' function returns right after it.
                Form_CaltaTor.Cursor = Cursors.Arrow
                MsgBox("Select up to " & 15 & " files for offloading.", MsgBoxStyle.Information, "CaltaTor - Offloading")
                LogFileAddEntry_main("Offloading attemp > " & 15 & " Files", CaltaTorLogType.Information, "", CStr(Workspace_Current_Index))
                Return False
            End If

            '
            ' Offload Limitation for Free Version
            '
            If LicenseIdentification.WhoAmI = CaltaTor_Version.Free_for_personal_use Then
                If .Count > 3 Then
                    Form_CaltaTor.Cursor = Cursors.Arrow
                    If MessageBox.Show("With the free version you can upload up to 3 files at a time. Consider upgrading. " & vbCrLf & vbCrLf & "Upgrade now?", "New CaltaTor® Upgrade now' ", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        OpenWithSystem("http://www.caltator.example")
                    End If
                    Return False
                End If
            End If

            '
            ' Build list of files to check-out
            '
            OffloadFiles.Clear()
            CheckoutFiles.Clear()

            ' All Files
            For Each SelectedFile In Form_CaltaTor.LstFiles.SelectedItems

                '
                ' File information has been read from the ListView.
                '
                strFilename = SelectedFile.SubItems(0).text
                strFile = Path.Combine(strDirectoryName, strFilename)

                ' Rows with an empty name are skipped rather than rejected.
                If strFilename <> "" Then
                    ' One checked-out file stops the whole offload before the upload starts.
                    If StatusFileCheckedOut(strFile) <> String.Empty Then
                        For Each CheckoutFile In CheckoutFiles
                            CheckOut_Cancel(False, False, Path.GetFileName(CheckoutFile), Path.GetDirectoryName(CheckoutFile))
                        Next CheckoutFile
                        Form_CaltaTor.Cursor = Cursors.Arrow
                        MessageBox.Show("The Document is checked-out. Please check in first, then drop to desktop again.", "CaltaTor - Drop File to Desktop", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If

                    '
                    ' Perform check-out/FTP/Remove
                    '
                    CheckOutDocument(strFile, False, String.Empty, False, CheckOutResult)

                    ' Add to Lists
                    LocationNewFileInTemp = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, strFile)
                    ' OffloadFiles holds the temp copies to upload and CheckoutFiles holds the
                    ' matching relative paths, filled in the same order.
                    OffloadFiles.Add(LocationNewFileInTemp)
                    CheckoutFiles.Add(strFile)

                    LogFileAddEntry_main("File checked out for offloading", CaltaTorLogType.Information, strFile, CStr(Workspace_Current_Index))
                End If

            Next

            '
            ' Upload files to the server
            '
            OffLoadServerReply = OffloadToServer.OffloadToWeb(OffloadFiles, ExpirationDate, UploadMemo)

            '
            ' Remove check-outs of this files
            '
            For Each CheckoutFile In CheckoutFiles
                ' Check-outs are cancelled whether or not the server sent a reply, so the
                ' documents in the vault are left unchanged.
                strFilename = Path.GetFileName(CheckoutFile)
                directory = Path.GetDirectoryName(CheckoutFile)
                CheckOut_Cancel(False, False, strFilename, directory)
            Next CheckoutFile

        End With

        '
        ' Update Forms
        '
        FillListOfCheckedOutDocuments(True)
        GetFiles(strDirectoryName, False)
        DocumentDetailsShow(False, False, True)

        '
        ' Confirm action in UI
        '
        If OffLoadServerReply <> String.Empty Then
            ' With copy set to False, the URLs stay on the clipboard only while the application is
            ' running.
            Windows.Forms.Clipboard.SetDataObject(OffLoadServerReply, False)
            MsgBox("The download URL(s) have been copied to your clipboard:" & vbCrLf & vbCrLf & OffLoadServerReply, MsgBoxStyle.Information, "CaltaTor - Offloading")
        End If

        '
        ' End
        '
        Form_CaltaTor.Cursor = Cursors.Arrow

        Return True

    End Function

    ''' <summary>
    ''' Remove a file from the CaltaTor to a destination device
    ''' </summary>
    ''' <returns>True if file removed, False otherwise.</returns>
    Public Function RemoveFilesFromCaltaTor(ByVal Interact As Boolean, ByVal DeleteThisFile As String, ByVal ONLYRemoveTheMetaFile As Boolean) As Boolean

        '
        ' Check basic preconditions
        '
        If Workspace_Current_Index <= 0 Then
            ' Removal needs a loaded workspace, meaning an index of 1 or more.
            MsgBox("First load a workspace.", MsgBoxStyle.OkOnly)
            AuditTrailAddEvent("Remove File, no workspace active", "Failed", "")
            Return False
        End If

        '
        ' Check User Permissions
        '
        If UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, UserPermission.FileOp_file_remove, True, False) = False Then Return False

        '
        ' Setup
        '
        Dim strDirectoryName$ = ""
        Dim strFilename$ = ""


        '
        ' Safety check
        '
        If Form_CaltaTor.LstFiles.SelectedItems.Count <= 0 And DeleteThisFile = String.Empty Then
            ' With neither a selection nor a given path, nothing is done and False is returned.
            If Interact Then MsgBox("No document selected. Please first select a document, then press the delete button.")
            Return False
        End If

        '
        ' Get number of selected items
        '
        Dim IsDocModified As Boolean
        ' An empty DeleteThisFile means the list selection is removed. Otherwise only the given
        ' relative path is removed, whatever is selected.
        If DeleteThisFile = String.Empty Then

            ' retrieve general information
            strDirectoryName = GetActiveRelativePath()

            ' >>> safety checks, single item
            With Form_CaltaTor.LstFiles.SelectedItems
                ' The path is built from the first selected item only. It is used for the
                ' single-item check.
                Dim strFile As String = Path.Combine(strDirectoryName, .Item(0).Text)

                ' A single selection tests only that document. Several selected files are refused
                ' while any document in the workspace is checked out.
                If .Count = 1 Then
                    If IsDocumentCheckedOut(strFile, IsDocModified) = True Then
                        MessageBox.Show("The document is checked-out. First checkin documents, then remove them from CaltaTor.", "CaltaTor - Delete a file", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                Else
                    If Form_CaltaTor.ListView_CheckOutDocuments.Items.Count > 0 Then
                        MessageBox.Show("First checkin documents, then remove them from CaltaTor.", "CaltaTor - Delete a file", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                End If

                '
                ' Query if this is true
                '
                If Interact = True Then
                    If .Count = 1 Then
                        If MessageBox.Show("Are you sure you want to remove this file from CaltaTor?" & vbCrLf & vbCrLf & .Item(0).Text, "CaltaTor - Delete a file", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Return False
                        End If
                    Else
                        If MessageBox.Show("Are you sure you want to remove " & CStr(.Count) & " files from CaltaTor?", "CaltaTor - Delete multiple Items", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Return False
                        End If
                    End If
                End If
                For Each SelectedFile In Form_CaltaTor.LstFiles.SelectedItems
                    strFilename = SelectedFile.SubItems(0).text

                    ' Perform removal on files
                    If strFilename <> "" Then
                        RemoveFilesFromCaltaTorHelper01(strDirectoryName, strFilename, ONLYRemoveTheMetaFile)

                        ' log this
                        LogFileAddEntry_main("File deleted", CaltaTorLogType.Information, Path.Combine(strDirectoryName, strFilename), CStr(Workspace_Current_Index))

                    End If

                Next SelectedFile

            End With

            ' The path cache is emptied only after removals made from the list.
            PathCacheEmpty()

        Else

            ' >>> safety checks, single item
            If Interact = True Then
                ' Without interaction, both the checked-out test and the confirmation are skipped,
                ' and the file is removed directly.
                If IsDocumentCheckedOut(DeleteThisFile, IsDocModified) = True Then
                    MessageBox.Show("The document is checked-out. First checkin documents, then remove them from CaltaTor.", "CaltaTor - Delete a file", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
                If MessageBox.Show("Are you sure you want to remove this file from CaltaTor?" & vbCrLf & vbCrLf & DeleteThisFile, "CaltaTor - Delete a file", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Return False
                End If
            End If

            ' DeleteThisFile is a relative path, such as "Projects\plan.docx", which splits into
            ' "Projects" and "plan.docx".
            strDirectoryName = System.IO.Path.GetDirectoryName(DeleteThisFile)
            strFilename = System.IO.Path.GetFileName(DeleteThisFile)

            ' Perform removal on files
            RemoveFilesFromCaltaTorHelper01(strDirectoryName, strFilename, ONLYRemoveTheMetaFile)

            ' log this
            LogFileAddEntry_main("File deleted", CaltaTorLogType.Information, DeleteThisFile, CStr(Workspace_Current_Index))


        End If

        FillListOfCheckedOutDocuments(True)
        ' The views are refreshed from the active path, not from the removed file's directory.
        strDirectoryName = GetActiveRelativePath()
        GetFiles(strDirectoryName, True)
        GetFolders(Form_CaltaTor.Tv1.SelectedNode)
        DocumentDetailsShow(False, True, False)


        ' For list removals DeleteThisFile is empty, so this event carries no file name.
        AuditTrailAddEvent("Remove File", "OK", DeleteThisFile)

        Form_CaltaTor.Cursor = Cursors.Arrow

        Return True

    End Function

    ''' <summary>
    ''' Gets the user-selected anyway filename without path info
    ''' </summary>
    ''' <returns>Data or empty string if not populated</returns>
    Public Function GetActiveRelativePathFile() As String
        Dim l_Filename$ = GetActiveFilename()
        Dim l_RelativeDir$ = GetActiveRelativePath()
        Dim l_CompleteFilename$ = Path.Combine(l_RelativeDir, l_Filename)
        Return l_CompleteFilename
    End Function

    ''' <summary>
    ''' Gets the user-selected anyway relative directory path
    ''' </summary>
    ''' <returns>Data or empty string if not populated</returns>
    Public Function GetActiveRelativePath() As String
        Dim OutputString As String

        '
        ' First check the text for any information. If empty, no file selected
        '
        If Trim(Form_CaltaTor.ActiveDirectoryFile.Text) = String.Empty Then Return String.Empty

        '
        ' Get information from file/folder name
        '
        Dim l_ActiveDirectoryFile$ = Form_CaltaTor.ActiveDirectoryFile.Text

        ' With exactly one file selected, ActiveDirectoryFile holds a file path and only its
        ' directory is used: "Projects\plan.docx" gives "Projects". Otherwise the text is taken as
        ' the folder itself.
        If Form_CaltaTor.LstFiles.SelectedItems.Count = 1 Then
            OutputString = Path.GetDirectoryName(l_ActiveDirectoryFile)

        Else
            OutputString = Trim(l_ActiveDirectoryFile)

        End If

        Return OutputString
    End Function

    ''' <summary>
    ''' Gets the user-selected anyway file name without path info
    ''' </summary>
    ''' <returns>Data or empty string if not populated</returns>
    Public Function GetActiveFilename() As String
        Dim OutputString As String

        '
        ' First check the text for any information. If empty, no file selected
        '
        If Trim(Form_CaltaTor.ActiveDirectoryFile.Text) = String.Empty Then Return String.Empty

        '
        ' Get information from file/folder name
        '
        Dim l_ActiveDirectoryFile$ = Form_CaltaTor.ActiveDirectoryFile.Text

        ' With no file or several files selected, the name is empty. GetActiveRelativePathFile
        ' then returns just the directory, because Path.Combine with an empty second part returns
        ' the first part.
        If Form_CaltaTor.LstFiles.SelectedItems.Count = 1 Then
            OutputString = Path.GetFileName(l_ActiveDirectoryFile)

        Else
            OutputString = String.Empty

        End If

        Return OutputString
    End Function

    Private Sub RemoveFilesFromCaltaTorHelper01(ByVal DirectoryName As String, ByVal Filename As String, ByVal ONLYRemoveTheMetaFile As Boolean)

        Dim strMessage As String = String.Empty

        '
        ' Remove revisions
        '
        Dim strxml As New XmlDocument
        ' With ONLYRemoveTheMetaFile set, the version content files stay on the drives and only
        ' the metadata files are deleted.
        If ONLYRemoveTheMetaFile = False Then

            Dim Metadata_filename As String = Path.Combine(DirectoryName, Filename)
            ' The metadata is read before the meta file is deleted at the end, because the version
            ' file names come only from it. Reversing this order would leave the version content
            ' files behind.
            Dim Success As Boolean = Metadata_Read(Metadata_filename, False, strMessage, strxml)
            Dim UserData$

            If Success = True Then
                If Not strxml.DocumentElement Is Nothing Then

                    Dim ver% = 0

                    '
                    ' Query all existing versions
                    '
                    Dim l As Integer = (strxml.DocumentElement.ChildNodes.Count - 1)

                    For node_item As Integer = 0 To l

                        Try
                            ' Each child node is one version with FilenameOfDocument and Version
                            ' attributes. If either attribute is missing, UserData becomes empty
                            ' and ver keeps the value from the previous node, and the removal
                            ' below still runs.
                            UserData = strxml.DocumentElement.ChildNodes(node_item).Attributes("FilenameOfDocument").Value
                            ver = CInt(strxml.DocumentElement.ChildNodes(node_item).Attributes("Version").Value)

                        Catch ex As Exception
                            UserData = String.Empty
                        End Try

                        '
                        ' Remove the files.
                        '
                        If RemoveFilesFromCaltaTorLowLevel(DirectoryName, UserData, CaltaTor_FileType.File_ContentData, Workspace_Current_Index) = False Then
                            AuditTrailAddEvent("Remove File", "FAILED", Path.Combine(DirectoryName, Filename) & " Version: " & CStr(ver))
                        Else
                            AuditTrailAddEvent("Remove File", "OK", Path.Combine(DirectoryName, Filename) & " Version: " & CStr(ver))
                        End If

                    Next node_item

                End If
            End If

        End If


        ' Remove the files.
        If RemoveFilesFromCaltaTorLowLevel(DirectoryName, Filename, CaltaTor_FileType.File_MetaData, Workspace_Current_Index) = False Then
            AuditTrailAddEvent("Remove File", "FAILED", Path.Combine(DirectoryName, Filename))
        Else
            AuditTrailAddEvent("Remove File", "OK", Path.Combine(DirectoryName, Filename))
        End If

    End Sub

    ''' <summary>
    ''' Each of the three mirror roots holds two of the three copies plus their sync files: drive 1
    ''' has Copy1 and Copy2, drive 2 has Copy1 and Copy3, and drive 3 has Copy3 and Copy2. A drive
    ''' that is not ready makes the result False, but the other drives are still processed. The
    ''' results of the individual deletes are not checked.
    ''' </summary>
    Public Function RemoveFilesFromCaltaTorLowLevel(ByVal relDirectoryName As String, ByVal Filename As String, ByVal FileType As CaltaTor_FileType, ByVal workspaceindex As Integer) As Boolean

        Dim full_directory$
        Dim strFile$
        Dim Success As Boolean = True

        '
        ' Read Files from Directory 
        '
        full_directory = Path.Combine(CaltaTorDirectory1, relDirectoryName)
        If DriveReady(full_directory, workspaceindex) Then
            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy1_ContentData))
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy2_ContentParity))
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

            ' A sync file name is the copy's full name with FileExtension_Syncfile appended.
            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy1_ContentData) & GlobalVariables.FileExtension_Syncfile)
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy2_ContentParity) & GlobalVariables.FileExtension_Syncfile)
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

        Else
            Success = False
        End If

        '
        ' Read Files from Directory 
        '
        full_directory = Path.Combine(CaltaTorDirectory2, relDirectoryName)
        If DriveReady(full_directory, workspaceindex) Then
            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy1_ContentData))
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy3_MetadataInfo))
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy1_ContentData) & GlobalVariables.FileExtension_Syncfile)
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy3_MetadataInfo) & GlobalVariables.FileExtension_Syncfile)
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

        Else
            Success = False
        End If

        '
        ' Read Files from Directory 
        '
        full_directory = Path.Combine(CaltaTorDirectory3, relDirectoryName)
        If DriveReady(full_directory, workspaceindex) Then
            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy3_MetadataInfo))
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy2_ContentParity))
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy3_MetadataInfo) & GlobalVariables.FileExtension_Syncfile)
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

            strFile = Path.Combine(full_directory, Filename & Extension(FileType, CaltaTor_FileCopies.Copy2_ContentParity) & GlobalVariables.FileExtension_Syncfile)
            FAC.FileAccessController_FileDelete(strFile, workspaceindex)

        Else
            Success = False
        End If

        Return Success
    End Function

    ''' <summary>
    ''' Ask user to finish/cancel checking-out a document. This function is called
    ''' when the user tries to close a workspace
    ''' </summary>
    ''' <returns>false = user pressed 'cancel'
    ''' True = proceed as user navigates along</returns>
    Public Function Workspace_Exit_AskAndPrepare(ByVal button_type_cancel As Boolean) As Boolean

        '
        ' Check-In files with user interaction
        '
        Dim l_ButtonTypeFlags As MessageBoxButtons
        Dim l_UserReply As Integer
        Dim l_CheckOutFilename$
        Dim l_CheckOutDocuments As Integer
        Dim strFilename As String
        Dim CheckOutRelDir As String

        Dim ReturnValue As Boolean = False

        '
        ' Set up corect buttons: Leave or Leave w/o check in
        '
        If button_type_cancel Then
            l_ButtonTypeFlags = MessageBoxButtons.YesNoCancel
        Else
            l_ButtonTypeFlags = MessageBoxButtons.YesNo
        End If

        '
        ' Check-in? Only ask if at least one document checked-out.
        '
        l_CheckOutDocuments = Form_CaltaTor.ListView_CheckOutDocuments.Items.Count
        If l_CheckOutDocuments > 0 Then

            l_UserReply = MessageBox.Show(l_CheckOutDocuments.ToString() & " file(s) are still checked out. If you don't check them in, changes will be lost. " & vbCrLf & vbCrLf _
                                          & "Would you like to check-in the open files? ",
                                          "CaltaTor - Check-in Files then Exit", l_ButtonTypeFlags, MessageBoxIcon.Error, MessageBoxDefaultButton.Button3)

            ' 6, 7 and 2 are the numeric values of DialogResult.Yes, No and Cancel. Any other
            ' reply falls through and returns True.
            If l_UserReply = 6 Then

                ' yes:
                ' 1. auto-select all checked-out files, then
                ' 2. switch on the view
                ' 3. trigger check-in
                '
                For selection As Integer = 0 To Form_CaltaTor.ListView_CheckOutDocuments.Items.Count - 1
                    Form_CaltaTor.ListView_CheckOutDocuments.Items.Item(selection).Selected = True
                Next selection

                ' All rows are selected first and the checked-out tab is shown before
                ' CheckInDocument runs, following steps 1 to 3 above.
                Form_CaltaTor.TabControl_Files.SelectedIndex = 1

                ' Returns false on error. Targeted behavior is to stay in the workspace
                ' if user presses "no" upon failed checkout
                If CheckInDocument() = False Then
                    ' A failed check-in keeps the user in the workspace, even when the dialog
                    ' offered no Cancel button.
                    Return False
                End If


            ElseIf l_UserReply = 7 Then

                ' no: cancel the check-out of all files and move on
                '
                For selection As Integer = 0 To Form_CaltaTor.ListView_CheckOutDocuments.Items.Count - 1
                    ' Each cancel is wrapped on its own, so one failing document is logged and the
                    ' remaining check-outs are still cancelled.
                    Try
                        ' SubItems(1) holds the relative path, which is split into the name and
                        ' directory that CheckOut_Cancel expects.
                        l_CheckOutFilename = Form_CaltaTor.ListView_CheckOutDocuments.Items.Item(selection).SubItems(1).Text
                        strFilename = Path.GetFileName(l_CheckOutFilename)
                        CheckOutRelDir = Path.GetDirectoryName(l_CheckOutFilename)
                        CheckOut_Cancel(False, False, strFilename, CheckOutRelDir)
                    Catch ex As Exception
                        SystemLog("Workspace Exit: " & ex.Message, True)
                    End Try
                Next selection

                Return True

            ElseIf l_UserReply = 2 Then

                ' cancel: return to the scenario
                '
                Return False

            End If


        End If

        ' This is reached when nothing is checked out or after a successful check-in.
        Return True
    End Function

    ''' <summary>
    ''' Clean-up when the workspace is about to be is closed
    ''' </summary>
    Public Sub Workspace_Exit_DoIt(ByVal workspaceindex As Integer)

        '
        ' Log Event
        '
        LogFileAddEntry_main("exit workspace", CaltaTorLogType.Information, String.Empty, CStr(Workspace_Current_Index))

        ' Empty temp folder
        Try
            ' The temp folder is deleted recursively. Any error is logged and the exit continues.
            FAC.FileAccessController_DirectoryDelete(CaltaTorLocalTempWorkingDirectory, True, workspaceindex)
        Catch ex As Exception
            SystemLog(ex.Message & " #1212", True)
        End Try

        '
        ' Log off the server
        '
        If Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP Then
            ' The SFTP logout runs only when a workspace index is set. Its result in x is not
            ' used.
            If Workspace_Current_Index > 0 Then
                Dim x As Boolean
                SFTP_File.SFTP_LoginLogout(False, Workspace_Current_Index, x)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Generate temp directory. This folder holds data that is not copied back
    ''' into a folder on a CaltaTor harddisk. By default this folder is put in the
    ''' user's application data folder. Function will try to make the temp folder on
    ''' local drives that are not write protected, otherwise function fails
    ''' </summary>
    ''' <param name="PreventiveDelete">Delete and Re-Create (In order to Show up empty)</param>
    ''' <returns>True = Exists. 
    ''' False = Could not be created. Program should be aborted then!.</returns>
    Public Function SetUpTemporaryWorkingDirectory(ByVal PreventiveDelete As Boolean, ByVal showMessage As Boolean) As Boolean
        '
        ' guard: set up the default temp directory if none is set
        '
        If Trim(CaltaTorLocalTempWorkingDirectory) = String.Empty Then
            ' A default is set only when no path is configured, so a path set earlier is always
            ' tried first.
            CaltaTorLocalTempWorkingDirectory = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, ".CaltaTorTemp")
            AuditTrailAddEvent("Setting up \temp at iteration 1", "good", "")
        End If

        '
        ' 1. Default step: %CurrentUserApplicationData%\.CaltaTorTemp
        '
        If SetUpTemporaryWorkingDirectory_(PreventiveDelete, False) = False Then

            '
            ' 2. Backup step: %Temp%\.CaltaTorTemp
            '
            CaltaTorLocalTempWorkingDirectory = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, ".CaltaTorTemp")
            ' The fallback locations are tried in order. CaltaTorLocalTempWorkingDirectory is left
            ' at the last location tried, even when every attempt fails.
            If SetUpTemporaryWorkingDirectory_(PreventiveDelete, False) = False Then

                '
                ' 3. Backup step: %LocalApplicationData%\.CaltaTorTemp
                '
                CaltaTorLocalTempWorkingDirectory = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), ".CaltaTorTemp")
                ' Only the last attempt may show a message, so the user sees at most one dialog.
                If SetUpTemporaryWorkingDirectory_(PreventiveDelete, showMessage) = False Then

                    '
                    ' nevermind. return
                    '
                    LogFileAddEntry_main("Temp directory setup failed", CaltaTorLogType.Error_high, CaltaTorLocalTempWorkingDirectory, CStr(Workspace_Current_Index))
                    Return False

                Else

                    AuditTrailAddEvent("Setting up \temp at iteration 3", "good", "")
                End If
            Else
                AuditTrailAddEvent("Setting up \temp at iteration 2", "good", "")
            End If

        End If

        Return True
    End Function

    Public Function SetUpTemporaryWorkingDirectory_(ByVal PreventiveDelete As Boolean, ByVal showMessage As Boolean) As Boolean

        Dim result As Boolean
        Dim result2 As Boolean
        Dim info As System.IO.DirectoryInfo


        If PreventiveDelete = True Then
            Try
                ' Delete errors are ignored. Creating the folder below decides whether this
                ' location can be used.
                FAC.FileAccessController_DirectoryDelete(CaltaTorLocalTempWorkingDirectory, True, Workspace_Current_Index)
            Catch ex As Exception

                ' Fail, folder could be read-only or such
            End Try
        End If

        ' escape this melt-down sequence
        System.Threading.Thread.Sleep(100)

        ' Make sure there is one
        result = FAC.FileAccessController_DirectoryCreate(CaltaTorLocalTempWorkingDirectory, Workspace_Current_Index)

        ' A failed create returns before the hide and write tests run.
        If result = False Then
            If showMessage Then MsgBox("The CaltaTor temporary Working Directory could not be set up. Make sure the specified drive is mounted." & vbCrLf & vbCrLf & CaltaTorLocalTempWorkingDirectory)
            AuditTrailAddEvent("Temp Directory setup", "Failed", CaltaTorLocalTempWorkingDirectory)
            LogFileAddEntry_main("Temp directory setup failed", CaltaTorLogType.Error_high, CaltaTorLocalTempWorkingDirectory, CStr(Workspace_Current_Index))
            Return False
        End If

        '
        ' Set as hidden
        '
        Try
            info = New System.IO.DirectoryInfo(CaltaTorLocalTempWorkingDirectory)
            ' A failure to hide the folder is ignored and does not make it unusable.
            info.Attributes = IO.FileAttributes.Hidden
        Catch ex As Exception

            ' Fail
        End Try

        '
        ' Verify write access. Takes care of a readonly local HD.
        ' 
        Try
            ' The result depends only on this write test. A 50-character random name is created,
            ' its handle is released by Dispose so that Delete can succeed, and the file is then
            ' removed.
            Dim returnstr$ = GenerateRandomString(50, False)
            Dim teststr$ = Path.Combine(CaltaTorLocalTempWorkingDirectory, returnstr)
            IO.File.Create(teststr).Dispose()
            IO.File.Delete(teststr)
            result2 = True
        Catch ex As Exception
            result2 = False
        End Try

        Return result2

    End Function

    ''' <summary>
    ''' The return value is a String, or the Boolean False for an unknown unit. Unit names are
    ''' case-sensitive, so "gb" is rejected.
    ''' </summary>
    Public Function MakeNiceSize(ByVal size As Double, Optional ByVal mode As String = "auto") As Object

        '
        ' example: strConvertedSize = MakeNiceSize(strSizeOfCheckedOutDocumentInBytes)
        ' > default behavior is: auto, the unit is calculated
        ' 
        ' or: MakeNiceSize(2020902, "GB") sets a specific unit
        '

        Dim units As String() = {"B", "KB", "MB", "GB", "TB", "PB", "EB"}
        Dim iterator As Integer = 0

        ' current unit
        ' e.g. iterator = 0 => B unit
        '      iterator = 2 => MB unit
        If mode = "auto" Then

            ' Auto mode divides by 1024 until the value drops below 1024. For example, 1536
            ' becomes 1.5 with iterator 1, which gives "01.50 KB".
            While size >= 1024
                size = size / 1024
                iterator += 1
            End While

        ElseIf mode <> "auto" Then

            ' Not autocalculate to some unit.
            If units.Contains(mode) Then
                ' A fixed unit divides once per step up from B: 2020902 in "GB" is 2020902 /
                ' 1024^3, about 0.0019, which shows as "00.00 GB".
                While units(iterator) <> mode
                    size = size / 1024
                    iterator += 1
                End While
            Else
                ' NOK, invalid input: bail out.
                Return False
            End If

        Else
            Return False

        End If

        ' round number to two digits, convert to string and add matching units
        Dim r As Double = Math.Round(size, 2)
        Dim strSize As String
        ' "00.00" pads to at least two integer digits, and the decimal separator follows the
        ' current culture.
        strSize = r.ToString("00.00") & " " & units(iterator)

        Return strSize

    End Function

End Module

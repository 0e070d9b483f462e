' Shows integrity and version metadata for the one file selected in the main list, fills the
' version-history list, cancels check-outs, logs the user out and drops a document copy onto the
' desktop. DocumentDetailsShow runs a file-level consistency check that also loads the document's
' version metadata into an XmlDocument, then writes that metadata to the status labels.
' DocumentHistoryFill reads the same metadata attributes to build a newest-first version list
' capped by the licence, and stores the matching content file names in WS_history_contentfiles.
' The shared flag AllowUpdateDetails stops DocumentDetailsShow from running again while it is
' already running. CheckOut_Cancel gets file names from the active tab and hands each one to
' CheckOut_Cancel_Helper, while DropToDesktop_Document checks a document out to the temp working
' directory, moves it to the desktop and then releases it.
Option Explicit On

Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography

Partial Module Code_Base

    ''' <summary>
    ''' ForceUpdate skips the "same file already shown" shortcut, ClearDetails blanks the panel
    ''' instead of filling it, and TryCache is only passed on to the consistency check.
    ''' </summary>
    Public Sub DocumentDetailsShow(ByVal ForceUpdate As Boolean, ByVal ClearDetails As Boolean,
                                   ByVal TryCache As Boolean)
        Dim relDirectoryName As String
        Dim Filename As String
        Dim relDocumentWithPath As String
        Dim relDocumentPathSourceFilename As String
        Dim AssocIcon As System.Drawing.Icon
        Dim ApplicationForExtension As String
        Dim Success As Boolean
        Dim number_of_items_selected As Integer
        Dim lastAccessedBy As String = String.Empty
        Dim lastAccessed As String = String.Empty
        Dim H As XmlDocument = New XmlDocument()
        Dim Filename_CF2 As String = String.Empty

        Dim file_content_is_consistent_redundant, file_content_is_consistent_redundancy_possible, file_content_is_consistent_with_metafile_hash_error As Boolean
        Dim file_content_is_consistent_with_metafile_version_error, lastEntryFlagExists As Boolean

        Dim FilesFound As List(Of String) = New List(Of String)()
        Dim VersionCurrent As Integer

        ' Reentry gate: it is cleared here, and every exit path below sets it back to True first,
        ' because a path that skipped this would block all later calls.
        If Not AllowUpdateDetails Then Exit Sub

        AllowUpdateDetails = False

        Dim dHV As String

        relDirectoryName = ""
        Filename = ""

        form_caltator.LstFiles.Refresh()

        number_of_items_selected = form_caltator.LstFiles.SelectedItems.Count

        ' Any selection other than exactly one item, including none or several, is treated as a
        ' request to clear the panel.
        If number_of_items_selected <> 1 Then ClearDetails = True

        If ClearDetails Then
            form_caltator.Status_Text_Label.Text = String.Empty
            form_caltator.FileStatus_Size_Label.Text = String.Empty
            form_caltator.FileStatus_LastAccess_Label.Text = String.Empty
            form_caltator.FileStatus_Method_Label.Text = String.Empty
            form_caltator.FileStatus_Owner_Label.Text = String.Empty
            form_caltator.last_accessed_by_Label.Text = String.Empty
            form_caltator.FileVersion_Label.Text = String.Empty
            form_caltator.FileStatus_EncryptedName_Label.Text = String.Empty

            ExplosionOFF()

            form_caltator.Status_PictureBox.Visible = False
            form_caltator.PictureBox1.Visible = False

            ' Emptying the remembered path makes the next call for the same file count as a
            ' change, so the panel is filled again.
            FileInfo_FileOnDisplay = String.Empty

            AllowUpdateDetails = True
            Exit Sub
        End If

        relDirectoryName = GetActiveRelativePath()
        ' Path.GetFileName throws on invalid path characters in the text box; in that case the
        ' labels keep their current content.
        Try
            Filename = Path.GetFileName(form_caltator.ActiveDirectoryFile.Text)
        Catch ex As Exception
            AllowUpdateDetails = True
            Exit Sub
        End Try

        relDocumentWithPath = Path.Combine(relDirectoryName, Filename)

        dHV = Path.Combine(relDirectoryName, Filename)

        ' Without ForceUpdate, a repeat call for the file already shown returns at once. With
        ' ForceUpdate the remembered path is left as it is.
        If Not ForceUpdate Then
            If FileInfo_FileOnDisplay = relDocumentWithPath Then
                AllowUpdateDetails = True
                Exit Sub
            Else
                FileInfo_FileOnDisplay = relDocumentWithPath
            End If
        End If


        'what is the state of the local copy to start with:
        Form_InformationPanelSmall.InfoMiniPanel("File Integrity", "...", True, False, False, True, True)
        If CaltaTorVersionID <> 4711 Then

            Dim checkedoutFlagStatus As String
            checkedoutFlagStatus = code_base.StatusFileCheckedOut(relDocumentWithPath)

            If checkedoutFlagStatus IsNot Nothing Then

                If checkedoutFlagStatus <> UserLocalData.ThisComputerMACCPU Then
                    Dim dummy As Integer = 0
                End If
            End If
        End If

        Consistency_Autorepair = False
        form_caltator.Status_Text_Label.Visible = True
        form_caltator.Status_PictureBox.Visible = True
        ' The hash-error flag and the XmlDocument H are read after this call. H is used only when
        ' Success is True, and on failure the hash-error flag chooses between the two failure
        ' texts below.
        Success = ConsistencyCheckFileLevel_Main(relDocumentWithPath, False, CaltaTor_FileType.File_MetaData, ConsistencyCheckAction.MetaFileAndCurrentContentFile, False, _
                lastEntryFlagExists, file_content_is_consistent_redundant, file_content_is_consistent_with_metafile_hash_error, file_content_is_consistent_with_metafile_version_error, file_content_is_consistent_redundancy_possible, FilesFound, H, TryCache)


        If Not Success Then
            If file_content_is_consistent_with_metafile_hash_error Then
                form_caltator.Status_Text_Label.Text = "Inconsistent - can be fixed"
                form_caltator.Status_PictureBox.Image = form_caltator.ImageList_Status.Images(4)
            Else
                form_caltator.Status_Text_Label.Text = "Failed"
                form_caltator.Status_PictureBox.Image = form_caltator.ImageList_Status.Images(5)
            End If

        Else
            form_caltator.Status_Text_Label.Text = String.Empty
            form_caltator.Status_PictureBox.Image = form_caltator.ImageList_Status.Images(3)
        End If

        Form_InformationPanelSmall.InfoMiniPanel("File Integrity", "OK", False, False, True, True, True)

        Dim ext As String
        ext = Path.GetExtension(Filename)

        ' A configured mapping for the extension is tried first, and the system file association
        ' is the fallback when that lookup returns an empty string.
        ApplicationForExtension = getApplicationForExtension(ext)
        If ApplicationForExtension = String.Empty Then
            ApplicationForExtension = GetAssociatedProgram(ext)
        End If

        ' ExtractAssociatedIcon throws for an empty or nonexistent path, so the catch hides the
        ' icon instead of showing a stale one.
        Try
            AssocIcon = System.Drawing.Icon.ExtractAssociatedIcon(ApplicationForExtension)
            form_caltator.PictureBox1.Image = AssocIcon.ToBitmap
            form_caltator.PictureBox1.Visible = True
            form_caltator.PictureBox1.Update()
        Catch ex As Exception
            form_caltator.PictureBox1.Visible = False
        End Try

        relDocumentPathSourceFilename = System.IO.Path.Combine(relDirectoryName, Filename)


        If Success Then

            Try
                If H.DocumentElement IsNot Nothing Then

                    ' Each child node is one version record, and each pass overwrites the same
                    ' variables, so the labels end up showing the last node in document order. For
                    ' example, nodes for versions 1, 2 and 3 in that order display version 3.
                    For i As Integer = 0 To H.DocumentElement.ChildNodes.Count - 1

                        Try

                            Dim Filename_AF As String
                            Filename_AF = H.DocumentElement.ChildNodes().Item(i).Attributes("FilenameOfDocument").Value

                            VersionCurrent = CInt(H.DocumentElement.ChildNodes().Item(i).Attributes("Version").Value)
                            lastAccessed = H.DocumentElement.ChildNodes().Item(i).Attributes("Date_checkin").Value

                            lastAccessedBy = H.DocumentElement.ChildNodes().Item(i).Attributes("Owner").Value
                            Filename_CF2 = H.DocumentElement.ChildNodes().Item(i).Attributes("last_user").Value

                        Catch exMeta As Exception
                            ' A missing attribute makes .Value throw here, and only that node is
                            ' skipped. The version in the message comes from the previous node, or
                            ' 0 if the first node failed.
                            Form_InformationPanelSmall.InfoMiniPanel("Integrity failure: " & Filename & " Version: " & CStr(VersionCurrent), "FAILURE", False, False, True, True, True)
                            LogFileAddEntry_main("(#4041) File read failed for version: " & CStr(VersionCurrent), 2, relDocumentPathSourceFilename, CStr(Workspace_Current_Index))
                        End Try
                    Next
                End If

            Catch ex As Exception
                ' This catch covers failures outside the per-node handler. It still lets the
                ' labels below show whatever was read, but it switches the failure indicator on.
                Success = False
            End Try

            form_caltator.FileStatus_LastAccess_Label.Text = lastAccessed
            form_caltator.last_accessed_by_Label.Text = Filename_CF2
            form_caltator.FileStatus_Owner_Label.Text = lastAccessedBy
            form_caltator.FileVersion_Label.Text = CStr(VersionCurrent)

        End If 'Success


        ' Success now combines the consistency check with the metadata parse, so either one
        ' failing shows the failure marker.
        If Not Success Then
            ExplosionON()
            Form_InformationPanelSmall.InfoMiniPanel("File Integrity", "Metadata FAILURE", False, False, True, True, True)
        Else
            ExplosionOFF()
            Form_InformationPanelSmall.InfoMiniPanel("File Integrity", "OK", False, False, True, True, True)
        End If

        form_filehistory.ListView_Versions.Refresh()

        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, True)

        ' Reopens the gate for the next selection change; this must stay the last step.
        AllowUpdateDetails = True

    End Sub

    ''' <summary>
    ''' Returns True only when the metadata read succeeded and has at least one version node. If
    ''' permission 200 is missing, it returns False at once and leaves the list and
    ''' WS_history_contentfiles untouched.
    ''' </summary>
    Public Function DocumentHistoryFill(ByVal relDocumentPathSourceFilename As String) As Boolean
        Dim MaxVersionHistoryCount As Long
        Dim i As Long
        Dim backColor As Color
        Dim fi As VersionHistory
        Dim version_List As List(Of VersionHistory)
        Dim lastAccessedBy As String = String.Empty
        Dim Filename_CF2_blocklist As String = String.Empty
        Dim FileContent_List As List(Of String)
        Dim hi As ListViewItem
        Dim lastAccessed As String = String.Empty
        Dim last_user As String = String.Empty
        Dim version_current As Integer
        Dim H As XmlDocument = New XmlDocument()
        Dim Filename_AF As String

        version_List = New List(Of VersionHistory)()
        FileContent_List = New List(Of String)

        Dim success As Boolean

        If Not UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, CStr(200), True, False) Then Return False


        ' On a failed read, version_List stays empty but the code still goes on, so the list is
        ' cleared and WS_history_contentfiles holds only the document itself.
        success = Metadata_Read(relDocumentPathSourceFilename, False, Filename_CF2_blocklist, H)

        If success Then
            version_List.Clear()

            If H.DocumentElement IsNot Nothing Then

                For j As Integer = 0 To H.DocumentElement.ChildNodes.Count - 1

                    ' There is no catch inside this loop, so a missing attribute, a non-numeric
                    ' Version or a Date_checkin that CDate cannot parse throws out of this
                    ' function to the caller.
                    Filename_AF = H.DocumentElement.ChildNodes().Item(j).Attributes("FilenameOfDocument").Value
                    version_current = CInt(H.DocumentElement.ChildNodes().Item(j).Attributes("Version").Value)
                    lastAccessed = H.DocumentElement.ChildNodes().Item(j).Attributes("Date_checkin").Value
                    lastAccessedBy = H.DocumentElement.ChildNodes().Item(j).Attributes("Owner").Value
                    last_user = H.DocumentElement.ChildNodes().Item(j).Attributes("last_user").Value
                    fi.FileName = Filename_AF
                    fi.Version = version_current
                    fi.CheckInDate = CDate(lastAccessed)
                    fi.Editor = last_user
                    version_List.Add(fi)
                Next 'Version character element loop
            End If
        End If

        MaxVersionHistoryCount = VersionHistoryGetMaxCount()

        'sort by CheckInDate DESC
        version_List.Sort(Function(y, x) x.CheckInDate.CompareTo(y.CheckInDate))

        hi = New ListViewItem
        form_filehistory.ListView_Versions.Items.Clear()
        FileContent_List.Clear()
        ' Index 0 is the document itself and index r+1 is the content file for displayed row r.
        ' Callers that index WS_history_contentfiles by list row depend on this offset.
        FileContent_List.Add(relDocumentPathSourceFilename)

        i = 0


        For Each fi In version_List
            'only add the fileversions to the display which are permitted by the current licence
            If MaxVersionHistoryCount < 0 Or i < MaxVersionHistoryCount Then
                form_filehistory.ListView_Versions.Items.Add(fi.Version & ": " & CStr(fi.CheckInDate) & " " & fi.Editor)
                If i Mod 2 = 0 Then
                    backColor = System.Drawing.Color.WhiteSmoke
                Else
                    backColor = System.Drawing.Color.LightGray
                End If
                form_filehistory.ListView_Versions.Items.Item(form_filehistory.ListView_Versions.Items.Count - 1).BackColor = backColor
                FileContent_List.Add(fi.FileName)
            End If
            i += 1
        Next

        WS_history_contentfiles = FileContent_List.ToArray

        form_filehistory.ListView_Versions.Update()
        form_filehistory.Refresh()

        ' Returns False when no metadata document was loaded or it has no version nodes, even if
        ' the read itself reported success.
        If H.DocumentElement Is Nothing Then Return False
        If H.DocumentElement.ChildNodes.Count > 0 Then Return success

        Return False

    End Function

    ''' <summary>
    ''' Maps the licence edition to a version-history cap. -1 is the "no limit" value that
    ''' DocumentHistoryFill checks for, and unknown editions get the smallest cap of 2.
    ''' </summary>
    Public Function VersionHistoryGetMaxCount() As Long

        Select Case LicenseIdentification.WhoAmI
            Case CaltaTor_Version.Free_for_personal_use
                Return 2
            Case CaltaTor_Version.Basic
                Return 5
            Case CaltaTor_Version.Professional
                Return 30
            Case CaltaTor_Version.Enterprise
                Return -1 'unlimited
            Case Else
                Return 2
        End Select


    End Function
    ''' <summary>
    ''' Has no declared return type, so it returns Object holding 2 for filesystem type codes 10,
    ''' 30, 40 and 50, and 1 for all others.
    ''' </summary>
    Public Function GetRuleNumberForFileListConsolidation()
        'rule_number=1- 2 conditions must be fulfilled to earn the privilege to load files from the local disk
        'A) First fulfilled condition: "local disk is used as the filesystem" (user-option)
        '   1) the file is on the local disk (and this is the only allowed filesystem at this time)
        'rule_number=2- independent of rule_number=1: 
        '    2) the filesystem is configured in a way that a backup filesystem (any vendor) is used
        '       (also implies a force refresh) - this rule will not be tested for consistency yet:

        If Workspace_ActiveFilesystemType = 10 Or Workspace_ActiveFilesystemType = 30 _
          Or Workspace_ActiveFilesystemType = 50 _
          Or Workspace_ActiveFilesystemType = 40 Then
            Return 2
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' With an empty Filename, names come from the selection on the active tab. The All Files tab
    ''' gives a bare name in column 0 relative to the active directory, and the checked-out tab
    ''' gives a relative path in column 1, which is split into directory and name.
    ''' </summary>
    Public Sub CheckOut_Cancel(ByVal CheckForeignOwnedDocuments As Boolean, ByVal UpdateLists As Boolean,
                               ByVal Filename As String, ByVal relDirectoryName As String)
        Dim LocalWorkingdirectory As String
        Dim SelectedListViewField As Object
        Dim oj As System.Windows.Forms.ListView.SelectedListViewItemCollection = Nothing
        Dim NumberOfSelectedItems_helper As Integer = 0
        Dim ActiveTab_helper As Integer

        If form_caltator.TabControl_Files.SelectedTab.Name = "TabPageAllFiles" Then
            ActiveTab_helper = 1
            NumberOfSelectedItems_helper = form_caltator.LstFiles.SelectedItems.Count
            oj = form_caltator.LstFiles.SelectedItems
        ElseIf form_caltator.TabControl_Files.SelectedTab.Name = "TabPageFilesCheckedOut" Then
            ActiveTab_helper = 2
            NumberOfSelectedItems_helper = form_caltator.ListView_CheckOutDocuments.SelectedItems.Count
            oj = form_caltator.ListView_CheckOutDocuments.SelectedItems
        End If

        ' On any other tab oj stays Nothing and the count stays 0, so an empty Filename ends the
        ' call here before the loop could touch oj.
        If NumberOfSelectedItems_helper <= 0 And Trim(Filename) = String.Empty Then Exit Sub


        If Trim(Filename) = String.Empty Then

            For Each SelectedListViewField In oj
                If ActiveTab_helper = 1 Then
                    Filename = SelectedListViewField.subitems(0).text
                    relDirectoryName = code_base.GetActiveRelativePath()
                    LocalWorkingdirectory = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, relDirectoryName)
                Else
                    Filename = SelectedListViewField.subitems(1).text
                    relDirectoryName = Path.GetDirectoryName(Filename)
                    LocalWorkingdirectory = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, relDirectoryName)
                    Filename = Path.GetFileName(Filename)
                End If
                CheckOut_Cancel_Helper(relDirectoryName, Filename, CheckForeignOwnedDocuments)
            Next

        Else


            CheckOut_Cancel_Helper(relDirectoryName, Filename, CheckForeignOwnedDocuments)
        End If


        ' After looping over a selection, relDirectoryName holds the directory of the last
        ' selected item, so only that folder's file list is reloaded.
        If UpdateLists Then
            FillListOfCheckedOutDocuments(True)

            code_fileoperations.GetFiles(relDirectoryName, False)

        End If

    End Sub
    ''' <summary>
    ''' The non-forced flag removal runs before any ownership check. After that, a lock held by
    ''' another computer is removed only if the user confirms, and in that forced case the local
    ''' copy is not deleted because OKtoremove stays False. No lock, or a lock held by this
    ''' computer, deletes the local working copy, and the log entry is written on every path.
    ''' </summary>
    Private Sub CheckOut_Cancel_Helper(ByVal relDirectoryName As String, ByVal Filename As String, ByVal CheckForeignOwnedDocuments As Boolean)
        Dim relDocument As String
        Dim documentPathNameLocalCopy As String
        Dim LockedbyComputerMacId As String
        Dim OKtoremove As Boolean

        relDocument = System.IO.Path.Combine(relDirectoryName, Filename)

        documentPathNameLocalCopy = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, relDocument)

        CheckOutFlagFile_Remove(documentPathNameLocalCopy, False)

        OKtoremove = False
        If CheckForeignOwnedDocuments Then

            LockedbyComputerMacId = StatusFileCheckedOut(relDocument)
            If LockedbyComputerMacId IsNot Nothing Then
                If LockedbyComputerMacId <> UserLocalData.ThisComputerMACCPU Then
                    If System.Windows.Forms.MessageBox.Show(relDocument & vbCrLf & vbCrLf & _
                    "The Document is locked by another user. Would you like to remove the lock? " & vbCrLf & vbCrLf & _
                    "This would cancel the existing check-out and may result in loss of data.", "CaltaTor - Document check-out", _
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                        'Erase the lock
                        CheckOutFlagFile_Remove(Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, relDocument), True)
                        AuditTrailAddEvent("Blocked Document - Forced checkout-cancel ", "OK", relDocument)
                    Else
                        AuditTrailAddEvent("Document checkout cancel- blocked by another user", "FAILED", relDocument)
                    End If
                Else
                    OKtoremove = True

                End If
            Else
                OKtoremove = True

            End If
        Else
            OKtoremove = True
        End If
        If OKtoremove Then
            FAC.FileAccessController_FileDelete(documentPathNameLocalCopy, Workspace_Current_Index)
        End If

        LogFileAddEntry_main("check-out cancel", 1, relDocument, CStr(Workspace_Current_Index))

    End Sub

    ''' <summary>
    ''' If the exit preparation returns False, the workspace stays open and nothing is reset.
    ''' </summary>
    Public Sub Logout()

        If Not Workspace_Exit_AskAndPrepare(True) Then Exit Sub

        Workspace_Exit_DoIt(Workspace_Current_Index)

        ' Both flags are reset before the loop so that values left from the previous session
        ' cannot end it at once. The loop relies on the dialog setting one of them, and otherwise
        ' it reopens the dialog.
        ExitCaltaTor = False
        CPW_AllowAccess_Status = CPW_AllowAccess_Nothing

        Do
            logout_Dialogue()
        Loop Until CPW_AllowAccess_Status = CPW_AllowAccess_FullClient Or ExitCaltaTor

        If ExitCaltaTor Then

            'closing of CaltaTor
            CaltaTor_End()
        Else
            'start workspace with new user
            form_caltator.SuperTabControl1.SelectedTabIndex = 0
            form_caltator.SuperTabControl3.SelectedTabIndex = 0

        End If

    End Sub
    Private Sub logout_Dialogue()

        ' Focus is set before ShowDialog, which blocks until the password form closes.
        form_password_CPW.TextBox_Username.Focus()

        form_password_CPW.ShowDialog()

    End Sub
    ''' <summary>
    ''' Works only on a single selected file and needs permission 100 and a usable temp working
    ''' directory. A locked document is refused, so the temporary check-out done here cannot
    ''' override someone else's lock.
    ''' </summary>
    Public Sub DropToDesktop_Document()
        Dim relDocumentWithPath As String
        Dim Filename As String
        Dim relDirectoryName As String
        Dim node As System.Windows.Forms.TreeNode
        Dim updateLocalCopy As Boolean
        Dim LocalFilePath As String
        Dim FilenameDesktop As String
        Dim CheckoutVersion As Integer

        node = form_caltator.Tv1.SelectedNode
        relDirectoryName = ""
        Filename = ""

        If form_caltator.LstFiles.SelectedItems.Count > 1 Then
            'You can only open one file at a time
            Exit Sub
        End If

        If Not UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, CStr(100), True, False) Then Exit Sub


        If Not SetUpTemporaryWorkingDirectory(False, True) Then
            AuditTrailAddEvent("File drop to desktop", "Failed", "\temp not accessible")
            Exit Sub
        End If

        relDirectoryName = GetActiveRelativePath()
        Filename = GetActiveFilename()

        relDocumentWithPath = System.IO.Path.Combine(relDirectoryName, Filename)


        If Filename = String.Empty Then Exit Sub

        ' In Visual Basic string comparison Nothing equals String.Empty, so a document with no
        ' lock passes, while any lock value, including this computer's own, blocks the drop.
        If StatusFileCheckedOut(relDocumentWithPath) <> String.Empty Then

            MessageBox.Show("The Document is checked-out. Please check in first, then drop to desktop again.", "CaltaTor - Drop File to Desktop", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub

        End If


        '(I) Copy file to temp dir
        updateLocalCopy = CheckOutDocument(relDocumentWithPath, False, String.Empty, False, CheckoutVersion)
        If Not updateLocalCopy Then
            AuditTrailAddEvent("File drop to desktop", "Failed", relDocumentWithPath)
            Exit Sub
        End If

        FilenameDesktop = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory), Filename)
        LocalFilePath = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, relDocumentWithPath)

        ' If the user declines to overwrite, nothing is moved and the desktop file stays. The temp
        ' copy is still released and deleted below.
        If FAC.FileAccessController_FileExists(FilenameDesktop, True, Workspace_Current_Index) Then
            If MessageBox.Show("File exists on Desktop." & vbCrLf _
              & vbCrLf & Filename & vbCrLf & vbCrLf & "Would you like to overwrite?", _
              "CaltaTor - Drop File to Desktop", _
             MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                FAC.FileAccessController_FileDelete(FilenameDesktop, Workspace_Current_Index)

                FAC.FileAccessController_FileMove(LocalFilePath, FilenameDesktop, Workspace_Current_Index)

            End If
        Else
            FAC.FileAccessController_FileMove(LocalFilePath, FilenameDesktop, Workspace_Current_Index)
        End If

        'Now release the file - currently without commit to the workspace. Doing this is enough:
        CheckOutFlagFile_Remove(LocalFilePath, False)

        ' After a move this path is normally already gone. When the user declined to overwrite,
        ' this removes the copy that was left in place.
        FAC.FileAccessController_FileDelete(LocalFilePath, Workspace_Current_Index)

        ' Both lists are refreshed because the flag and the local copy were removed, and the
        ' document must show as not checked out again.
        FillListOfCheckedOutDocuments(True)

        'to refresh the view of not checked out files after deleting them
        code_fileoperations.GetFiles(relDirectoryName, False)

        AuditTrailAddEvent("Document Drop to Desktop", "OK", relDirectoryName)
        LogFileAddEntry_main("File drop to desktop", 1, relDocumentWithPath, CStr(Workspace_Current_Index))

    End Sub


End Module

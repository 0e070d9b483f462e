' Handles user actions on the main form: tree clicks, context-menu items, toolbar buttons, tab
' changes, timers, file-system watcher notifications and drag-and-drop targets. Most handlers do
' little work themselves. They wrap one call into shared modules such as Code_Base,
' Code_FileOperations, LicenseHandling or the user routines, and show status in the small
' information panel before and after the call. Text search runs through TimerTextSearch: a
' keystroke only enables the timer, and each tick runs FindFromTextBox when the trimmed,
' lower-cased text differs from the last search. Several workspace actions first require
' Workspace.Workspace_Current_Index to be above zero, and both watchers pass their events on to
' fsw1_handler or fsw2_handler.
Imports System.IO
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar
Imports System.Threading

Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

Partial Public Class Form_CaltaTor
    Inherits DevComponents.DotNetBar.Metro.MetroForm

#Region " Dim - to be displaced "
    ''' <summary>
    ''' Values start at 1, so a zero or default value of this type matches neither member.
    ''' </summary>
    Private Enum ItemType As Integer
        Directory = 1
        File = 2
    End Enum


#End Region

#Region " event driven helper functions "

    '--- commence helper events for FileOperations
    Private Sub Tv1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Tv1.MouseClick
        ' Only the right button opens the directory menu. Tv1_MouseDown runs before this click
        ' event and has already selected the node under the pointer, so the menu appears with that
        ' node selected.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu is shown at the click point, which is already relative to Tv1.
            ContextMenuStrip_Directory.Show(Tv1, e.X, e.Y)
        End If
    End Sub

    Private Sub RenameToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RenameToolStripMenuItem.Click
        Code_FileOperations.FileRename()
        Form_InformationPanelSmall.InfoMiniPanel("Rename", "OK", False, True, True, True, True) ' info 
    End Sub

    ''' <summary>
    ''' ContextMenu_CheckOut_Click below makes the same CheckOut_Cancel call with the same
    ''' arguments; the two differ only in the status text shown before and after.
    ''' </summary>
    Private Sub CheckOutCancelToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CheckOutCancelToolStripMenuItem.Click
        Form_InformationPanelSmall.InfoMiniPanel("Cancel Check-Out", "...", True, False, False, True, True) ' info 
        Code_Base.CheckOut_Cancel(True, True, String.Empty, String.Empty)
        Form_InformationPanelSmall.InfoMiniPanel("Cancel  Check-Out", "OK", True, True, True, True, True) ' info 
    End Sub

    Private Sub DesktopToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DesktopToolStripMenuItem.Click
        Form_InformationPanelSmall.InfoMiniPanel("Drop to Desktop", "", True, False, False, True, True) ' info 
        Code_Base.DropToDesktop_Document()
        Form_InformationPanelSmall.InfoMiniPanel("Drop to Desktop", "OK", True, True, False, True, True) ' info 
    End Sub

    ''' <summary>
    ''' A TreeView does not move its selection on a right-click by itself, so the node under the
    ''' pointer is selected here. A click on empty space returns Nothing and keeps the previous
    ''' selection.
    ''' </summary>
    Private Sub Tv1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Tv1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim selectedNode As TreeNode = Tv1.GetNodeAt(e.X, e.Y)
            If selectedNode IsNot Nothing Then Tv1.SelectedNode = selectedNode
        End If
    End Sub

    'context menu for file operations - END


#End Region

    ''' <summary>
    ''' Setting Enabled on a timer that is already running does not restart it, so the timer simply
    ''' keeps ticking. Each tick then decides whether a new search is needed.
    ''' </summary>
    Private Sub FileSearch_TextBox_TextChanged(sender As Object, e As System.EventArgs) Handles FileSearch_TextBox.TextChanged
        TimerTextSearch.Enabled = True
    End Sub

    Private Sub FileSearch_TextBox_Leave(sender As Object, e As System.EventArgs)
        TimerTextSearch.Enabled = False
    End Sub

    Private Sub FileSearch_TextBox_LostFocus(sender As Object, e As System.EventArgs)
        TimerTextSearch.Enabled = False
    End Sub


    ''' <summary>
    ''' The text is trimmed and lower-cased the same way as in FindFromTextBox, so the comparison
    ''' with AllowSearchFileTextLastSearch matches like with like. For example, after a search for
    ''' "rep", typing "Rep " still gives "rep", and no new search runs. The flag is cleared while
    ''' the search runs and set again afterwards.
    ''' </summary>
    Private Sub TimerTextSearch_Tick(sender As Object, e As System.EventArgs) Handles TimerTextSearch.Tick
        Dim buffer As String = Trim(FileSearch_TextBox.Text.ToLower())
        If GlobalVariables.AllowSearchFileText = True And GlobalVariables.AllowSearchFileTextLastSearch <> buffer Then
            GlobalVariables.AllowSearchFileText = False
            ' Old results and the active file text are cleared before searching, so hits from the
            ' previous text never mix with the new ones.
            LstFilesSearch.Items.Clear()
            ActiveDirectoryFile.Text = String.Empty
            FindFromTextBox()
            GlobalVariables.AllowSearchFileText = True
        End If
    End Sub
    ''' <summary>
    ''' Builds the search result list from the consolidated file list of the current rule. Matching
    ''' is a case-insensitive substring test: both sides are lower-cased, so "Budget" typed in the
    ''' box finds "Q3_BUDGET.xlsx". The trimmed text is always stored as the last search, even when
    ''' it is too short to search with.
    ''' </summary>
    Public Sub FindFromTextBox()
        Dim intCaltaTorRule As Integer = Code_Base.GetRuleNumberForFileListConsolidation()
        Dim DocumentList() As String
        Dim FilteredDocs() As String
        Dim matchstring = Trim(FileSearch_TextBox.Text.ToLower())

        ' The full list is fetched before the length check, so it is built even when the typed
        ' text is too short to produce matches.
        DocumentList = Code_Base.ConsolidatedFileList(intCaltaTorRule, True, "", False, "*", False)
        ' Fewer than two characters gives no matches. The length is taken from the trimmed match
        ' string, so " a" does not pass this check.
        If matchstring.Length >= 2 Then
            If Not (IsNothing(DocumentList)) Then
                If DocumentList.Length > 0 Then
                    ' Array.FindAll returns an empty array when nothing matches, so the Length
                    ' test that follows is what stops an empty result.
                    FilteredDocs = Array.FindAll(DocumentList, Function(s) s.ToLower().Contains(matchstring))
                    If Not (IsNothing(FilteredDocs)) Then
                        If FilteredDocs.Length > 0 Then
                            ' The list is disabled while items are added and enabled again
                            ' afterwards. Blank or whitespace-only entries are skipped.
                            LstFilesSearch.Enabled = False
                            For Each strDoc In FilteredDocs
                                If Trim(strDoc) <> String.Empty Then
                                    LstFilesSearch.Items.Add(strDoc)
                                End If
                            Next
                            LstFilesSearch.Enabled = True
                        End If
                    End If
                End If
            End If
        End If

        ' This tests the untrimmed text length, so only a truly empty box counts here; a box
        ' holding only spaces does not. When the box is emptied after a non-empty search, the
        ' folder view is refreshed to restore it.
        If Trim(FileSearch_TextBox.Text.Length) = 0 Then
            If GlobalVariables.AllowSearchFileTextLastSearch.Length > 0 Then ' We had modified it, set to original
                Code_FileOperations.ForceFolderUpdate(Nothing)
            End If
        End If

        ' Storing the match string even when it is shorter than two characters stops the timer
        ' from repeating the same attempt on every tick.
        GlobalVariables.AllowSearchFileTextLastSearch = matchstring
    End Sub

    ''' <summary>
    ''' If several items are selected, the last one in the loop wins. With no selection, an empty
    ''' string is passed to TreeZoom_File.
    ''' </summary>
    Private Sub LstFilesSearch_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LstFilesSearch.MouseDoubleClick
        Dim strFilename As String = String.Empty
        Dim itmInfo As New ListViewItem
        For Each itmInfo In LstFilesSearch.SelectedItems
            strFilename = itmInfo.Text
        Next
        Code_FileOperations.TreeZoom_File(strFilename)
    End Sub

    ''' <summary>
    ''' The panel shows the check-in status before the call and "done" after it returns.
    ''' </summary>
    Private Sub ContextMenu_CheckIn_Click(sender As System.Object, e As System.EventArgs) Handles ContextMenu_CheckIn.Click
        Form_InformationPanelSmall.InfoMiniPanel("File Check-In", "", True, False, False, True, True) ' info 
        Code_Base.CheckInDocument()
        Form_InformationPanelSmall.InfoMiniPanel("File Check-In", "done", True, True, False, True, True) ' info 
    End Sub

    Private Sub ContextMenu_CheckOut_Click(sender As System.Object, e As System.EventArgs) Handles ContextMenu_CheckOut.Click
        Form_InformationPanelSmall.InfoMiniPanel("Cancel Check-Out", "", True, False, False, True, True) ' info 
        Code_Base.CheckOut_Cancel(True, True, String.Empty, String.Empty)
        Form_InformationPanelSmall.InfoMiniPanel("Cancel  Check-Out", "done", True, True, True, True, True) ' info 
    End Sub

    ''' <summary>
    ''' An index of zero or less means no workspace is loaded, as the message in
    ''' analyze_Button_Click shows. This handler and Reconnect_Button_Click simply return in that
    ''' case, without a message.
    ''' </summary>
    Private Sub UpdateStats_Click(sender As System.Object, e As System.EventArgs) Handles UpdateStats.Click
        If Workspace.Workspace_Current_Index <= 0 Then Exit Sub
        Code_FileOperations.GetSetCaltaTorDriveStatistics(True, False)
    End Sub

    Private Sub Reconnect_Button_Click(sender As System.Object, e As System.EventArgs) Handles Reconnect_Button.Click
        If Workspace.Workspace_Current_Index <= 0 Then Exit Sub
        SFTP_File.SFTP_reconnect()
    End Sub

    ''' <summary>
    ''' Without a workspace, the failure is written to the audit trail before returning. The
    ''' permission check with level 100 must pass as well. Consistency_Autorepair is set before the
    ''' modal dialog opens; AnalyzeRepair_Button_Click differs only by setting it to True.
    ''' </summary>
    Private Sub analyze_Button_Click(sender As System.Object, e As System.EventArgs) Handles analyze_Button.Click
        If Workspace.Workspace_Current_Index <= 0 Then
            MsgBox("First load a workspace.")
            Code_Base.AuditTrailAddEvent("Analyze Drives, no workspace active", "Failed", "")
            Exit Sub
        End If
        If Not UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, 100, True, False) Then Exit Sub
        Consistency_Autorepair = False
        Form_Consistency_Check.ShowDialog()
    End Sub


    Private Sub AnalyzeRepair_Button_Click(sender As System.Object, e As System.EventArgs) Handles AnalyzeRepair_Button.Click
        If Workspace.Workspace_Current_Index <= 0 Then
            MsgBox("First load a workspace.")
            Code_Base.AuditTrailAddEvent("Analyze Drives, no workspace active", "Failed", "")
            Exit Sub
        End If
        If Not UserPermissions_helper_confirmpermission(UserIdentityRecord.LocalUser, 100, True, False) Then Exit Sub
        Consistency_Autorepair = True
        Form_Consistency_Check.ShowDialog()
    End Sub

    ''' <summary>
    ''' The backup runs between two panel updates, so the panel stays up for the whole call.
    ''' </summary>
    Private Sub Backup_Button_Click(sender As System.Object, e As System.EventArgs) Handles Backup_Button.Click
        Form_InformationPanelSmall.InfoMiniPanel("Backup", "Talking", True, False, False, True, True) ' info 
        Code_Base.Backup()
        Form_InformationPanelSmall.InfoMiniPanel("Backup", "OK", True, True, False, True, True) ' info 
    End Sub

    ''' <summary>
    ''' Reloads the user list for the current workspace. The same call runs when the user tab opens
    ''' and after a successful delete.
    ''' </summary>
    Private Sub UserRefreshButton_Click(sender As System.Object, e As System.EventArgs) Handles UserRefreshButton.Click
        Form_InformationPanelSmall.InfoMiniPanel("User Verification", "", True, False, False, True, True) ' info 
        UserGetList(False, Workspace.Workspace_Current_Index)
        Form_InformationPanelSmall.InfoMiniPanel("User Verification", "OK", False, True, True, True, True)
    End Sub


    ''' <summary>
    ''' Both watcher actions run on each tick, in the order 1 then 2.
    ''' </summary>
    Private Sub Timer_Search_Tick(sender As System.Object, e As System.EventArgs) Handles Timer_Search.Tick
        FSW1_Action()
        FSW2_Action()

    End Sub

 
    Private Sub LicenseButton_Click(sender As System.Object, e As System.EventArgs) Handles LicenseButton.Click
        LicenseHandling.License_Active(True)
    End Sub

    ''' <summary>
    ''' Generates a free personal-use license. Button1, Button2 and Button6 below do the same for
    ''' the other editions, with the same two flags.
    ''' </summary>
    Private Sub GenerateLicense_free_Button_Click(sender As System.Object, e As System.EventArgs) Handles GenerateLicense_free_Button.Click
        LicenseHandling.LicenseGenerate(CaltaTor_Version.Free_for_personal_use, False, True)

    End Sub
    Private Sub Password_Button_Click(sender As System.Object, e As System.EventArgs) Handles Password_Button.Click
        Form_Password_CPW_change.ShowDialog()
    End Sub

    Private Sub SaveSecuritySettings_Click(sender As System.Object, e As System.EventArgs) Handles SaveSecuritySettings.Click
        Code_Base.SaveSetup()
    End Sub

#Region " FILE watcher events "

    ''' <summary>
    ''' Each event passes only the full path and change type on. For Renamed, FullPath is the new
    ''' name, and the old path is not passed along.
    ''' </summary>
    Private Sub FileSystemWatcher1_Renamed(sender As System.Object, e As System.IO.RenamedEventArgs) Handles FileSystemWatcher1.Renamed
        fsw1_handler(e.FullPath, e.ChangeType)
    End Sub

    Private Sub FileSystemWatcher1_Changed(sender As System.Object, e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
        fsw1_handler(e.FullPath, e.ChangeType)
    End Sub

    Private Sub FileSystemWatcher1_Created(sender As System.Object, e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Created
        fsw1_handler(e.FullPath, e.ChangeType)
    End Sub

    Private Sub FileSystemWatcher1_Deleted(sender As System.Object, e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Deleted
        fsw1_handler(e.FullPath, e.ChangeType)
    End Sub

    Private Sub FileSystemWatcher1_Disposed(sender As System.Object, e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Disposed
        fsw1_handler(e.FullPath, e.ChangeType)
    End Sub

    '--- --- ---
    Private Sub FileSystemWatcher2_Changed(sender As System.Object, e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher2.Changed
        ' The second watcher passes its changed, created, deleted and renamed events to
        ' fsw2_handler in the same way as the first.
        fsw2_handler(e.FullPath, e.ChangeType)
    End Sub

    Private Sub FileSystemWatcher2_Created(sender As System.Object, e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher2.Created
        fsw2_handler(e.FullPath, e.ChangeType)
    End Sub

    Private Sub FileSystemWatcher2_Deleted(sender As System.Object, e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher2.Deleted
        fsw2_handler(e.FullPath, e.ChangeType)
    End Sub

    Private Sub FileSystemWatcher2_Renamed(sender As System.Object, e As System.IO.RenamedEventArgs) Handles FileSystemWatcher2.Renamed
        fsw2_handler(e.FullPath, e.ChangeType)
    End Sub

#End Region

    ''' <summary>
    ''' Workspace_Action is set before the dialog opens so the setup form runs in edit mode.
    ''' Button_Setup_Click uses CreateNew instead.
    ''' </summary>
    Private Sub workspace_edit_Button_Click(sender As System.Object, e As System.EventArgs) Handles workspace_edit_Button.Click
        Workspace.Workspace_Action = WorkspaceAction.Edit
        Form_Setup_Workspace.ShowDialog()
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click

    End Sub

    ''' <summary>
    ''' Choosing tab 2 moves the selection to tab 4 and then logs out. Choosing tab 5 opens the web
    ''' page and moves back to the previous tab. MainTabLastHitIndex is written last, so it holds
    ''' the tab the user ends on. For example, from tab 1, clicking tab 5 opens the page, and both
    ''' the selection and the stored index end at 1.
    ''' </summary>
    Private Sub SuperTabControl1_SelectedTabChanged(sender As System.Object, e As DevComponents.DotNetBar.SuperTabStripSelectedTabChangedEventArgs) Handles SuperTabControl1.SelectedTabChanged
        ' 2 login
        ' 5 web
        If SuperTabControl1.SelectedTabIndex = 2 Then
            SuperTabControl1.SelectedTabIndex = 4
            Logout()
        End If
        If SuperTabControl1.SelectedTabIndex = 5 Then
            OpenWithSystem("http://www.vendor.example")
            SuperTabControl1.SelectedTabIndex = MainTabLastHitIndex
        End If
        MainTabLastHitIndex = SuperTabControl1.SelectedTabIndex
    End Sub

    Private Sub Button_Setup_Click(sender As System.Object, e As System.EventArgs) Handles Button_Setup.Click
        Workspace.Workspace_Action = WorkspaceAction.CreateNew
        Form_Setup_Workspace.ShowDialog()
    End Sub

    ''' <summary>
    ''' The final panel call passes empty texts.
    ''' </summary>
    Private Sub Directory_Delete_ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Directory_Delete_ToolStripMenuItem.Click
        Form_InformationPanelSmall.InfoMiniPanel("Remove Directory", "", True, False, False, True, True) ' info 
        Code_Base.RemoveDirectoryFromCaltaTor()
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True) ' info 
    End Sub


    ''' <summary>
    ''' The path comes from the active-file text box, not from the tree selection. The history
    ''' dialog opens only when DocumentHistoryFill returns True, and the panel is closed in either
    ''' case.
    ''' </summary>
    Private Sub FileHistory_ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FileHistory_ToolStripMenuItem.Click
        ' "file history" context menu item
        Dim ActiveFileFullPath As String
        ActiveFileFullPath = ActiveDirectoryFile.Text.ToString
        If DocumentHistoryFill(ActiveFileFullPath) Then Form_FileHistory.ShowDialog()

        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, True, False, False) ' closing infopanel
    End Sub

#Region " keycode for setup licensing testing "

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        LicenseGenerate(CaltaTor_Version.Basic, False, True)
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        LicenseGenerate(CaltaTor_Version.Professional, False, True)

    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        LicenseGenerate(CaltaTor_Version.Enterprise, False, True)
    End Sub

#End Region

    ''' <summary>
    ''' The panel shows "Adding Folder" while AddFolder_Entry runs and is cleared with empty texts
    ''' afterwards.
    ''' </summary>
    Private Sub AddFolder_Click(sender As System.Object, e As System.EventArgs) Handles AddFolder.Click
        Form_InformationPanelSmall.InfoMiniPanel("Adding Folder", "", True, False, False, True, True) ' info 
        Code_FileOperations.AddFolder_Entry(True, Nothing, False)
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True) ' info 
    End Sub

#Region " Diffie Hellmann key exchange "

    ''' <summary>
    ''' The three exchange steps must run in this order. The value from step 1 is given to step 2,
    ''' and Pl, which starts empty, is passed to step 2 and then to step 3.
    ''' </summary>
    Private Sub GetKey_Click(sender As System.Object, e As System.EventArgs) Handles GetKey.Click
        '------------------------------------------------------
        ' ---- just testing the exchange code
        '------------------------------------------------------
        Dim p As Long
        Dim Pl As String = String.Empty

        p = ExchangePrivateFileKey_User_Step1()
        ExchangePrivateFileKey_Admin_Step2(p, "xxx", Pl)
        ExchangePrivateFileKey_User_Step3(Pl, "xxx")

    End Sub
#End Region

#Region " User permissions and user information operations "
    ''' <summary>
    ''' Only the first selected user is edited. With no selection, nothing happens.
    ''' </summary>
    Private Sub UserPrivilegesButton_Click(sender As System.Object, e As System.EventArgs) Handles UserPrivilegesButton.Click
        If Me.UserListView.SelectedItems.Count > 0 Then
            ' The user key is read from the selected item's Tag, not from its displayed text.
            Dim itemindex As Integer = Me.UserListView.SelectedItems(0).Index
            Dim strUserCheck As String = Me.UserListView.Items(itemindex).Tag
            UserPermissionsEdit(strUserCheck)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Exports the log file through LogfileExport; nothing else happens on this click.
    ''' </summary>
    Private Sub Audit_Export_Button_Click(sender As System.Object, e As System.EventArgs) Handles Audit_Export_Button.Click
        LogfileExport()
    End Sub

    ''' <summary>
    ''' Sync is started for the current workspace index; this handler makes no check of the index
    ''' first.
    ''' </summary>
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        ' button 7 is the sync all files to the remote counterpart, (another machine)
        Thread_Sync(Workspace_Current_Index)
    End Sub

    ''' <summary>
    ''' Copies slots 1 to 3 of Sync_message_storage into the labels on each tick; slot 0 is not
    ''' shown. Update forces an immediate repaint of each label, so the labels change only when the
    ''' timer ticks.
    ''' </summary>
    Private Sub Sync_Timer_Tick(sender As System.Object, e As System.EventArgs) Handles Sync_Timer.Tick
        Sync_message_storage1_Label.Text = Sync_message_storage(1)
        Sync_message_storage1_Label.Update()
        Sync_message_storage2_Label.Text = Sync_message_storage(2)
        Sync_message_storage2_Label.Update()
        Sync_message_storage3_Label.Text = Sync_message_storage(3)
        Sync_message_storage3_Label.Update()
    End Sub

    ''' <summary>
    ''' Removing the workspace goes through Workspace_remove, with no confirmation in this handler.
    ''' </summary>
    Private Sub Workspace_stop_Button_Click(sender As System.Object, e As System.EventArgs) Handles Workspace_stop_Button.Click
        Workspace_remove()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        OpenWithSystem("http://www.vendor.example")
    End Sub

    Private Sub CaltaTor_LinkLabel_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles CaltaTor_LinkLabel.LinkClicked
        OpenWithSystem("http://www.vendor.example")
    End Sub

    ''' <summary>
    ''' All user settings go back to their defaults before the application restarts.
    ''' </summary>
    Private Sub resetrestart_Click(sender As System.Object, e As System.EventArgs) Handles resetrestart.Click ' toolstrip on lower left
        My.Settings.Reset()
        Application.Restart()
    End Sub

    ''' <summary>
    ''' Replaces the in-memory computer ID with a random string of 20 characters.
    ''' </summary>
    Private Sub ChangeIDtemporarilyForTests_Button_Click(sender As System.Object, e As System.EventArgs) Handles ChangeIDtemporarilyForTests_Button.Click
        ' generate a random string and thus change the computer id
        Dim length As Integer = 20
        Dim DoFill As Boolean = False
        UserLocalData.ThisComputerMACCPU = GenerateRandomString(length, DoFill)
    End Sub


#Region " Nuke File Drag o Drop icon function "
    ' the user will drag and drop a file onto this area to crush the file with DOD enh. standards.
    ' the picturebox has ALLOW DRAG DROP and FILE.
    ' so as to drop multiple files
    Private Sub PictureBox_NukeFile_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles PictureBox_NukeFile.DragDrop
        ' The dropped file list is turned into a string array, and FilesNuke is called only when
        ' at least one path was dropped.
        Dim data As DataObject = TryCast(e.Data, DataObject)
        Dim arrFilelist() As String
        Dim boolSuccess As Boolean
        arrFilelist = (From chFile As String In data.GetFileDropList()).ToArray()
        If arrFilelist.Length > 0 Then
            FilesNuke(arrFilelist, True, False, boolSuccess)
        End If
    End Sub

    ''' <summary>
    ''' The copy effect is set only when the drag carries a file list. Other data leaves the effect
    ''' unset here, so this handler does not offer the drop.
    ''' </summary>
    Private Sub PictureBox_NukeFile_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles PictureBox_NukeFile.DragOver
        Dim data As DataObject = TryCast(e.Data, DataObject)

        If (Not (data) Is Nothing) AndAlso data.ContainsFileDropList() Then
            e.Effect = DragDropEffects.Copy
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Exactly one dropped path is accepted; dropping two files shows "Drop 1 file only." A
    ''' directory is detected from its attributes and refused. For a file, the MD5 is shown and
    ''' placed on the clipboard with copy set to False, so it is not kept after the application
    ''' exits.
    ''' </summary>
    Private Sub PictureBoxMD5_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles PictureBoxMD5.DragDrop
        Dim data As DataObject = TryCast(e.Data, DataObject)
        Dim arrFilelist() As String
        Dim strFilename As String
        Dim strMD5 As String

        arrFilelist = (From chFile As String In data.GetFileDropList()).ToArray()
        If arrFilelist.Length = 1 Then
            strFilename = arrFilelist(0)
            If (System.IO.File.GetAttributes(strFilename) And FileAttributes.Directory) = FileAttributes.Directory Then
                MessageBox.Show("Drop files only.", "CaltaTor - MD5", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                strMD5 = Code_Password._Password_Generate_Helper_GetMD5FromFile(strFilename)
                Clipboard.SetDataObject(strMD5, False)
                MessageBox.Show("MD5 = " + strMD5 + vbCrLf + vbCrLf + "MD5 key has been copied to the clipboard", "CaltaTor - MD5", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Else
            MessageBox.Show("Drop 1 file only.", "CaltaTor - MD5", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' As with the nuke target, the copy effect is offered only for file drops.
    ''' </summary>
    Private Sub PictureBoxMD5_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles PictureBoxMD5.DragOver
        Dim data As DataObject = TryCast(e.Data, DataObject)

        If (Not (data) Is Nothing) AndAlso data.ContainsFileDropList() Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub Offload_ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Offload_ToolStripMenuItem.Click
        OffloadFilestoWWW()
    End Sub

    ''' <summary>
    ''' The user key comes from the selected item's Tag. The list is reloaded only when UserDelete
    ''' reports success.
    ''' </summary>
    Private Sub DeleteUser_Button_Click(sender As System.Object, e As System.EventArgs) Handles DeleteUser_Button.Click
        If Me.UserListView.SelectedItems.Count > 0 Then
            Dim itemindex As Integer = Me.UserListView.SelectedItems(0).Index
            Dim strUserCheck As String = Me.UserListView.Items(itemindex).Tag
            Dim retval As Boolean
            retval = UserDelete(strUserCheck, False)
            If retval = True Then
                UserGetList(False, Workspace.Workspace_Current_Index)
            End If
        End If
    End Sub

    Private Sub ReestablisAdmin_Button_Click(sender As System.Object, e As System.EventArgs) Handles ReestablisAdmin_Button.Click
        Admin_Reestablish()
    End Sub

    ''' <summary>
    ''' Each time the user pane, tab index 3, is chosen, the list is reloaded for the current
    ''' workspace.
    ''' </summary>
    Private Sub SuperTabControl3_SelectedTabChanged(sender As System.Object, e As DevComponents.DotNetBar.SuperTabStripSelectedTabChangedEventArgs) Handles SuperTabControl3.SelectedTabChanged
        If SuperTabControl3.SelectedTabIndex = 3 Then ' 3 = userpane.
            UserGetList(False, Workspace.Workspace_Current_Index)
        End If
    End Sub

    Private Sub DropFolderToDesktop_Click(sender As System.Object, e As System.EventArgs) Handles DropFolderToDesktop.Click
        Form_InformationPanelSmall.InfoMiniPanel("Drop Folder to Desktop", "", True, False, False, True, True) ' info 
        Code_Base.DropToDesktop_Directory()
        Form_InformationPanelSmall.InfoMiniPanel("Drop Folder to Desktop", "OK", True, True, False, True, True) ' info 
    End Sub

    ''' <summary>
    ''' After the rename, the tree is rebuilt from its root node so it shows the new directory name.
    ''' </summary>
    Private Sub RenameDirectoryToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles RenameDirectoryToolStripMenuItem1.Click
        Form_InformationPanelSmall.InfoMiniPanel("Directory rename", "", True, False, False, True, True) ' info 
        Code_FileOperations.DirectoryRename()
        Code_FileOperations.GetFolders(Tv1.Nodes.Item(0))
        Form_InformationPanelSmall.InfoMiniPanel("Directory rename", "OK", True, True, False, True, True) ' info 

    End Sub

    ''' <summary>
    ''' The cut item calls DirectoryCopy, while the paste item below calls DirectoryMove.
    ''' </summary>
    Private Sub CutFolder_ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CutFolder_ToolStripMenuItem.Click
        Code_FileOperations.DirectoryCopy()
    End Sub

    Private Sub PasteFolder_ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PasteFolder_ToolStripMenuItem.Click
        Code_FileOperations.DirectoryMove()
    End Sub

End Class ' form end

' Connects the main form's window, folder tree, file list, checked-out list, workspace selector
' and context menus to the form's file and document operations. Most handlers follow one pattern:
' show a progress message in the small information panel, run one operation such as paste,
' check-in, check-out or consistency check, then show a completion message. Selecting a folder
' node loads its files, refreshes the details pane and points the file watcher at the active
' folder, while expanding a node fetches its subfolders. The shared flags AllowGetFiles,
' AllowGetFolder and AllowEvents gate selection handling, and the workspace combo box's Tag
' remembers the last selected index so that a reselection or a refused mount can be detected.
Imports System.IO ' for file open
Imports HttpUtility = System.Web.HttpUtility

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Linq
Imports System.Xml.Linq
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports System.Security.Cryptography
Imports CaltaTor.Form_InformationPanelSmall
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices



Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.Tree
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.Controls
Imports System.IO.Packaging
Imports DevComponents.DotNetBar.Metro

Imports KellermanSoftware.NetSFtpClient

Imports Microsoft.Win32

Partial Public Class Form_CaltaTor
    Inherits MetroForm


    ''' <summary>
    ''' Closing passes two gates in order. The workspace exit check runs first and can cancel on its
    ''' own. Only if it passes is the user asked to confirm. A refusal at either stage sets Cancel,
    ''' so the form stays open.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        ' When the workspace exit preparation returns False, closing is cancelled, and Exit Sub
        ' keeps the confirmation dialog from appearing afterwards.
        If Not Workspace_Exit_AskAndPrepare(True) Then
            e.Cancel = True
            Exit Sub
        End If

        ' Button2 makes No the default answer, so pressing Enter in the dialog keeps the
        ' application running.
        If MessageBox.Show("Would you like to Exit CaltaTor?", "Exit CaltaTor", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

            ' The current workspace is exited before CaltaTor_End, while the workspace index is
            ' still valid.
            Workspace_Exit_DoIt(Workspace_Current_Index)
            CaltaTor_End()
        Else
            e.Cancel = True
        End If

    End Sub
    ''' <summary>
    ''' All startup work is left to CaltaTor_Start, which runs when the Load event fires.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        CaltaTor_Start()

    End Sub

    ''' <summary>
    ''' Rebuilds Tv1 with a single root node captioned root_text. Its subfolders are not loaded
    ''' here; they are fetched later, when the node is first expanded.
    ''' </summary>
    Sub GetDrives(ByVal root_text As String)
        Tv1.Nodes.Clear()
        Dim RootNode As New TreeNode
        ' Root node. 
        With RootNode
            .ImageIndex = 0
            .SelectedImageIndex = 0
            .Text = root_text
            ' This placeholder child makes the tree draw an expander for the root, so
            ' Tv1_BeforeExpand is raised and can fetch the real subfolders.
            .Nodes.Add(String.Empty)
            ' An empty Tag, unlike Nothing, passes the Tag check in Tv1_AfterSelect, so selecting
            ' the root loads files for an empty relative path.
            .Tag = String.Empty
        End With
        Tv1.Nodes.Add(RootNode)
    End Sub

    ''' <summary>
    ''' A node whose Tag is not Nothing is treated as a relative folder: its files are loaded, the
    ''' details pane is refreshed and the info panel is cleared. The file watcher is then retargeted
    ''' for every selection, whatever the node's Tag.
    ''' </summary>
    Private Sub Tv1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Tv1.AfterSelect
        Dim path As String

        If e.Node Is Nothing Then Exit Sub

        If Not e.Node.Tag Is Nothing Then
            GetFiles(CStr(e.Node.Tag), False)
            DocumentDetailsShow(False, True, True)

            ' Any exception from clearing the panel is swallowed, so a display failure cannot
            ' prevent the file watcher update below.
            Try
                Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)

            Catch ex As Exception

            End Try

        End If


        ' The watcher path comes from ActiveDirectoryFile rather than from e.Node.Tag.
        path = Me.ActiveDirectoryFile.Text

        ' ActiveDirectoryFile.Text holds the active folder relative to CaltaTorDirectory1. If that
        ' text were a rooted path, Path.Combine would return it unchanged.
        path = System.IO.Path.Combine(CaltaTorDirectory1, path)
        FileWatcher1SetDirectory(path)

    End Sub
    ''' <summary>
    ''' Subfolders are loaded lazily by GetFolders just before the node opens, with a fetching
    ''' message shown in the panel for the duration of the call.
    ''' </summary>
    Private Sub Tv1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Tv1.BeforeExpand
        Form_InformationPanelSmall.InfoMiniPanel("Fetching Folders", "...", True, False, False, True, False)
        Code_FileOperations.GetFolders(e.Node)
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, False)
    End Sub
    ''' <summary>
    ''' Either flag set to False vetoes the selection change, so AfterSelect and its GetFiles call
    ''' do not run. The two checks are independent, so when both flags are False two audit entries
    ''' are written.
    ''' </summary>
    Private Sub Tv1_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Tv1.BeforeSelect
        If AllowGetFiles = False Then
            e.Cancel = True
            AuditTrailAddEvent("Folder refresh", "OK", "GetFiles caught")
        End If
        If AllowGetFolder = False Then
            e.Cancel = True
            AuditTrailAddEvent("Folder refresh", "OK", "GetFoldery caught")
        End If
    End Sub
    ''' <summary>
    ''' Clicking the tree while no workspace is selected (SelectedIndex -1) starts a mount with an
    ''' empty name. Cancel and Forced are passed to the call, but their values are not read
    ''' afterwards.
    ''' </summary>
    Private Sub Tv1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tv1.Click

        Dim Cancel As Boolean
        Dim Forced As Boolean


        If Workspace_ComboBox.SelectedIndex = -1 Then
            Code_FileOperations.Workspace_Mount("", "", False, True, True, String.Empty, Cancel, False, True, Forced)
        End If

    End Sub
    ''' <summary>
    ''' Files dropped on the tree are handed on with True as the second argument. The file list
    ''' passes False for the same call, so DragDropHandle can tell the two drop targets apart.
    ''' </summary>
    Private Sub Tv1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Tv1.DragDrop
        Dim test As DataObject, DroppedFiles() As String

        test = TryCast(e.Data, DataObject)
        ' GetFileDropList returns a StringCollection; Cast and ToArray turn it into a String array
        ' of full paths.
        DroppedFiles = test.GetFileDropList.Cast(Of String).ToArray

        If DroppedFiles.Length > 0 Then
            Dim FirstFile As String = DroppedFiles(0)

            DragDropHandle(DroppedFiles, True)
        End If

    End Sub
    ''' <summary>
    ''' While a drag moves over the tree, the node under the pointer is selected and Copy is allowed
    ''' only when a node is actually there. Selecting the node raises BeforeSelect and AfterSelect,
    ''' so the file list follows the pointer, and the drop then targets that folder.
    ''' </summary>
    Private Sub Tv1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Tv1.DragOver
        Dim TargetPoint As Point
        Dim TargetNode As TreeNode

        TargetPoint = New Point(e.X, e.Y)
        ' DragEventArgs gives screen coordinates, but GetNodeAt expects client coordinates of Tv1.
        TargetPoint = Tv1.PointToClient(TargetPoint)
        TargetNode = Tv1.GetNodeAt(TargetPoint)

        If Not TargetNode Is Nothing Then
            e.Effect = DragDropEffects.Copy
            Tv1.SelectedNode = TargetNode
        End If

    End Sub

    ''' <summary>
    ''' Handles tree keys: Ctrl+V pastes and reloads the file list, F2 renames the folder, Delete
    ''' removes it, and Enter forces a folder update. Each test is independent, and every key
    ''' release stamps LastKeyHitDateTime.
    ''' </summary>
    Private Sub Tv1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Tv1.KeyUp

        Dim Path As String

        ' The path is read before the paste, so GetFiles reloads the folder that was active when
        ' the key was released.
        Path = Me.ActiveDirectoryFile.Text

        ' Comparing Modifiers to Keys.Control requires Control alone, so Ctrl+Shift+V does not
        ' paste.
        If (e.KeyCode.ToString() = "V" Or e.KeyCode.ToString() = "v") AndAlso e.Modifiers = Keys.Control Then
            Form_InformationPanelSmall.InfoMiniPanel("File Paste", "", True, False, False, True, True)
            FilePasteWrapper(String.Empty, Workspace_Current_Index)
            GetFiles(Path, True)
            Form_InformationPanelSmall.InfoMiniPanel("File Paste", "OK", True, True, False, True, True)

        End If

        If e.KeyCode = Keys.F2 Then
            Form_InformationPanelSmall.InfoMiniPanel("Directory rename", "", True, False, False, True, True)
            DirectoryRename()
            Form_InformationPanelSmall.InfoMiniPanel("Directory rename", "Done", True, True, False, True, True)
        End If

        If e.KeyCode = Keys.Delete Then

            Form_InformationPanelSmall.InfoMiniPanel("Removing Directory", "...", True, False, False, True, True)
            RemoveDirectoryFromCaltaTor()
            Form_InformationPanelSmall.InfoMiniPanel("Removing Directory", "OK", True, True, False, True, True)
        End If

        If e.KeyCode = Keys.Return Then
            ForceFolderUpdate(Nothing)
        End If

        LastKeyHitDateTime = Now

    End Sub

    ''' <summary>
    ''' Double-clicking checks out the active file, located through its relative path. FileLocked is
    ''' passed to the call but is not read afterwards.
    ''' </summary>
    Private Sub LstFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstFiles.DoubleClick
        Dim RelativePath As String
        Dim FileLocked As Integer
        If LstFiles.SelectedItems.Count > 0 Then
            Form_InformationPanelSmall.InfoMiniPanel("File Check-Out", "...", True, False, False, True, True)
            RelativePath = GetActiveRelativePathFile()

            Code_Base.CheckOutDocument(RelativePath, False, String.Empty, True, FileLocked)
            Form_InformationPanelSmall.InfoMiniPanel("File Check-Out", "OK", True, True, False, True, True)

        End If

    End Sub
    Private Sub LstFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LstFiles.DragDrop
        Dim test As DataObject, DroppedFiles() As String

        test = TryCast(e.Data, DataObject)
        DroppedFiles = test.GetFileDropList.Cast(Of String).ToArray

        If DroppedFiles.Length > 0 Then
            Dim FirstFile As String = DroppedFiles(0)
            DragDropHandle(DroppedFiles, False)
        End If

    End Sub
    ''' <summary>
    ''' Copy is offered only when the drag carries a file drop list. Otherwise Effect keeps its
    ''' default and the list refuses the drop.
    ''' </summary>
    Private Sub LstFiles_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LstFiles.DragOver
        Dim test As DataObject

        test = TryCast(e.Data, DataObject)

        If Not test Is Nothing AndAlso test.ContainsFileDropList Then
            e.Effect = DragDropEffects.Copy
        End If

    End Sub
    ''' <summary>
    ''' Keyboard dispatcher for the file list. Ctrl+V is tested before the empty-list check, so
    ''' pasting into an empty folder works. Paste still needs a selected tree node and a non-empty
    ''' FileCopyPasteMemory. Every other shortcut requires at least one list item.
    ''' </summary>
    Private Sub LstFiles_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LstFiles.KeyUp

        Dim Path As String
        Dim i As Integer
        Dim TempString As String
        Dim TargetNode As TreeNode
        Dim FileLocked As Integer
        Dim MetaFileMoved As Boolean

        If (e.KeyCode.ToString() = "V" Or e.KeyCode.ToString() = "v") AndAlso e.Modifiers = Keys.Control Then

            TargetNode = Tv1.SelectedNode

            If IsNothing(TargetNode) Then
                Exit Sub
            End If

            ' The relative folder path is captured here so that GetFiles can reload the same
            ' folder after the paste.
            Path = GetActiveRelativePath()

            If FileCopyPasteMemory <> "" Then
                Form_InformationPanelSmall.InfoMiniPanel("Pasting File(s)", "...", True, False, False, True, True)
                FilePasteWrapper(String.Empty, Workspace_Current_Index)
                GetFiles(Path, True)
                Form_InformationPanelSmall.InfoMiniPanel("Pasting File(s)", "OK", True, True, False, True, True)
            Else
                ' With nothing in the copy memory the handler returns, so LastKeyHitDateTime is
                ' left unchanged for this key.
                Exit Sub
            End If
        End If


        ' An empty list also returns before LastKeyHitDateTime is stamped.
        If LstFiles.Items.Count <= 0 Then Exit Sub

        If (e.KeyCode.ToString() = "A" Or e.KeyCode.ToString() = "a") AndAlso e.Modifiers = Keys.Control Then

            ' Turning AllowEvents off silences LstFiles_SelectedIndexChanged while items are
            ' selected one by one. Without it, the selection handler would run once per item;
            ' instead LstFilesSelectionChanged is called once after the loop.
            AllowEvents = False

            ' The active folder text is refreshed before selecting all, so the follow-up selection
            ' and details calls see the current folder.
            Me.ActiveDirectoryFile.Text = GetActiveRelativePath()

            For i = 0 To Me.LstFiles.Items.Count - 1

                Me.LstFiles.Items.Item(i).Selected = True

            Next

            LstFilesSelectionChanged()
            DocumentDetailsShow(False, True, True)

            ' Events must be turned back on here, or later clicks in the list would no longer
            ' reach LstFilesSelectionChanged.
            AllowEvents = True

        End If

        If (e.KeyCode.ToString() = "C" Or e.KeyCode.ToString() = "c") AndAlso e.Modifiers = Keys.Control Then
            FileCopy()
        End If

        If e.KeyCode = Keys.Delete Then
            Form_InformationPanelSmall.InfoMiniPanel("Deleting File", "...", True, False, False, True, True)
            RemoveFilesFromCaltaTor(True, String.Empty, False)
            Form_InformationPanelSmall.InfoMiniPanel("Deleting File", "OK", True, True, False, True, True)
        End If


        ' The Renaming message appears only after FileRename returns, with different panel flags
        ' from the other shortcuts.
        If e.KeyCode = Keys.F2 Then
            FileRename()
            Form_InformationPanelSmall.InfoMiniPanel("Renaming", "OK", False, True, True, True, True)
        End If

        If (e.KeyCode.ToString() = "I" Or e.KeyCode.ToString() = "i") AndAlso e.Modifiers = Keys.Control Then
            Form_InformationPanelSmall.InfoMiniPanel("File Check-In", "...", True, False, False, True, True)
            CheckInDocument()
            Form_InformationPanelSmall.InfoMiniPanel("File Check-In", "OK", True, True, False, True, True)

        End If

        If (e.KeyCode.ToString() = "O" Or e.KeyCode.ToString() = "o") AndAlso e.Modifiers = Keys.Control Then
            Form_InformationPanelSmall.InfoMiniPanel("File Check-Out", "...", True, False, False, True, True)
            TempString = GetActiveRelativePathFile()
            Code_Base.CheckOutDocument(TempString, False, String.Empty, True, FileLocked)
            Form_InformationPanelSmall.InfoMiniPanel("File Check-Out", "OK", True, True, False, True, True)
        End If

        If (e.KeyCode.ToString() = "Q" Or e.KeyCode.ToString() = "q") AndAlso e.Modifiers = Keys.Control Then

            Form_InformationPanelSmall.InfoMiniPanel("Check-Out Cancel", "...", True, False, False, True, True)
            CheckOut_Cancel(True, True, String.Empty, String.Empty)
            Form_InformationPanelSmall.InfoMiniPanel("Check-Out Cancel", "OK", True, True, False, True, True)
        End If

        If (e.KeyCode.ToString() = "D" Or e.KeyCode.ToString() = "d") AndAlso e.Modifiers = Keys.Control Then
            Form_InformationPanelSmall.InfoMiniPanel("Drop to Desktop", "...", True, False, False, True, True)
            DropToDesktop_Document()
            Form_InformationPanelSmall.InfoMiniPanel("Drop to Desktop", "OK", True, True, False, True, True)
        End If


        ' Consistency_Autorepair is set before the check so that it runs with repair enabled. The
        ' context menu item repeats the same sequence.
        If (e.KeyCode.ToString() = "Y" Or e.KeyCode.ToString() = "y") AndAlso e.Modifiers = Keys.Control Then
            Consistency_Autorepair = True
            Form_InformationPanelSmall.InfoMiniPanel("Consistency", "...", True, False, False, True, True)
            Code_Base.ConsistencyCheck(False, True, MetaFileMoved, ConsistencyCheckAction.MetaFileAndAllContentFiles, False)
            Form_InformationPanelSmall.InfoMiniPanel("Consistency", "OK", True, True, False, True, True)

        End If

        If (e.KeyCode.ToString() = "U" Or e.KeyCode.ToString() = "u") AndAlso e.Modifiers = Keys.Control Then
            Form_InformationPanelSmall.InfoMiniPanel("Duplicating File", "...", True, False, False, True, True)
            FileDuplicate()
            Form_InformationPanelSmall.InfoMiniPanel("Duplicating File", "OK", True, True, False, True, True)
        End If

        ' Enter revalidates the status of the selected document in the details pane.
        If e.KeyCode = Keys.Return Then
            Form_InformationPanelSmall.InfoMiniPanel("Validating Document Status", "...", True, False, True, True, False)
            DocumentDetailsShow(False, False, True)
            Form_InformationPanelSmall.InfoMiniPanel("Validating Document Status", "Done", False, True, True, False, True)
        End If

        LastKeyHitDateTime = Now

    End Sub
    ''' <summary>
    ''' Leaving the file list refreshes the details pane, keeping it in step with the last
    ''' selection.
    ''' </summary>
    Private Sub LstFiles_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstFiles.LostFocus
        DocumentDetailsShow(False, True, True)
    End Sub
    Private Sub LstFiles_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LstFiles.MouseClick

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' sender is Object, so Location is resolved at run time. Show positions the menu
            ' relative to LstFiles, with the list's own Location added as an offset; for example,
            ' a list at (10,20) clicked at (5,5) opens the menu at (15,25).
            ContextMenuStrip_Filename.Show(Me.LstFiles, sender.Location.X + e.X, sender.Location.Y + e.Y)
        End If
    End Sub
    ''' <summary>
    ''' This guard lets bulk selection in the Ctrl+A handler skip per-item processing.
    ''' </summary>
    Private Sub LstFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstFiles.SelectedIndexChanged
        If AllowEvents = False Then Exit Sub
        LstFilesSelectionChanged()
    End Sub

    Private Sub ListView_CheckOutDocuments_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView_CheckOutDocuments.KeyUp

        Dim i As Integer

        If ListView_CheckOutDocuments.Items.Count <= 0 Then
            Exit Sub
        End If

        If (e.KeyCode.ToString() = "A" Or e.KeyCode.ToString() = "a") AndAlso e.Modifiers = Keys.Control Then

            For i = 0 To Me.ListView_CheckOutDocuments.Items.Count - 1

                Me.ListView_CheckOutDocuments.Items.Item(i).Selected = True

            Next

        End If

        If (e.KeyCode.ToString() = "I" Or e.KeyCode.ToString() = "i") AndAlso e.Modifiers = Keys.Control Then

            Form_InformationPanelSmall.InfoMiniPanel("Check-In", "", True, False, False, True, True)

            CheckInDocument()

            Form_InformationPanelSmall.InfoMiniPanel("Check-In", "OK", True, True, False, True, True)

        End If


        If (e.KeyCode.ToString() = "Q" Or e.KeyCode.ToString() = "q") AndAlso e.Modifiers = Keys.Control Then
            Form_InformationPanelSmall.InfoMiniPanel("Check-Out Cancel", "", True, False, False, True, True)
            CheckOut_Cancel(True, True, String.Empty, String.Empty)
            Form_InformationPanelSmall.InfoMiniPanel("Check-Out Cancel", "OK", True, True, False, True, True)
        End If

    End Sub

    ''' <summary>
    ''' The mount is told whether a workspace already exists, based on the combo item count: 0 items
    ''' gives False, and 1 or more gives True.
    ''' </summary>
    Private Sub Mount_Workspace_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mount_Workspace_Button.Click
        Dim Cancel As Boolean
        Dim forced As Boolean
        Dim workspaceexists As Boolean

        If Workspace_ComboBox.Items.Count >= 1 Then
            workspaceexists = True
        Else
            workspaceexists = False
        End If

        Code_FileOperations.Workspace_Mount("", "", False, True, workspaceexists, String.Empty, Cancel, False, True, forced)
    End Sub

    ''' <summary>
    ''' Tag holds the previously selected index. Choosing the same index again does nothing.
    ''' Otherwise the workspace named in the combo is mounted. If that fails without a user cancel
    ''' and Forced is set, the selection reverts. The revert raises this event again, where
    ''' SelectedIndex now equals Tag, so the nested call only rewrites Tag. For example, with Tag 1
    ''' and a failed forced mount of index 2, SelectedIndex returns to 1 and Tag stays 1.
    ''' </summary>
    Private Sub Workspace_ComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Workspace_ComboBox.SelectedIndexChanged

        Dim Cancel As Boolean
        Dim Forced As Boolean
        Dim Mounted As Boolean
        Dim WorkspaceExists As Boolean

        If Workspace_ComboBox.SelectedIndex = Workspace_ComboBox.Tag Then
            ' Same workspace selected again
        Else
            WorkspaceExists = True
            Mounted = Code_FileOperations.Workspace_Mount(Workspace_ComboBox.Text, "", False, True, WorkspaceExists, String.Empty, Cancel, False, False, Forced)
            ' The details pane is refreshed when the mount succeeded or was cancelled by the user.
            ' A plain failure leaves it as it was.
            If Not Mounted And Not Cancel Then
                If Forced Then
                    Workspace_ComboBox.SelectedIndex = CInt(Workspace_ComboBox.Tag)
                End If
            Else
                DocumentDetailsShow(False, False, True)
            End If
            Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, False)
        End If

        ' Storing the current index, including a reverted one, makes the next change compare
        ' against what is actually shown.
        Workspace_ComboBox.Tag = Workspace_ComboBox.SelectedIndex

    End Sub

    Private Sub DuplicateMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DuplicateMenuItem.Click
        Form_InformationPanelSmall.InfoMiniPanel("File Duplicate", "", True, False, False, True, True)
        FileDuplicate()
        Form_InformationPanelSmall.InfoMiniPanel("File Duplicate", "OK", True, True, False, True, True)
    End Sub
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        FileCopy()
    End Sub
    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click

        Form_InformationPanelSmall.InfoMiniPanel("Paste", "", True, False, False, True, True)
        ' Pastes from the context menu into the current workspace.
        FilePasteWrapper(String.Empty, Workspace_Current_Index)
        Form_InformationPanelSmall.InfoMiniPanel("Paste", "OK", True, True, False, True, True)
    End Sub


    ''' <summary>
    ''' Runs the same repair-enabled consistency check as Ctrl+Y in the file list, but with
    ''' Check-Out as the panel caption.
    ''' </summary>
    Private Sub CheckConsistency_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckConsistency_ToolStripMenuItem.Click
        Dim MetaFileMoved As Boolean

        Consistency_Autorepair = True

        Form_InformationPanelSmall.InfoMiniPanel("Check-Out", "", True, False, False, True, True)
        Code_Base.ConsistencyCheck(False, True, MetaFileMoved, ConsistencyCheckAction.MetaFileAndAllContentFiles, False)
        Form_InformationPanelSmall.InfoMiniPanel("Check-Out", "OK", True, True, False, True, True)
    End Sub

    ''' <summary>
    ''' Makes the same removal call as the Delete key in the file list, but shows no progress
    ''' messages.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        RemoveFilesFromCaltaTor(True, String.Empty, False)
    End Sub

    ''' <summary>
    ''' Performs the same check-out as a double-click or Ctrl+O, resolving the active file's
    ''' relative path first.
    ''' </summary>
    Private Sub CheckOutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckOutToolStripMenuItem.Click

        Dim RelativePath As String
        Dim FileLocked As Integer

        Form_InformationPanelSmall.InfoMiniPanel("Check-Out", "", True, False, False, True, True)
        RelativePath = GetActiveRelativePathFile()
        Code_Base.CheckOutDocument(RelativePath, False, String.Empty, True, FileLocked)
        Form_InformationPanelSmall.InfoMiniPanel("Check-Out", "OK", True, True, False, True, True)
    End Sub

    ''' <summary>
    ''' Checks in through the same CheckInDocument call as Ctrl+I. The closing panel message passes
    ''' an empty status instead of OK.
    ''' </summary>
    Private Sub CheckInToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckInToolStripMenuItem.Click
        Form_InformationPanelSmall.InfoMiniPanel("Check-In", "...", True, False, False, True, True)
        CheckInDocument()
        Form_InformationPanelSmall.InfoMiniPanel("Check-In", "", True, True, False, True, True)
    End Sub


End Class

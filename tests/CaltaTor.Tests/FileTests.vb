Imports System.Collections.Specialized

''' <summary>Files in a mounted single-user local workspace: add, list, search, open, check in, history, copy, rename, delete, folders, desktop, backup, tools.</summary>
Public Class FileTests
    Implements IDisposable

    ''' <summary>Leaves the file list empty and the details panel cleared, as other tests expect.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Queued dialog answers that this test never used are dropped first, so they cannot answer
        ' a dialog of the next test. The file list and details panel are then reset on the form.
        UI.ClearAnswers()
        UI.Run(Sub()
                   Program.MainForm.LstFiles.Items.Clear()
                   Code_Base.DocumentDetailsShow(False, True, True)
               End Sub)
    End Sub

    ''' <summary>A new user with a new local workspace, mounted, in a temp folder; returns that folder.</summary>
    Friend Shared Function Mounted() As String
        ' The order matters: every answer below is queued before the main form is shown, because
        ' showing it opens the sign-up and workspace dialogs one after another, and each must find
        ' its answer already waiting.
        Program.FreshUser()
        ' The folder name is "ct-" plus the first six of the 32 hex digits of a new GUID, so tests
        ' running one after another get distinct temp folders.
        Dim root = Path.Combine(Path.GetTempPath(), "ct-" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Directory.CreateDirectory(root)
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, "anna", "Secret-1", "Secret-1"))
        UI.AnswerBox("CaltaTor®'s 'zero-knowledge-policy' ", "Yes")
        UI.Answer(Function(f) TypeOf f Is Form_License, Sub(f) UI.Click(f, CType(f, Form_License).ContinueButton.Text))
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f)
                                                                 Dim d = CType(f, Form_Password_DPW)
                                                                 d.TextBox_workspacename.Text = "Private"
                                                                 d.TextBox_Password.Text = "Wsp-pass1"
                                                                 d.TextBox_Password2.Text = "Wsp-pass1"
                                                                 ' The folder dialog answer is queued before the
                                                                 ' button that opens the dialog is clicked; queued
                                                                 ' afterwards, the dialog would find nothing to
                                                                 ' answer it.
                                                                 FileDialogs.AnswerFolderDialog(root)
                                                                 d.SelectDrive_Button.PerformClick()
                                                                 d.Login_OK.PerformClick()
                                                             End Sub)
        ' The workspace file is saved as Private.CaltaTor inside the temp folder, so everything
        ' the workspace writes stays under the returned root.
        FileDialogs.AnswerFileDialog("CaltaTor - Save the Workspace File", Path.Combine(root, "Private.CaltaTor"))
        ' The Finally block clears leftover answers even when showing the form throws, so an
        ' unused answer cannot leak into a later dialog.
        Try
            UI.Run(Sub()
                       Program.MainForm.Show()
                       ' Pumping for 500 ms gives the login dialogs time to appear and be answered
                       ' before UI.Run returns.
                       UI.Pump(500)
                   End Sub)
        Finally
            UI.ClearAnswers()
        End Try
        ' A current workspace index above zero is the sign that the login chain finished and a
        ' workspace is mounted.
        Assert.True(Workspace.Workspace_Current_Index > 0)
        Return root
    End Function

    ''' <summary>
    ''' The system's opener for this process: an xdg-open first in PATH that appends the path it is
    ''' given to a file (returned), so no editor starts.
    ''' </summary>
    Friend Shared Function Opener() As String
        ' The folder is keyed by the process id, so every call in one test process reuses the same
        ' script and log.
        Dim dir = Path.Combine(Path.GetTempPath(), "ct-opener-" & Process.GetCurrentProcess().Id)
        Dim opened = Path.Combine(dir, "opened.txt")
        Directory.CreateDirectory(dir)
        ' The script is a plain shell script that appends its first argument, the path to open, as
        ' one line to the log.
        File.WriteAllText(Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & opened & """" & vbLf)
        ' The script needs the execute bit before the shell can run it from PATH; WaitForExit
        ' makes sure chmod has finished before any test opens a file.
        Process.Start("chmod", "+x """ & Path.Combine(dir, "xdg-open") & """").WaitForExit()
        ' The folder is put in front of PATH only when it is not already first, so PATH does not
        ' grow by one entry on each call.
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(dir) Then Environment.SetEnvironmentVariable("PATH", dir & ":" & Environment.GetEnvironmentVariable("PATH"))
        ' The log left by an earlier test is removed, so counts and texts read later come only
        ' from this test. File.Delete does not throw when the file is missing.
        File.Delete(opened)
        Return opened
    End Function

    ''' <summary>What the opener was given, once it holds that many lines.</summary>
    Friend Shared Function Opened(log As String, count As Integer) As String()
        ' The opener runs as a separate process, so the log may appear late; this waits until it
        ' exists and holds at least count lines before reading it.
        HostedStorage.WaitFor(Function() File.Exists(log) AndAlso File.ReadAllLines(log).Length >= count)
        Return File.ReadAllLines(log)
    End Function

    ''' <summary>Plain files with the given names and texts in a new folder outside the workspace.</summary>
    Friend Shared Function Sources(root As String, ParamArray nameText() As String) As String()
        ' Each call makes a new folder named "source " plus four hex digits, so two calls under
        ' one root get different folders and same-named files can be created twice.
        Dim dir = Path.Combine(root, "source " & Guid.NewGuid().ToString("N").Substring(0, 4))
        Directory.CreateDirectory(dir)
        Dim list As New List(Of String)
        ' The arguments come in pairs of name and text, for example ("a.txt", "x", "b.txt", "y")
        ' makes two files. An odd count fails at i + 1.
        For i = 0 To nameText.Length - 1 Step 2
            list.Add(Path.Combine(dir, nameText(i)))
            File.WriteAllText(list.Last, nameText(i + 1))
        Next
        Return list.ToArray()
    End Function

    ''' <summary>Drops the paths on the file list (or the tree) as Explorer would.</summary>
    Friend Shared Sub Drop(onTree As Boolean, ParamArray paths() As String)
        ' A drop carries a file drop list, the same data format a drag from a file manager uses,
        ' so the handler reads paths exactly as it would from a real drag.
        Dim data As New DataObject()
        Dim list As New StringCollection()
        list.AddRange(paths)
        data.SetFileDropList(list)
        ' Both the allowed effect and the chosen effect are Copy, and the point and key state are
        ' zero.
        Dim args As New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        ' The private handler is found by its name through reflection; if that handler is renamed,
        ' GetMethod returns Nothing and the Invoke below throws.
        Dim handler = GetType(Form_CaltaTor).GetMethod(If(onTree, "Tv1_DragDrop", "LstFiles_DragDrop"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' The form is passed as the sender, as it would be when the event is raised on the form.
        handler.Invoke(Program.MainForm, {Program.MainForm, args})
    End Sub

    ''' <summary>Selects the tree's root node, so the file list shows the top folder.</summary>
    Friend Shared Sub SelectRoot()
        ' Clearing the selection first makes the next line a real change of selection, so the tree
        ' raises its selection events and the file list is refilled even when the root was already
        ' selected.
        Dim tree = Program.MainForm.Tv1
        tree.SelectedNode = Nothing
        tree.SelectedNode = tree.Nodes(0)
    End Sub

    ''' <summary>Presses a key on a control of the main form (its KeyUp handler, as the form joins it).</summary>
    ''' <summary>Runs a click handler of the main form (a button on a tab not shown cannot be clicked).</summary>
    Friend Shared Sub Handler(name As String, Optional args As EventArgs = Nothing)
        ' Handlers are reached by reflection because a button on a hidden tab cannot be clicked.
        ' If no args are given, EventArgs.Empty is passed.
        Dim method = GetType(Form_CaltaTor).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        method.Invoke(Program.MainForm, {Program.MainForm, If(args, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' Keys may be combined, for example Keys.Control Or Keys.O, and the KeyEventArgs built from
    ''' them reports that combination to the KeyUp handler.
    ''' </summary>
    Friend Shared Sub Key(handler As String, keys As Keys)
        Dim method = GetType(Form_CaltaTor).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        method.Invoke(Program.MainForm, {Program.MainForm, New KeyEventArgs(keys)})
    End Sub

    ''' <summary>Selects the listed files with these names, and only them.</summary>
    Friend Shared Sub SelectFiles(ParamArray names() As String)
        ' Every item is set, so items not named are deselected; names with no matching item are
        ' passed over silently.
        For Each item As ListViewItem In Program.MainForm.LstFiles.Items
            item.Selected = names.Contains(item.Text)
            ' Only one item can hold the focus, so with several names the last selected item ends
            ' up focused.
            If item.Selected Then item.Focused = True
        Next
    End Sub

    ''' <summary>A mounted workspace holding these files (name, text, ...) in its top folder; returns its folder.</summary>
    Friend Shared Function MountedWithFiles(ParamArray nameText() As String) As String
        ' The files are made outside the workspace first and only enter it through the drop.
        Dim root = Mounted()
        Dim files = Sources(root, nameText)
        UI.Run(Sub()
                   ' The root is selected before the drop so the files land in the top folder, and
                   ' selected again after the pause so the list shows the files just added.
                   SelectRoot()
                   Drop(False, files)
                   UI.Pump(200)
                   SelectRoot()
               End Sub)
        Return root
    End Function

    ''' <summary>
    ''' Texts of the items in the folder the list currently shows, in list order.
    ''' </summary>
    Friend Shared Function Listed() As List(Of String)
        Return Program.MainForm.LstFiles.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
    End Function

    <Fact>
    Public Sub AddFilesByDropAndList()
        Dim root = Mounted()
        Dim files = Sources(root, "first note.txt", "alpha beta gamma", "second plan.txt", "the plan, second")
        ' These are filled inside UI.Run and only checked after it returns, so the assertions run
        ' outside the form's code.
        Dim shown As List(Of String) = Nothing, version As String = Nothing, owner As String = Nothing
        UI.Run(Sub()
                   SelectRoot()
                   Drop(False, files)
                   UI.Pump(300)
                   SelectRoot()
                   shown = Listed()
                   ' Details must run before the owner label is read, since it is the key press in
                   ' Details that fills the details panel.
                   version = Details("second plan.txt")
                   owner = Program.MainForm.FileStatus_Owner_Label.Text
               End Sub)
        Assert.Equal({"first note.txt", "second plan.txt"}, shown.OrderBy(Function(s) s).ToArray())
        ' A newly added file starts at version 1.
        Assert.Equal("1", version)
        ' The owner shown is the user name entered in Mounted.
        Assert.Equal("anna", owner)
        ' Metadata parts: D1 holds A and B, D2 A and C, D3 B and C; content parts likewise, under a random name.
        Dim index = Workspace.Workspace_Current_Index
        ' The three storage folders of the current workspace, in order 1 to 3, matching the order
        ' of the part pairs below.
        Dim stores = {Workspace.WS_CaltaTor_FragmentDirectory1(index), Workspace.WS_CaltaTor_FragmentDirectory2(index), Workspace.WS_CaltaTor_FragmentDirectory3(index)}
        Dim parts = {"AB", "AC", "BC"}
        For n = 0 To 2
            For Each name In {"first note.txt", "second plan.txt"}
                ' A String is enumerated as its characters, so "AC" gives A and then C. Worked
                ' through for n = 1: store 2 must hold name + ".CaltaTorxMA" and name +
                ' ".CaltaTorxMC" for both files.
                For Each part In parts(n)
                    Dim meta = Path.Combine(stores(n), name & ".CaltaTorxM" & part)
                    Assert.True(File.Exists(meta), meta)
                    ' The metadata parts must not contain the word Version in readable form.
                    Assert.DoesNotContain("Version", File.ReadAllText(meta))
                Next
            Next
            For Each part In parts(n)
                ' Two files were added, so each content part letter appears twice in the store
                ' that holds it, one per file.
                Assert.Equal(2, Directory.GetFiles(stores(n), "*.CaltaTorxC" & part).Length)
            Next
        Next
        ' The first file's text must not be readable in any file of store 1.
        Assert.DoesNotContain(Directory.GetFiles(stores(0)), Function(f) File.ReadAllText(f).Contains("alpha beta"))
    End Sub

    ''' <summary>Selects the file and shows its details (Return in the file list); returns the version shown.</summary>
    Friend Shared Function Details(name As String) As String
        ' The root is selected first, so Details only finds files of the top folder.
        SelectRoot()
        SelectFiles(name)
        ' The Return key in the file list shows the selected file's details, and the version is
        ' then read from the label they fill.
        Key("LstFiles_KeyUp", Keys.Return)
        Return Program.MainForm.FileVersion_Label.Text
    End Function

    Friend Shared Function CheckedOut() As List(Of String)
        ' The second column of the checked-out list holds the file name, and that column is what
        ' is returned.
        Return Program.MainForm.ListView_CheckOutDocuments.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToList()
    End Function

    <Fact>
    Public Sub CheckOutThenCheckInAsNewVersion()
        MountedWithFiles("report one.txt", "first text", "report two.txt", "other text")
        ' The opener is set up before the check-out, so opening the file appends to its log rather
        ' than starting an editor.
        Dim opened = Opener()
        ' A checked-out file is written under its own name into the temporary working folder.
        Dim working = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, "report one.txt")
        Dim out As List(Of String) = Nothing
        Dim version As String = Nothing
        UI.Run(Sub()
                   version = Details("report one.txt")
                   ' Ctrl+O checks the selected file out and opens its working copy.
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
                   out = CheckedOut()
               End Sub)
        Assert.Equal("1", version)
        Assert.Equal({"report one.txt"}, out)
        Assert.Equal("first text", File.ReadAllText(working))
        ' The log line ends with a newline from echo, hence the Trim before comparing it with the
        ' working copy path.
        Assert.Equal(working, File.ReadAllText(opened).Trim())
        ' The working copy is changed outside the application, the way an editor would change it,
        ' before the check-in.
        File.WriteAllText(working, "first text, changed")
        UI.Run(Sub()
                   ' Checked in from the "Files checked out" tab.
                   Dim tabs = Program.MainForm.TabControl_Files
                   tabs.SelectedTab = Program.MainForm.TabPageFilesCheckedOut
                   Program.MainForm.ListView_CheckOutDocuments.Items(0).Selected = True
                   Key("ListView_CheckOutDocuments_KeyUp", Keys.Control Or Keys.I)
                   out = CheckedOut()
                   ' The All Files tab is brought back before Details reads the file list.
                   tabs.SelectedTab = Program.MainForm.TabPageAllFiles
                   version = Details("report one.txt")
               End Sub)
        Assert.Empty(out)
        ' A check-in of a changed copy raises the version from 1 to 2.
        Assert.Equal("2", version)
        ' A check-in removes the working copy.
        Assert.False(File.Exists(working))
        ' Opened again, the new version's text comes out.
        UI.Run(Sub()
                   SelectFiles("report one.txt")
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
               End Sub)
        Assert.Equal("first text, changed", File.ReadAllText(working))
    End Sub

    <Fact>
    Public Sub CancelCheckOutDropsCopyAndLock()
        MountedWithFiles("memo a.txt", "memo a", "memo b.txt", "memo b")
        Opener()
        Dim working = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, "memo b.txt")
        Dim out As List(Of String) = Nothing
        UI.Run(Sub()
                   ' Two ways of checking out are used: Ctrl+O for one file and a double-click for
                   ' the other. Both end up in the checked-out list.
                   SelectRoot()
                   SelectFiles("memo a.txt")
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
                   SelectFiles("memo b.txt")
                   Handler("LstFiles_DoubleClick")
                   out = CheckedOut()
               End Sub)
        Assert.Equal({"memo a.txt", "memo b.txt"}, out.OrderBy(Function(s) s).ToArray())
        Assert.True(File.Exists(working))
        ' Check-out locks are kept as files in a folder of storage place 1.
        Dim locks = Path.Combine(Workspace.WS_CaltaTor_FragmentDirectory1(Workspace.Workspace_Current_Index), ".CaltaTor.Checkout")
        Assert.NotEmpty(Directory.GetFiles(locks))
        UI.Run(Sub()
                   SelectFiles("memo b.txt")
                   ' The context menu entry cancels the selected file's check-out: its row goes,
                   ' its working copy is removed and its lock file is deleted.
                   Program.MainForm.ContextMenu_CheckOut.PerformClick()
                   out = CheckedOut()
               End Sub)
        Assert.Equal({"memo a.txt"}, out)
        Assert.False(File.Exists(working))
        ' One lock remains, the one of the file still checked out.
        Assert.Single(Directory.GetFiles(locks))
    End Sub

    ''' <summary>Checks the file out, writes the text into the working copy and checks it in.</summary>
    Friend Shared Sub NewVersion(name As String, text As String)
        UI.Run(Sub()
                   ' Details selects the file for Ctrl+O. Callers set up Opener first, so opening
                   ' the copy only writes to the log.
                   Details(name)
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
                   File.WriteAllText(Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, name), text)
                   ' The file is selected again before Ctrl+I, so the check-in applies to the file
                   ' just written.
                   SelectFiles(name)
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.I)
               End Sub)
    End Sub

    <Fact>
    Public Sub HistoryListsVersionsAndRestoresOne()
        MountedWithFiles("story board.txt", "draft one", "cast list.txt", "cast")
        Opener()
        ' Check-in times are kept to the second: one version a second.
        Threading.Thread.Sleep(1100)
        NewVersion("story board.txt", "draft two")
        Threading.Thread.Sleep(1100)
        NewVersion("story board.txt", "draft three")
        Dim rows As List(Of String) = Nothing
        ' The history dialog is answered when it opens: all its rows are noted first, then version
        ' 2 is selected and restored.
        UI.Answer(Function(f) TypeOf f Is Form_FileHistory, Sub(f)
                                                                 Dim h = CType(f, Form_FileHistory)
                                                                 ' Each row becomes its subitem texts joined with
                                                                 ' "|"; rows begin with the version number followed
                                                                 ' by a colon.
                                                                 rows = h.ListView_Versions.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text))).ToList()
                                                                 ' The first row whose text starts with "2" is
                                                                 ' version 2, the older of the two listed.
                                                                 Dim older = h.ListView_Versions.Items.Cast(Of ListViewItem)().First(Function(i) i.Text.StartsWith("2"))
                                                                 older.Selected = True
                                                                 older.Focused = True
                                                                 h.Restore_Version_ToolStripMenuItem.PerformClick()
                                                             End Sub)
        Dim version As String = Nothing
        UI.Run(Sub()
                   Details("story board.txt")
                   Program.MainForm.FileHistory_ToolStripMenuItem.PerformClick()
                   version = Details("story board.txt")
               End Sub)
        ' The free version shows the newest two.
        Assert.Equal({"2:", "3:"}, rows.Select(Function(r) r.Substring(0, 2)).OrderBy(Function(r) r).ToArray())
        ' Restoring does not roll back: the old text is checked in as a new version, so version 3
        ' becomes version 4.
        Assert.Equal("4", version)
        Dim working = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, "story board.txt")
        UI.Run(Sub()
                   SelectFiles("story board.txt")
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
               End Sub)
        ' Opening the file after the restore gives version 2's text.
        Assert.Equal("draft two", File.ReadAllText(working))
    End Sub

    ''' <summary>Answers Visual Basic's InputBox with that title by the text and OK.</summary>
    Friend Shared Sub AnswerInput(title As String, text As String)
        ' The InputBox is found by its title; its first text box is filled and OK is clicked, so
        ' the answer must be queued before the dialog opens.
        UI.Answer(title, Sub(f)
                             UI.AllControls(f).OfType(Of TextBox)().First().Text = text
                             UI.Click(f, "OK")
                         End Sub)
    End Sub

    <Fact>
    Public Sub CopyPasteAndDuplicate()
        MountedWithFiles("budget plan.txt", "budget", "team notes.txt", "notes")
        Opener()
        Dim shown As List(Of String) = Nothing
        UI.Run(Sub()
                   Details("budget plan.txt")
                   ' Ctrl+C then Ctrl+V pastes a copy of the file into the same folder, and Ctrl+U
                   ' duplicates the selected file, so two files become four.
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.C)
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.V)
                   Details("team notes.txt")
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.U)
                   SelectRoot()
                   shown = Listed()
               End Sub)
        Assert.Equal(4, shown.Count)
        ' Only a name that begins with the original name and differs from it is required, so any
        ' suffix the copy is given passes.
        Dim copy = shown.First(Function(n) n.StartsWith("budget plan") AndAlso n <> "budget plan.txt")
        Dim duplicate = shown.First(Function(n) n.StartsWith("team notes") AndAlso n <> "team notes.txt")
        Dim working = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, copy)
        UI.Run(Sub()
                   Details(copy)
                   ' Both new files are checked out so their texts can be read from the working
                   ' folder; each must carry the text of its source file.
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
                   Details(duplicate)
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
               End Sub)
        Assert.Equal("budget", File.ReadAllText(working))
        Assert.Equal("notes", File.ReadAllText(Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, duplicate)))
    End Sub

    <Fact>
    Public Sub RenameAndDelete()
        MountedWithFiles("old name.txt", "kept text", "gone soon.txt", "bye")
        ' The rename and delete dialogs are answered before UI.Run, since F2 and Delete open them
        ' while it runs.
        AnswerInput("CaltaTor - File rename", "new name.txt")
        UI.AnswerBox("CaltaTor - Delete a file", "Yes")
        Dim shown As List(Of String) = Nothing
        UI.Run(Sub()
                   Details("old name.txt")
                   Key("LstFiles_KeyUp", Keys.F2)
                   Details("gone soon.txt")
                   Key("LstFiles_KeyUp", Keys.Delete)
                   SelectRoot()
                   shown = Listed()
               End Sub)
        Assert.Equal({"new name.txt"}, shown)
        Dim index = Workspace.Workspace_Current_Index
        For Each folder In {Workspace.WS_CaltaTor_FragmentDirectory1(index), Workspace.WS_CaltaTor_FragmentDirectory2(index), Workspace.WS_CaltaTor_FragmentDirectory3(index)}
            ' Each store holds two of the three part letters, so the renamed file has two metadata
            ' files in every store.
            Assert.Equal(2, Directory.GetFiles(folder, "new name.txt.CaltaTorxM*").Length)
            ' Every part of the deleted file, metadata and content, is removed from each store.
            Assert.Empty(Directory.GetFiles(folder, "gone soon.txt*"))
            ' Only the remaining file's two content parts stay in each store.
            Assert.Equal(2, Directory.GetFiles(folder, "*.CaltaTorxC*").Length)
        Next
    End Sub

    ''' <summary>A folder outside the workspace holding the files (relative paths) with their own names as text.</summary>
    Friend Shared Function SourceFolder(root As String, name As String, ParamArray files() As String) As String
        ' The last path segment is the given name, so a dropped folder keeps that name; the random
        ' parent folder keeps calls apart.
        Dim dir = Path.Combine(root, "src" & Guid.NewGuid().ToString("N").Substring(0, 4), name)
        For Each f In files
            ' A relative path such as Path.Combine("Sub Dir", "b two.txt") needs its subfolder
            ' created before the file is written; each file's text is its relative path.
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dir, f)))
            File.WriteAllText(Path.Combine(dir, f), f)
        Next
        Return dir
    End Function

    ''' <summary>Expands the tree and selects the folder node at that path of names.</summary>
    Friend Shared Sub SelectFolder(ParamArray names() As String)
        Dim tree = Program.MainForm.Tv1
        Dim node = tree.Nodes(0)
        For Each name In names
            ' Each node is collapsed and then expanded so its children are shown afresh even when
            ' it was already open. First throws when no child has the name.
            node.Collapse()
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
        Next
        tree.SelectedNode = node
    End Sub

    ''' <summary>The names of the subfolders the tree shows at that path of names.</summary>
    Friend Shared Function Folders(ParamArray names() As String) As List(Of String)
        ' The root is expanded first, so an empty names list returns the top-level folders.
        Dim node = Program.MainForm.Tv1.Nodes(0)
        node.Collapse()
        node.Expand()
        For Each name In names
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
            node.Collapse()
            node.Expand()
        Next
        ' Child nodes with empty text are left out of the list of folder names.
        Return node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).Where(Function(t) t <> "").ToList()
    End Function

    <Fact>
    Public Sub AddFoldersByMenuAndDrop()
        Dim root = Mounted()
        Dim project = SourceFolder(root, "Project Files", "a one.txt", Path.Combine("Sub Dir", "b two.txt"))
        Dim archive = SourceFolder(root, "Archive Box", "c three.txt", "d four.txt")
        ' The folder dialog is answered with the project folder before the Add Folder menu item
        ' opens it.
        FileDialogs.AnswerFolderDialog(project)
        Dim top As List(Of String) = Nothing, inProject As List(Of String) = Nothing, inSub As List(Of String) = Nothing, inArchive As List(Of String) = Nothing
        UI.Run(Sub()
                   SelectRoot()
                   Program.MainForm.AddFolder.PerformClick()
                   SelectRoot()
                   ' The second folder comes in by a drop on the tree, so both ways of adding a
                   ' folder are covered.
                   Drop(True, archive)
                   top = Folders()
                   SelectFolder("Project Files")
                   inProject = Listed()
                   ' The subfolder inside the added folder becomes a folder of its own, holding
                   ' its file.
                   SelectFolder("Project Files", "Sub Dir")
                   inSub = Listed()
                   SelectFolder("Archive Box")
                   inArchive = Listed()
               End Sub)
        Assert.Equal({"Archive Box", "Project Files"}, top.OrderBy(Function(n) n).ToArray())
        Assert.Equal({"a one.txt"}, inProject)
        Assert.Equal({"b two.txt"}, inSub)
        Assert.Equal({"c three.txt", "d four.txt"}, inArchive.OrderBy(Function(n) n).ToArray())
        ' The plain copies are staged in the temporary working folder only, never beside the file system's root.
        Assert.False(Directory.Exists(Path.Combine(Path.GetPathRoot(project), "Project Files")))
        Assert.False(Directory.Exists(Path.Combine(Path.GetPathRoot(project), "Archive Box")))
    End Sub

    ''' <summary>A workspace holding folders "Project Files" (two files) and "Archive Box" (one file).</summary>
    Friend Shared Function MountedWithFolders() As String
        Dim root = Mounted()
        Dim project = SourceFolder(root, "Project Files", "a one.txt", "b two.txt")
        Dim archive = SourceFolder(root, "Archive Box", "c three.txt")
        UI.Run(Sub()
                   SelectRoot()
                   ' Both folders are dropped on the tree in a single drop.
                   Drop(True, project, archive)
               End Sub)
        Return root
    End Function

    <Fact>
    Public Sub FolderRenameMoveAndDelete()
        MountedWithFolders()
        AnswerInput("CaltaTor - Folder rename", "Project Renamed")
        UI.AnswerBox("CaltaTor - Delete a directory", "Yes")
        Dim afterRename As List(Of String) = Nothing, inArchive As List(Of String) = Nothing, moved As List(Of String) = Nothing, afterDelete As List(Of String) = Nothing
        UI.Run(Sub()
                   SelectFolder("Project Files")
                   ' The rename answer queued above is used by this menu item; the later delete
                   ' confirmation is answered with Yes.
                   Program.MainForm.RenameDirectoryToolStripMenuItem1.PerformClick()
                   afterRename = Folders()
                   SelectFolder("Project Renamed")
                   Program.MainForm.CutFolder_ToolStripMenuItem.PerformClick()
                   SelectFolder("Archive Box")
                   ' Cut and Paste move the renamed folder into Archive Box, together with its
                   ' files.
                   Program.MainForm.PasteFolder_ToolStripMenuItem.PerformClick()
                   inArchive = Folders("Archive Box")
                   SelectFolder("Archive Box", "Project Renamed")
                   moved = Listed()
                   SelectFolder("Archive Box")
                   ' Deleting Archive Box removes the moved folder inside it too, so no folders
                   ' remain at the top.
                   Program.MainForm.Directory_Delete_ToolStripMenuItem.PerformClick()
                   afterDelete = Folders()
               End Sub)
        Assert.Equal({"Archive Box", "Project Renamed"}, afterRename.OrderBy(Function(n) n).ToArray())
        Assert.Equal({"Project Renamed"}, inArchive)
        Assert.Equal({"a one.txt", "b two.txt"}, moved.OrderBy(Function(n) n).ToArray())
        Assert.Empty(afterDelete)
        Dim index = Workspace.Workspace_Current_Index
        ' The folder is also gone from storage place 2.
        Assert.False(Directory.Exists(Path.Combine(Workspace.WS_CaltaTor_FragmentDirectory2(index), "Archive Box")))
    End Sub

    <Fact>
    Public Sub BackupWritesNewestVersionsAndIsRefusedWhileCheckedOut()
        Dim root = MountedWithFiles("plan a.txt", "plan, first", "plan b.txt", "plan b")
        Opener()
        ' Plan a gets a second version, so the backup has two versions of one file to write.
        NewVersion("plan a.txt", "plan, second")
        Dim target = Path.Combine(root, "backup target")
        Directory.CreateDirectory(target)
        ' With plan b checked out, the backup is refused with a message answered OK; no folder
        ' dialog is queued for it.
        UI.AnswerBox("CaltaTor - Backup", "OK")
        UI.Run(Sub()
                   Details("plan b.txt")
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
                   Handler("Backup_Button_Click")
               End Sub)
        ' No queued answer is left over, so the refusal message did appear.
        Assert.Equal(0, UI.Pending())
        Assert.Empty(Directory.GetFileSystemEntries(target))
        ' The folder answer is queued only for the second attempt, after the check-out has been
        ' cancelled.
        FileDialogs.AnswerFolderDialog(target)
        UI.Run(Sub()
                   Details("plan b.txt")
                   ' Ctrl+Q cancels plan b's check-out, so nothing blocks the backup any more.
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.Q)
                   Handler("Backup_Button_Click")
               End Sub)
        ' The free version keeps the two newest versions of each file, each named with its version.
        Dim written = Directory.GetFiles(target, "*", SearchOption.AllDirectories).ToDictionary(Function(f) Path.GetFileName(f), Function(f) File.ReadAllText(f))
        Assert.Equal(3, written.Count)
        ' All three files sit in one subfolder of the target.
        Assert.Equal(3, Directory.GetFiles(Directory.GetDirectories(target).Single()).Length)
        ' A backup file is named with " Version n" before its extension, for example plan a.txt at
        ' version 1 becomes plan a Version 1.txt.
        Assert.Equal("plan, first", written("plan a Version 1.txt"))
        Assert.Equal("plan, second", written("plan a Version 2.txt"))
        Assert.Equal("plan b", written("plan b Version 1.txt"))
    End Sub

    ''' <summary>Drops the paths on a picture of the Tools tab by its DragDrop handler.</summary>
    Friend Shared Sub DropOn(name As String, ParamArray paths() As String)
        ' Builds the same drop data as Drop, but hands it to the named handler, since the tools
        ' tab pictures may not be shown.
        Dim data As New DataObject()
        Dim list As New StringCollection()
        list.AddRange(paths)
        data.SetFileDropList(list)
        Handler(name, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    <Fact>
    Public Sub ToolsShowMD5AndWipeFiles()
        Dim root = Mounted()
        Dim files = Sources(root, "hash me.txt", "some text to hash", "wipe one.txt", "secret one", "wipe two.txt", "secret two")
        Dim expected As String
        Using md5 = System.Security.Cryptography.MD5.Create()
            ' BitConverter.ToString writes the hash as upper-case hex pairs separated by hyphens,
            ' the form the message and the clipboard are compared with.
            expected = BitConverter.ToString(md5.ComputeHash(File.ReadAllBytes(files(0))))
        End Using
        Dim message As String = Nothing, clip As String = Nothing
        ' The MD5 box is matched by its exact title, and its text is noted before OK is clicked.
        UI.Answer(Function(f) f.Text = "CaltaTor - MD5", Sub(f)
                                                              message = UI.MessageText(f)
                                                              UI.Click(f, "OK")
                                                          End Sub)
        UI.AnswerBox("CaltaTor - Wipe Files", "Yes")
        UI.Run(Sub()
                   DropOn("PictureBoxMD5_DragDrop", files(0))
                   ' The clipboard is read straight after the MD5 drop, before the wipe drop can
                   ' change anything.
                   clip = Clipboard.GetText()
                   DropOn("PictureBox_NukeFile_DragDrop", files(1), files(2))
               End Sub)
        Assert.StartsWith("MD5 = " & expected, message)
        Assert.Equal(expected, clip)
        Assert.Equal(0, UI.Pending())
        ' Both wiped files are gone, while the hashed file is kept.
        Assert.False(File.Exists(files(1)))
        Assert.False(File.Exists(files(2)))
        Assert.True(File.Exists(files(0)))
    End Sub

    <Fact>
    Public Sub SearchListsMatchesAndDoubleClickSelectsOne()
        Dim root = Mounted()
        Dim files = Sources(root, "report one.txt", "1", "summary.txt", "s")
        Dim folder = SourceFolder(root, "Docs Folder", Path.Combine("Sub", "report three.txt"), "notes.txt")
        Dim found As List(Of String) = Nothing, oneLetter As List(Of String) = Nothing
        Dim selectedFolder As String = Nothing, selectedFiles As List(Of String) = Nothing
        UI.Run(Sub()
                   SelectRoot()
                   Drop(False, files)
                   SelectRoot()
                   ' The folder drop adds a subfolder Sub, so search results include a file two
                   ' folders down.
                   Drop(True, folder)
                   Program.MainForm.TabControl_Files.SelectedTab = Program.MainForm.TabPageSearch
                   Dim search = Program.MainForm.FileSearch_TextBox
                   search.Text = "r"
                   ' The search is given 1500 ms to run before its list is read.
                   UI.Pump(1500)
                   oneLetter = Program.MainForm.LstFilesSearch.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
                   search.Text = "REP"
                   UI.Pump(1500)
                   found = Program.MainForm.LstFilesSearch.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
                   Program.MainForm.LstFilesSearch.Items.Cast(Of ListViewItem)().First(Function(i) i.Text.Contains("three")).Selected = True
                   ' A left double-click on a result opens its folder in the tree and selects the
                   ' file there.
                   Handler("LstFilesSearch_MouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
                   selectedFolder = Program.MainForm.Tv1.SelectedNode.Text
                   selectedFiles = Program.MainForm.LstFiles.SelectedItems.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
                   Program.MainForm.TabControl_Files.SelectedTab = Program.MainForm.TabPageAllFiles
               End Sub)
        ' A one-letter search lists nothing.
        Assert.Empty(oneLetter)
        ' Search is case-insensitive here, "REP" matches "report", and a file in a subfolder is
        ' listed by its path under the top folder.
        Assert.Equal({Path.Combine("Docs Folder", "Sub", "report three.txt"), "report one.txt"}, found.OrderBy(Function(n) n).ToArray())
        Assert.Equal("Sub", selectedFolder)
        Assert.Equal({"report three.txt"}, selectedFiles)
    End Sub

    <Fact>
    Public Sub DropFileAndFolderToDesktop()
        Dim root = Mounted()
        Dim files = Sources(root, "desk note.txt", "on the desk", "stay here.txt", "stays")
        Dim folder = SourceFolder(root, "Desk Folder", "inner one.txt", "inner two.txt")
        ' The user's desktop folder, as Mono finds it, is a new folder of this test.
        Dim desktop = Path.Combine(root, "Desktop")
        Directory.CreateDirectory(desktop)
        ' The environment variable is set to a folder of this test, and the assertion checks that
        ' the runtime honours it before the test relies on it.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desktop)
        Assert.Equal(desktop, Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        Dim shown As List(Of String) = Nothing
        UI.Run(Sub()
                   SelectRoot()
                   Drop(False, files)
                   SelectRoot()
                   Drop(True, folder)
                   Details("desk note.txt")
                   ' Ctrl+D writes the selected file to the desktop; the menu item below writes
                   ' the selected folder.
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.D)
                   SelectFolder("Desk Folder")
                   Program.MainForm.DropFolderToDesktop.PerformClick()
                   shown = CheckedOut()
               End Sub)
        Dim written = Directory.GetFiles(desktop, "*", SearchOption.AllDirectories)
        Assert.Equal("on the desk", File.ReadAllText(Path.Combine(desktop, "desk note.txt")))
        ' Nothing is left checked out after writing to the desktop.
        Assert.Empty(shown)
        Assert.Equal(3, written.Length)
        ' The folder is written inside a single new subfolder of the desktop.
        Assert.Equal(2, Directory.GetFiles(Path.Combine(Directory.GetDirectories(desktop).Single(), "Desk Folder")).Length)
        ' Only the start of the file name is matched, so any suffix the written file carries
        ' passes; the text is the relative path SourceFolder wrote.
        Assert.Equal("inner one.txt", File.ReadAllText(written.Single(Function(f) Path.GetFileName(f).StartsWith("inner one"))))
        Assert.Equal("inner two.txt", File.ReadAllText(written.Single(Function(f) Path.GetFileName(f).StartsWith("inner two"))))
    End Sub

    ''' <summary>The stored text of a top-folder file: opened, read and the check-out cancelled.</summary>
    Friend Shared Function StoredText(name As String) As String
        Dim text As String = Nothing
        UI.Run(Sub()
                   ' Opening checks the file out and writes its stored text to the working folder,
                   ' where it is read.
                   Details(name)
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
                   text = File.ReadAllText(Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, name))
                   SelectFiles(name)
                   ' Ctrl+Q cancels the check-out, so reading creates no new version and leaves no
                   ' lock; callers set up Opener first.
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.Q)
               End Sub)
        Return text
    End Function

    <Fact>
    Public Sub AddingAnExistingNameAsksKeepOverwriteOrCancel()
        Dim root = MountedWithFiles("same name.txt", "old text", "other file.txt", "other")
        Opener()
        ' The new source holds one name already in the workspace and one new name.
        Dim newer = Sources(root, "same name.txt", "new text", "fresh one.txt", "fresh")
        Dim question As String = Nothing
        UI.Answer(Function(f) f.Text = "CaltaTor - Delete Files?", Sub(f)
                                                                        question = UI.MessageText(f)
                                                                        ' Yes in this box keeps the stored file, and the new
                                                                        ' file is still added.
                                                                        UI.Click(f, "Yes")
                                                                    End Sub)
        Dim shown As List(Of String) = Nothing
        UI.Run(Sub()
                   SelectRoot()
                   Drop(False, newer)
                   SelectRoot()
                   shown = Listed()
               End Sub)
        Assert.Contains("same name.txt", question)
        Assert.Equal({"fresh one.txt", "other file.txt", "same name.txt"}, shown.OrderBy(Function(n) n).ToArray())
        ' After Yes the stored text is still the old one.
        Assert.Equal("old text", StoredText("same name.txt"))
        ' No overwrites the stored file.
        UI.AnswerBox("CaltaTor - Delete Files?", "No")
        UI.Run(Sub()
                   SelectRoot()
                   Drop(False, newer(0))
               End Sub)
        ' No queued answer is left, so the question was asked again.
        Assert.Equal(0, UI.Pending())
        Assert.Equal("new text", StoredText("same name.txt"))
        ' Cancel leaves it as it is.
        File.WriteAllText(newer(0), "third text")
        UI.AnswerBox("CaltaTor - Delete Files?", "Cancel")
        UI.Run(Sub()
                   SelectRoot()
                   Drop(False, newer(0))
               End Sub)
        Assert.Equal(0, UI.Pending())
        Assert.Equal("new text", StoredText("same name.txt"))
    End Sub

    <Fact>
    Public Sub PasteIntoARenamedFolderKeepsTheText()
        MountedWithFolders()
        Opener()
        ' A renamed folder has no folder of its name in the temporary working folder yet.
        AnswerInput("CaltaTor - Folder rename", "Archive Renamed")
        Dim inArchive As List(Of String) = Nothing
        UI.Run(Sub()
                   SelectFolder("Archive Box")
                   Program.MainForm.RenameDirectoryToolStripMenuItem1.PerformClick()
                   SelectFolder("Project Files")
                   SelectFiles("a one.txt")
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.C)
                   SelectFolder("Archive Renamed")
                   ' Ctrl+C in one folder and Ctrl+V in the renamed folder copy the file across.
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.V)
                   SelectFolder("Archive Renamed")
                   inArchive = Listed()
                   SelectFiles("a one.txt")
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
               End Sub)
        Assert.Equal({"a one.txt", "c three.txt"}, inArchive.OrderBy(Function(n) n).ToArray())
        ' The working copy is written under the renamed folder's name inside the temporary working
        ' folder, and holds the copied file's text.
        Assert.Equal("a one.txt", File.ReadAllText(Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, "Archive Renamed", "a one.txt")))
        ' The parts are joined in the temporary working folder, never beside the file system's root.
        Assert.False(Directory.Exists(Path.Combine(Path.GetPathRoot(GlobalVariables.CaltaTorLocalTempWorkingDirectory), "Archive Renamed")))
    End Sub

    <Fact>
    Public Sub DeletingACheckedOutFileIsRefused()
        ' The third file, "in use", has a name that is the first part of "in use.txt".
        MountedWithFiles("in use.txt", "busy", "idle file.txt", "idle", "in use", "begins the checked-out name")
        Opener()
        ' The delete attempt on the checked-out file is answered with OK, since it is refused with
        ' a message rather than asked about.
        UI.AnswerBox("CaltaTor - Delete a file", "OK")
        Dim shown As List(Of String) = Nothing
        UI.Run(Sub()
                   Details("in use.txt")
                   Key("LstFiles_KeyUp", Keys.Control Or Keys.O)
                   Details("in use.txt")
                   Key("LstFiles_KeyUp", Keys.Delete)
                   SelectRoot()
                   shown = Listed()
               End Sub)
        Assert.Equal(0, UI.Pending())
        ' The refusal message was seen, which tells the check-out is why nothing was deleted.
        Assert.Contains(UI.Seen, Function(s) s.Contains("The document is checked-out"))
        Assert.Equal({"idle file.txt", "in use", "in use.txt"}, shown.OrderBy(Function(n) n).ToArray())
        Dim store = Workspace.WS_CaltaTor_FragmentDirectory3(Workspace.Workspace_Current_Index)
        ' The checked-out file's two metadata files are still in store 3.
        Assert.Equal(2, Directory.GetFiles(store, "in use.txt.CaltaTorxM*").Length)
        ' A name that only begins the checked-out one is not checked out, so it is removed.
        UI.AnswerBox("CaltaTor - Delete a file", "Yes")
        shown = ListedAfterKey("in use", Keys.Delete)
        Assert.Equal(0, UI.Pending())
        Assert.Equal({"idle file.txt", "in use.txt"}, shown.OrderBy(Function(n) n).ToArray())
    End Sub

    ''' <summary>Presses the key on the named top-folder file and lists the top folder again.</summary>
    Private Shared Function ListedAfterKey(name As String, keyData As Keys) As List(Of String)
        Dim shown As List(Of String) = Nothing
        UI.Run(Sub()
                   Details(name)
                   Key("LstFiles_KeyUp", keyData)
                   SelectRoot()
                   shown = Listed()
               End Sub)
        Return shown
    End Function

    <Fact>
    Public Sub RenamingToATakenNameAsksAgain()
        MountedWithFiles("first.txt", "one", "second.txt", "two")
        AnswerInput("CaltaTor - File rename", "second.txt")
        ' When the message about a taken name appears, a new rename answer is queued before OK is
        ' clicked, so the input box that opens again is answered with third.txt.
        UI.Answer(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso UI.MessageText(f).StartsWith("This Filename exists already"),
                  Sub(f)
                      AnswerInput("CaltaTor - File rename", "third.txt")
                      UI.Click(f, "OK")
                  End Sub)
        Dim shown = ListedAfterKey("first.txt", Keys.F2)
        Assert.Equal(0, UI.Pending())
        ' The first rename attempt, to a taken name, changed nothing, and the second one renamed
        ' the file.
        Assert.Equal({"second.txt", "third.txt"}, shown.OrderBy(Function(n) n).ToArray())
    End Sub
End Class

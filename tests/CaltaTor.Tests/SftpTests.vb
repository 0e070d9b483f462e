''' <summary>SFTP workspaces on the three local SFTP accounts (tests/servers/start).</summary>
Public Class SftpTests

    ''' <summary>
    ''' CreateWorkspace queues an OK answer for the "Admin not initiated" box, so that box could
    ''' come and go without failing anything. Sftp.Seen lists the windows the creation met, and
    ''' checking it proves the box never came up.
    ''' </summary>
    <Fact>
    Public Sub CreateSftpWorkspace()
        Dim file = Sftp.CreateWorkspace("Cloud", False)
        Assert.DoesNotContain(Sftp.Seen, Function(s) s.Contains("Admin not initiated"))
        Assert.True(IO.File.Exists(file))
        ' EndSession sets the index back to 0, and this test treats 0 as no workspace held, so a
        ' created and mounted workspace must have an index above 0.
        Dim index = Workspace.Workspace_Current_Index
        Assert.True(index > 0)
        Assert.Equal("Cloud", Workspace.WS_Name(index))
        Assert.Equal(FileSystemCommandType.SFTP, Workspace.Workspace_ActiveFilesystemType)
        ' The root is a backslash path under each login's home. OnServer maps "\CaltaTor_ROOT_x"
        ' on server 2 to /home/caltator2/CaltaTor_ROOT_x on this machine.
        Dim root = Workspace.WS_SFTP_Root(index)
        Assert.StartsWith("\CaltaTor_ROOT_", root)
        For n = 1 To 3
            ' The admin's user record lies on all three servers.
            Assert.NotEmpty(Directory.GetFiles(Sftp.OnServer(n, root & "\" & UserLocalData.UserDirectory)))
        Next
    End Sub

    ''' <summary>
    ''' Each Sftp.Client(n) is read on the forms' thread from the Demo form's default instance, so
    ''' it is the connection the program itself holds.
    ''' </summary>
    <Fact>
    Public Sub MountLogsInAndExitLogsOut()
        Sftp.CreateWorkspace("Cloud", False)
        ' Creating mounts the workspace: each storage is logged in to its own account.
        For n = 1 To 3
            Assert.True(Sftp.Client(n).IsConnected)
            Assert.Equal("caltator" & n, Sftp.Client(n).UserName)
        Next
        ' Workspace_Exit_DoIt runs on the forms' thread, because it touches forms and the default
        ' instances there.
        UI.Run(Sub() Code_Base.Workspace_Exit_DoIt(Workspace.Workspace_Current_Index))
        For n = 1 To 3
            Assert.False(Sftp.Client(n).IsConnected)
        Next
    End Sub

    <Fact>
    Public Sub ReconnectReportsADownServer()
        Sftp.CreateWorkspace("Cloud", False)
        Dim index = Workspace.Workspace_Current_Index
        ' Server 2 goes down: nothing listens on its port any more.
        Workspace.WS_sftp_Port2(index) = "1"
        ' The failed login shows this box, and the queued OK answers it. Without an answer, the
        ' modal box would block ClickReconnect.
        UI.AnswerBox("CaltaTor - SFTP Login", "OK")
        Sftp.ClickReconnect()
        Assert.Contains(UI.Seen, Function(s) s.Contains("Login failed at SFTP Server 2"))
        ' Audit rows read as "action|status|file". Here the file column names the workspace and
        ' the server that failed.
        Assert.Contains("Login failed at SFTP Server 2|failed|Cloud:SFTP Server2", Sftp.AuditTrail())
        Assert.True(Sftp.Client(1).IsConnected)
        Assert.False(Sftp.Client(2).IsConnected)
        Assert.True(Sftp.Client(3).IsConnected)
        ' A failed reconnect leaves the drive statistics as they were: the global warning stays off.
        Dim warning = Function()
                          Dim shown As Boolean
                          UI.Run(Sub() shown = Program.MainForm.DriveStatusGlobalWarning_PictureBox.Visible)
                          Return shown
                      End Function
        Assert.False(warning())
        ' Server 3 down instead fails the reconnect as well.
        Workspace.WS_sftp_Port2(index) = Sftp.Port
        Workspace.WS_sftp_Port3(index) = "1"
        UI.AnswerBox("CaltaTor - SFTP Login", "OK")
        Sftp.ClickReconnect()
        Assert.Contains(UI.Seen, Function(s) s.Contains("Login failed at SFTP Server 3"))
        Assert.False(warning())
        ' Back up: Reconnect logs in to all three again.
        Workspace.WS_sftp_Port3(index) = Sftp.Port
        Sftp.ClickReconnect()
        ' The last reconnect needs no box answered, and the answers still queued are dropped here.
        UI.ClearAnswers()
        For n = 1 To 3
            Assert.True(Sftp.Client(n).IsConnected)
        Next
        Assert.False(warning())
    End Sub

    ''' <summary>
    ''' The deadline is set again for each server. A server with no upload makes this test wait up
    ''' to 20 seconds, in 200 ms steps, before the assert fails it.
    ''' </summary>
    <Fact>
    Public Sub AuditLogsLandOnEachServer()
        Sftp.CreateWorkspace("Cloud", False)
        Dim root = Workspace.WS_SFTP_Root(Workspace.Workspace_Current_Index)
        ' The log saver uploads in the background.
        For n = 1 To 3
            Dim logs = Sftp.OnServer(n, root & "\.CaltaTor.Logfiles")
            Dim until = Now.AddSeconds(20)
            Do Until (Directory.Exists(logs) AndAlso Directory.GetFiles(logs, "*.LxCaltaTor").Length > 0) OrElse Now > until
                Threading.Thread.Sleep(200)
            Loop
            Assert.NotEmpty(Directory.GetFiles(logs, "*.LxCaltaTor"))
        Next
    End Sub

    <Fact>
    Public Sub FileJobsOnTheServers()
        ' The workspace is made without a local cache, so a dropped file goes straight to the
        ' three servers.
        Sftp.CreateWorkspace("Cloud", False)
        Dim root = Workspace.WS_SFTP_Root(Workspace.Workspace_Current_Index)
        Dim source = Path.Combine(Path.GetTempPath(), "sftp-tests-src-" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Directory.CreateDirectory(source)
        File.WriteAllText(Path.Combine(source, "plan.txt"), "the first plan")
        Dim shown As List(Of String) = Nothing
        ' SelectRoot clears the tree selection before choosing node 0, so the root counts as newly
        ' selected each time. The second call, after the drop and the pump, makes the list show
        ' the uploaded file.
        UI.Run(Sub()
                   Sftp.SelectRoot()
                   Sftp.Drop(Path.Combine(source, "plan.txt"))
                   UI.Pump(200)
                   Sftp.SelectRoot()
                   shown = Program.MainForm.LstFiles.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
               End Sub)
        Assert.Equal({"plan.txt"}, shown)
        ' Metadata parts: server 1 holds A and B, server 2 A and C, server 3 B and C.
        Dim parts = {"AB", "AC", "BC"}
        For n = 1 To 3
            ' parts(n - 1) is a String, so For Each walks its characters. For n = 2, "AC" checks
            ' plan.txt.CaltaTorxMA and plan.txt.CaltaTorxMC on server 2.
            For Each part In parts(n - 1)
                Assert.True(File.Exists(Sftp.OnServer(n, root & "\plan.txt.CaltaTorxM" & part)), n & part)
            Next
            Assert.Equal(2, Directory.GetFiles(Sftp.OnServer(n, root), "*.CaltaTorxC?").Length)
        Next
        ' Check out: the working copy comes back from the fragments; check in: a second version.
        Sftp.Opener()
        ' The working copy is read from the program's local temp working folder. Sftp.Opener keeps
        ' the check-out from opening it in an editor.
        Dim working = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, "plan.txt")
        UI.Run(Sub()
                   Sftp.SelectFiles("plan.txt")
                   Sftp.Key(Keys.Control Or Keys.O)
               End Sub)
        Assert.Equal("the first plan", File.ReadAllText(working))
        File.WriteAllText(working, "the second plan")
        UI.Run(Sub()
                   Sftp.SelectFiles("plan.txt")
                   Sftp.Key(Keys.Control Or Keys.I)
               End Sub)
        ' The check-in takes the working copy away, so the second check-out below must rebuild it
        ' from the new fragments.
        Assert.False(File.Exists(working))
        For n = 1 To 3
            Assert.Equal(4, Directory.GetFiles(Sftp.OnServer(n, root), "*.CaltaTorxC?").Length)
        Next
        UI.Run(Sub()
                   Sftp.SelectFiles("plan.txt")
                   Sftp.Key(Keys.Control Or Keys.O)
               End Sub)
        Assert.Equal("the second plan", File.ReadAllText(working))
        UI.Run(Sub()
                   Sftp.SelectFiles("plan.txt")
                   ' The second check-out is cancelled through its menu item's handler, which is
                   ' private and reached by reflection.
                   GetType(Form_CaltaTor).GetMethod("CheckOutCancelToolStripMenuItem_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Program.MainForm, {Program.MainForm, EventArgs.Empty})
               End Sub)
        ' Delete: every part leaves the servers.
        UI.AnswerBox("CaltaTor - Delete a file", "Yes")
        UI.Run(Sub()
                   Sftp.SelectRoot()
                   Sftp.SelectFiles("plan.txt")
                   Program.MainForm.DeleteToolStripMenuItem.PerformClick()
                   Sftp.SelectRoot()
                   shown = Program.MainForm.LstFiles.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
               End Sub)
        UI.ClearAnswers()
        Assert.Empty(shown)
        For n = 1 To 3
            ' VB's Like matches metadata (M) and content (C) parts alike; its ? stands for exactly
            ' one character.
            Assert.Empty(Directory.GetFiles(Sftp.OnServer(n, root)).Where(Function(f) f Like "*.CaltaTorx[MC]?"))
        Next
    End Sub

    <Fact>
    Public Sub FoldersOnTheServers()
        Sftp.CreateWorkspace("Cloud", False)
        Dim root = Workspace.WS_SFTP_Root(Workspace.Workspace_Current_Index)
        Dim source = Path.Combine(Path.GetTempPath(), "sftp-tests-src-" & Guid.NewGuid().ToString("N").Substring(0, 6), "Project")
        Directory.CreateDirectory(source)
        File.WriteAllText(Path.Combine(source, "a.txt"), "in the project")
        ' The folder dialog is answered with a path ending in "Project", so the added folder has
        ' that name on every server.
        FileDialogs.AnswerFolderDialog(source)
        UI.Run(Sub()
                   Sftp.SelectRoot()
                   Program.MainForm.AddFolder.PerformClick()
               End Sub)
        UI.ClearAnswers()
        For n = 1 To 3
            Assert.NotEmpty(Directory.GetFiles(Sftp.OnServer(n, root & "\Project"), "a.txt.CaltaTorxM?"))
        Next
        UI.AnswerBox("CaltaTor - Delete a directory", "Yes")
        UI.Run(Sub()
                   Dim tree = Program.MainForm.Tv1
                   ' Collapsing and expanding the root makes the tree list its children again.
                   ' First throws if no "Project" node shows up.
                   tree.Nodes(0).Collapse()
                   tree.Nodes(0).Expand()
                   tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(t) t.Text = "Project")
                   Program.MainForm.Directory_Delete_ToolStripMenuItem.PerformClick()
               End Sub)
        UI.ClearAnswers()
        For n = 1 To 3
            Assert.False(Directory.Exists(Sftp.OnServer(n, root & "\Project")))
        Next
    End Sub

    <Fact>
    Public Sub SameServerLoginTwiceIsRefused()
        Program.FreshUser()
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, "anna", "Secret-1", "Secret-1"))
        Program.StartAndLogIn()
        ' Counts the directories in caltator1's home, so the test can show that the refused set-up
        ' left no new root there.
        Dim before = IO.Directory.GetDirectories("/home/caltator1").Length
        Sftp.AnswerNameAndPassword("Twice")
        UI.AnswerBox("CaltaTor - Create SFTP Workspace Failure", "OK")
        UI.Answer(Function(f) TypeOf f Is Form_Setup_Workspace AndAlso CType(f, Form_Setup_Workspace).WorkspaceName_Label.Text = "Twice",
                  Sub(f)
                      ' Servers 1 and 3 both caltator1 at 127.0.0.1.
                      Sftp.FillSftpTab(CType(f, Form_Setup_Workspace), False, "caltator1")
                      CType(f, Form_Setup_Workspace).Button_Save.PerformClick()
                      ' A refused set-up stays open, so Cancel closes it after Save.
                      CType(f, Form_Setup_Workspace).Button_Cancel.PerformClick()
                  End Sub)
        UI.Run(Sub() Program.MainForm.Button_Setup.PerformClick())
        Assert.Contains(UI.Seen, Function(s) s.Contains("Use 3 different Server-Login combinations"))
        ' Index 0 means no workspace was mounted.
        Assert.Equal(0, Workspace.Workspace_Current_Index)
        Assert.Equal(before, IO.Directory.GetDirectories("/home/caltator1").Length)
        UI.ClearAnswers()
    End Sub

    <Fact>
    Public Sub SyncCopiesNewFilesBothWaysAndShowsEachServersState()
        ' The true flag ticks the set-up's local-cache box. Fragments then go to local sync
        ' folders until a sync moves them.
        Sftp.CreateWorkspace("Cached", True)
        Dim index = Workspace.Workspace_Current_Index
        Dim root = Workspace.WS_SFTP_Root(index)
        Dim source = Path.Combine(Path.GetTempPath(), "sftp-tests-src-" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Directory.CreateDirectory(source)
        File.WriteAllText(Path.Combine(source, "plan.txt"), "the first plan")
        ' The fragments land in the local sync folders first, and on no server.
        UI.Run(Sub()
                   Sftp.SelectRoot()
                   Sftp.Drop(Path.Combine(source, "plan.txt"))
               End Sub)
        ' The empty first entry lets n index the array from 1 to 3. Each folder's "SYNCn" part is
        ' replaced with the upload root, giving the real local path.
        Dim local = Function(n As Integer) Replace({"", Workspace.WS_CaltaTor_FragmentDirectory1(index), Workspace.WS_CaltaTor_FragmentDirectory2(index), Workspace.WS_CaltaTor_FragmentDirectory3(index)}(n), "SYNC" & n, GlobalVariables.UploadDirectoryRoot)
        For n = 1 To 3
            Assert.Equal(2, Directory.GetFiles(local(n), "plan.txt.CaltaTorxM?").Length)
            Assert.Empty(Directory.GetFiles(Sftp.OnServer(n, root), "plan.txt.*"))
        Next
        ' Sync uploads them; a part that appears on a server later comes down with the next sync.
        Sync()
        ' File names are sorted and joined, so two folders compare equal when they hold the same
        ' parts, whatever order GetFiles returns.
        Dim names = Function(folder As String) String.Join(",", Directory.GetFiles(folder).Where(Function(f) f Like "*.CaltaTorx[MC]?").Select(AddressOf Path.GetFileName).OrderBy(Function(f) f))
        For n = 1 To 3
            Assert.Equal(names(local(n)), names(Sftp.OnServer(n, root)))
        Next
        Dim late = Sftp.OnServer(2, root & "\late.txt.CaltaTorxMA")
        File.WriteAllText(late, "from elsewhere")
        ' The write time is set a minute ahead, so this part counts as newer than anything the
        ' last sync saw.
        File.SetLastWriteTime(late, Now.AddMinutes(1))
        Sync()
        Assert.Equal("from elsewhere", File.ReadAllText(Path.Combine(local(2), "late.txt.CaltaTorxMA")))
        ' A part deleted here since the last sync goes to the server's trash instead of coming down again.
        Dim gone = Directory.GetFiles(local(1), "plan.txt.CaltaTorxM?").First()
        Dim served = Sftp.OnServer(1, root & "\" & Path.GetFileName(gone))
        ' The server's copy is set a minute back, so it is older than the sync just done. The
        ' local deletion then wins, and the part is not fetched again.
        File.SetLastWriteTime(served, Now.AddMinutes(-1))
        File.Delete(gone)
        Sync()
        Assert.False(File.Exists(gone))
        Assert.False(File.Exists(served))
    End Sub

    ''' <summary>The Sync button; waits until each server's label says its sync is done.</summary>
    Private Shared Sub Sync()
        For n = 1 To 3
            ' Each storage's sync message, indexes 1 to 3, is emptied before the button is
            ' clicked.
            GlobalVariables.Sync_message_storage(n) = ""
        Next
        ' Button7_Click is the Sync button's private handler, reached by reflection.
        UI.Run(Sub() GetType(Form_CaltaTor).GetMethod("Button7_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Program.MainForm, {Program.MainForm.Button7, EventArgs.Empty}))
        Dim shown As String() = Nothing
        Dim until = Now.AddSeconds(60)
        Do
            ' Each round pumps the forms' messages for 1.1 seconds and then reads the three
            ' labels. The loop stops when all three say "done" or after 60 seconds, and the assert
            ' then shows what the labels read.
            UI.Run(Sub()
                       UI.Pump(1100)
                       shown = {Program.MainForm.Sync_message_storage1_Label.Text, Program.MainForm.Sync_message_storage2_Label.Text, Program.MainForm.Sync_message_storage3_Label.Text}
                   End Sub)
        Loop Until shown.All(Function(t) t = "done") OrElse Now > until
        Assert.Equal({"done", "done", "done"}, shown)
    End Sub
End Class

''' <summary>
''' Workspaces on CaltaTor storage: the storage licence check, and behind it a hosted workspace whose
''' three storage places are rows of one table in the local MariaDB.
''' </summary>
Public Class HostedStorageTests

    ''' <summary>The rows one document part leaves: drive 1 holds parts A and B, 2 A and C, 3 B and C.</summary>
    Private Shared Function Parts(ByVal pathName As String, ByVal kind As String) As List(Of String)
        Return New List(Of String) From {
            "1|" & pathName & ".CaltaTorx" & kind & "A", "1|" & pathName & ".CaltaTorx" & kind & "B",
            "2|" & pathName & ".CaltaTorx" & kind & "A", "2|" & pathName & ".CaltaTorx" & kind & "C",
            "3|" & pathName & ".CaltaTorx" & kind & "B", "3|" & pathName & ".CaltaTorx" & kind & "C"}
    End Function

    Private Shared Function Sorted(ByVal ParamArray lists() As List(Of String)) As List(Of String)
        Dim all = lists.SelectMany(Function(l) l).ToList()
        all.Sort(StringComparer.Ordinal)
        Return all
    End Function

    ''' <summary>The content names (the random names the metadata points at) among the rows.</summary>
    Private Shared Function ContentNames(ByVal rows As List(Of String)) As List(Of String)
        Return rows.Where(Function(r) r.StartsWith("1|") AndAlso r.EndsWith(".CaltaTorxCA")).Select(Function(r) r.Substring(2, r.Length - 14)).ToList()
    End Function

    <Fact>
    Public Sub StorageLicenceIsRefusedAtSetUp()
        Dim folder As String = Nothing
        HostedStorage.Begin(folder)
        Dim opened = FileTests.Opener()
        ' The set-up dialog with CaltaTor storage chosen refuses the licence and stays open; its
        ' Help and Buy links open the vendor's page.
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW,
                  Sub(f)
                      Dim d = CType(f, Form_Password_DPW)
                      UI.ClickLink(d.LinkLabel1)
                      UI.ClickLink(d.SetupUpgradeLinkLabel2)
                      d.TextBox_workspacename.Text = "Hosted"
                      d.TextBox_Password.Text = "Disk#Pass1"
                      d.TextBox_Password2.Text = "Disk#Pass1"
                      d.CaltaTorStorage_RadioButton.Checked = True
                      d.StorageLicense_TextBox.Text = HostedStorage.Licence
                      f.BeginInvoke(New Action(Sub() d.Login_OK.PerformClick()))
                  End Sub)
        HostedStorage.AnswerBoxNoting("CaltaTor", "OK")
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW AndAlso HostedStorage.BoxTexts.Count > 0, Sub(f) CType(f, Form_Password_DPW).Cancel_Button.PerformClick())
        UI.Run(Sub() HostedStorage.Handler("Button_Setup_Click"))
        Assert.Equal({"Please enter a valid CaltaTor storage license."}, HostedStorage.BoxTexts)

        ' The storage check the set-up's Save runs asks the server only for a licence that decodes;
        ' this one is refused with the code's message and leaves no coordinates. Yes opens the shop.
        HostedStorage.AnswerBoxNoting("CaltaTor® Storage' ", "Yes")
        Dim created As Boolean = True
        UI.Run(Sub()
                   HostedStorage.AcceptedStorageAnswer()
                   created = Code_Base.Workspace_add_Button(StorageTabTypeSelectionValues.CaltaTor, HostedStorage.Licence)
               End Sub)
        Assert.False(created)
        Assert.StartsWith("This is not a valid storage license.", HostedStorage.BoxTexts(1))
        Assert.Equal({"", "", ""}, {GlobalVariables.CaltaTorStorage_Server_IP(1), GlobalVariables.CaltaTorStorage_Server_Login(2), GlobalVariables.CaltaTorStorage_Server_Password(3)})
        Assert.Equal(0, Workspace.Workspace_Current_Index)
        Assert.Equal({"http://www.caltator.example", "http://www.caltator.example", "http://www.vendor.example"}, FileTests.Opened(opened, 3))
    End Sub

    <Fact>
    Public Sub FileJobsOnAHostedWorkspaceLandInTheTable()
        Dim folder As String = Nothing
        Dim root = HostedStorage.Begin(folder)
        HostedStorage.CreateAndMount(root, folder)
        Dim plan = Path.Combine(folder, "plan.txt")
        File.WriteAllText(plan, "first version of the plan")

        ' Add (a drop on the file list) and list.
        Dim listed As String = Nothing
        UI.Run(Sub()
                   Assert.True(Code_Base.DragDropHandle({plan}, False))
                   listed = HostedStorage.Listed()
               End Sub)
        Assert.Equal("plan.txt", listed)
        Dim rows = HostedStorage.Rows(root)
        Dim first = ContentNames(rows).Single()
        Assert.Equal(Sorted(Parts("plan.txt", "M"), Parts(first, "C")), rows)

        ' Check out: the working copy in temp and a lock on each storage place.
        Dim work = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, "plan.txt")
        Dim checkedOut As Integer
        UI.Run(Sub()
                   HostedStorage.SelectFile("plan.txt")
                   Program.MainForm.CheckOutToolStripMenuItem.PerformClick()
                   checkedOut = Program.MainForm.ListView_CheckOutDocuments.Items.Count
               End Sub)
        Assert.Equal(1, checkedOut)
        Assert.Equal("first version of the plan", File.ReadAllText(work))
        Assert.Equal(3, HostedStorage.Rows(root, "file_pathname like '.CaltaTor.Checkout/%.Checkout'").Count)

        ' Check in a changed copy: a second content version, the lock gone.
        File.WriteAllText(work, "second version of the plan")
        UI.Run(Sub()
                   HostedStorage.SelectFile("plan.txt")
                   Program.MainForm.CheckInToolStripMenuItem.PerformClick()
                   checkedOut = Program.MainForm.ListView_CheckOutDocuments.Items.Count
               End Sub)
        Assert.Equal(0, checkedOut)
        Assert.Empty(HostedStorage.Rows(root, "file_pathname like '.CaltaTor.Checkout/%'"))
        rows = HostedStorage.Rows(root)
        Dim second = ContentNames(rows).Single(Function(n) n <> first)
        Assert.Equal(Sorted(Parts("plan.txt", "M"), Parts(first, "C"), Parts(second, "C")), rows)

        ' Rename, then copy and paste into the same folder, then delete the renamed file.
        HostedStorage.AnswerInput("CaltaTor - File rename", "notes.txt")
        UI.AnswerBox("CaltaTor - Delete a file", "Yes")
        UI.Run(Sub()
                   HostedStorage.SelectFile("plan.txt")
                   Program.MainForm.RenameToolStripMenuItem.PerformClick()
                   Code_FileOperations.GetFiles("", True)
                   listed = HostedStorage.Listed()
               End Sub)
        Assert.Equal("notes.txt", listed)
        Assert.Equal(Sorted(Parts("notes.txt", "M"), Parts(first, "C"), Parts(second, "C")), HostedStorage.Rows(root))
        UI.Run(Sub()
                   HostedStorage.SelectFile("notes.txt")
                   Program.MainForm.CopyToolStripMenuItem.PerformClick()
                   Program.MainForm.PasteToolStripMenuItem.PerformClick()
                   listed = HostedStorage.Listed()
               End Sub)
        Assert.Equal("notes.txt,notes (2).txt", listed)
        Dim copyName = "notes (2).txt"
        rows = HostedStorage.Rows(root)
        Dim copied = ContentNames(rows).Single(Function(n) n <> first AndAlso n <> second)
        Assert.Equal(Sorted(Parts("notes.txt", "M"), Parts(copyName, "M"), Parts(first, "C"), Parts(second, "C"), Parts(copied, "C")), rows)
        UI.Run(Sub()
                   HostedStorage.SelectFile("notes.txt")
                   Program.MainForm.DeleteToolStripMenuItem.PerformClick()
                   listed = HostedStorage.Listed()
               End Sub)
        Assert.Equal(copyName, listed)
        Assert.Equal(Sorted(Parts(copyName, "M"), Parts(copied, "C")), HostedStorage.Rows(root))
    End Sub

    <Fact>
    Public Sub FolderJobsOnAHostedWorkspaceLandInTheTable()
        Dim folder As String = Nothing
        Dim root = HostedStorage.Begin(folder)
        Dim slot = HostedStorage.CreateAndMount(root, folder)
        For Each name In {"Docs", "Inbox"}
            Directory.CreateDirectory(Path.Combine(folder, name))
            File.WriteAllText(Path.Combine(folder, name, name.ToLower() & ".txt"), "in " & name)
        Next
        Dim folderRows = "file_name = '' and file_pathname not like '.CaltaTor.%'"
        Dim tree = Function(node As TreeNode) As String
                       Code_FileOperations.GetFolders(node)
                       Return String.Join(",", node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                   End Function

        ' Create: folders dropped on the file list are added with their files.
        Dim folders As String = Nothing
        UI.Run(Sub()
                   Assert.True(Code_Base.DragDropHandle({Path.Combine(folder, "Docs"), Path.Combine(folder, "Inbox")}, False))
                   folders = tree(Program.MainForm.Tv1.Nodes(0))
               End Sub)
        Assert.Equal("Docs,Inbox", folders)
        Assert.Equal({"1|Docs", "1|Inbox", "2|Docs", "2|Inbox", "3|Docs", "3|Inbox"}, HostedStorage.Rows(root, folderRows))
        Assert.Equal(12, HostedStorage.Rows(root, "file_path = 'Docs'").Count)

        ' While the second storage place refuses its login, moving Inbox into Docs is refused and
        ' nothing moves.
        UI.AnswerBox("CaltaTor - Move a Folder", "OK")
        UI.Run(Sub()
                   Workspace.WS_sftp_Password2(slot) = "not the password"
                   Code_FileOperations.TreeZoom_Folder("Inbox")
                   Program.MainForm.CutFolder_ToolStripMenuItem.PerformClick()
                   Code_FileOperations.TreeZoom_Folder("Docs")
                   Program.MainForm.PasteFolder_ToolStripMenuItem.PerformClick()
                   Workspace.WS_sftp_Password2(slot) = "pw_caltator_sql2"
               End Sub)
        Assert.Contains(UI.Seen, Function(s) s.Contains("Failed to reach server."))
        Assert.Equal(12, HostedStorage.Rows(root, "file_path = 'Inbox'").Count)

        ' Rename Docs to Papers, then move Inbox into Papers.
        HostedStorage.AnswerInput("CaltaTor - Folder rename", "Papers")
        UI.Run(Sub()
                   Code_FileOperations.TreeZoom_Folder("Docs")
                   Program.MainForm.RenameDirectoryToolStripMenuItem1.PerformClick()
                   Code_FileOperations.TreeZoom_Folder("Inbox")
                   Program.MainForm.CutFolder_ToolStripMenuItem.PerformClick()
                   Code_FileOperations.TreeZoom_Folder("Papers")
                   Program.MainForm.PasteFolder_ToolStripMenuItem.PerformClick()
                   folders = tree(Program.MainForm.Tv1.Nodes(0)) & "/" & tree(Program.MainForm.Tv1.Nodes(0).Nodes(0))
               End Sub)
        Assert.Equal("Papers/Inbox", folders)
        Assert.Equal(12, HostedStorage.Rows(root, "file_path = 'Papers'").Count)
        Assert.Equal(12, HostedStorage.Rows(root, "file_path = 'Papers/Inbox'").Count)
        Assert.Empty(HostedStorage.Rows(root, "file_path in ('Docs', 'Inbox')"))

        ' Delete Papers with all it holds.
        UI.AnswerBox("CaltaTor - Delete a directory", "Yes")
        UI.Run(Sub()
                   Code_FileOperations.TreeZoom_Folder("Papers")
                   Program.MainForm.Directory_Delete_ToolStripMenuItem.PerformClick()
                   folders = tree(Program.MainForm.Tv1.Nodes(0))
               End Sub)
        Assert.Equal("", folders)
        ' What stays is each added folder's own row (parent ""): the given SQL of rename, move and
        ' delete changes the rows below a folder, and nothing reads a folder row back.
        Assert.Equal(HostedStorage.Rows(root, folderRows), HostedStorage.Rows(root))
    End Sub

    <Fact>
    Public Sub DriveStatisticsAndReconnectReachTheDatabase()
        Dim folder As String = Nothing
        Dim root = HostedStorage.Begin(folder)
        Dim slot = HostedStorage.CreateAndMount(root, folder)
        Dim warning As Boolean
        Dim failures = Function() Program.MainForm.ListView_AuditTrail.Items.Cast(Of ListViewItem)().Where(Function(i) i.SubItems(2).Text = "Drive Availability Test" AndAlso i.SubItems(3).Text = "Failed").Select(Function(i) i.SubItems(4).Text).ToList()
        Dim failed As List(Of String) = Nothing
        UI.Run(Sub()
                   HostedStorage.Handler("UpdateStats_Click")
                   warning = Program.MainForm.DriveStatusGlobalWarning_PictureBox.Visible
                   failed = failures()
               End Sub)
        Assert.False(warning)
        Assert.Empty(failed)
        ' The second storage place refuses the login: Reconnect's ping fails and the warning shows;
        ' Update's probe fails too.
        UI.Run(Sub()
                   Workspace.WS_sftp_Password2(slot) = "not the password"
                   HostedStorage.Handler("Reconnect_Button_Click")
                   warning = Program.MainForm.DriveStatusGlobalWarning_PictureBox.Visible
                   HostedStorage.Handler("UpdateStats_Click")
                   failed = failures()
                   Workspace.WS_sftp_Password2(slot) = "pw_caltator_sql2"
               End Sub)
        Assert.True(warning)
        Assert.Equal({"WS" & root & ":" & GlobalVariables.CaltaTorDirectory2}, failed)
    End Sub

    <Fact>
    Public Sub AuditLogUploadReplacesTheEarlierCopy()
        Dim folder As String = Nothing
        Dim root = HostedStorage.Begin(folder)
        Dim slot = HostedStorage.CreateAndMount(root, folder)
        Dim name = GlobalVariables.StartDateTime & "_" & GlobalVariables.LogRandomAppendix & "_" & GlobalVariables.FileExtension_Logfile
        Dim snapshot = Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, name)
        Dim copies = Function() HostedStorage.Rows(root, "file_pathname = '.CaltaTor.Logfiles/" & name & "'", "concat(servernr, '|', convert(file_content using utf8mb4))")
        Dim uploaded = Function()
                           Dim text = File.ReadAllText(snapshot)
                           Return copies().SequenceEqual({"1|" & text, "2|" & text, "3|" & text})
                       End Function
        HostedStorage.WaitFor(uploaded)
        Dim before = File.ReadAllText(snapshot)
        UI.Run(Sub() Code_Logfiles.LogFileAddEntry_main("Audit check", 1, "plan.txt", CStr(slot)))
        Assert.StartsWith(before, File.ReadAllText(snapshot))
        HostedStorage.WaitFor(uploaded)
        Assert.Contains(";Audit check;plan.txt", copies()(0))
        ' Each upload reads a copy of the log (a random upper-case name beside it) and deletes it.
        Assert.DoesNotContain(Directory.GetFiles(GlobalVariables.CaltaTorLocalTempWorkingDirectory), Function(f) Text.RegularExpressions.Regex.IsMatch(Path.GetFileName(f), "^[A-Z0-9]{25,}$"))
    End Sub

    <Fact>
    Public Sub LargeFileLandsWholeAfterTheAnalyzeDialogWasClosed()
        Dim folder As String = Nothing
        Dim root = HostedStorage.Begin(folder)
        HostedStorage.CreateAndMount(root, folder)
        ' Closing the Analyze dialog sets GlobalInterrupt, which the add-files path never resets.
        UI.Answer(Function(f) TypeOf f Is Form_Consistency_Check, Sub(f) CType(f, Form_Consistency_Check).Close_form_Button.PerformClick())
        UI.Run(Sub() HostedStorage.Handler("analyze_Button_Click"))
        Assert.Contains(UI.Seen, Function(t) t.StartsWith("Form_Consistency_Check:"))
        Assert.True(GlobalVariables.GlobalInterrupt)
        Dim big = Path.Combine(folder, "big.bin")
        Dim bytes(1500000) As Byte
        Dim random As New Random(7)
        random.NextBytes(bytes)
        File.WriteAllBytes(big, bytes)
        UI.Run(Sub() Assert.True(Code_Base.DragDropHandle({big}, False)))
        ' Each third (500 KB) goes up in 256 KB chunks; every row holds all of its bytes.
        Dim sizes = HostedStorage.Rows(root, "file_pathname like '%.CaltaTorxC_'", "concat(file_size_Byte, '=', length(file_content))")
        Assert.Equal(6, sizes.Count)
        Assert.All(sizes, Sub(s) Assert.True(s.Split("="c)(0) = s.Split("="c)(1) AndAlso CLng(s.Split("="c)(1)) > 262144, s))
        UI.Run(Sub()
                   HostedStorage.SelectFile("big.bin")
                   Program.MainForm.CheckOutToolStripMenuItem.PerformClick()
               End Sub)
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, "big.bin")))
    End Sub

    <Fact>
    Public Sub CreationNeedsThreeDistinctReachableStoragePlaces()
        Dim folder As String = Nothing
        Dim root = HostedStorage.Begin(folder)
        Dim created As Boolean = True
        ' Two storage places with the same address and login are refused before any server is asked.
        HostedStorage.AnswerBoxNoting("CaltaTor - Create SFTP Workspace Failure", "OK")
        UI.Run(Sub() created = HostedStorage.Create("Twice" & root, root, Sub() GlobalVariables.CaltaTorStorage_Server_Login(3) = "caltator_sql1"))
        Assert.False(created)
        ' A storage place that refuses the login stops the creation too.
        HostedStorage.AnswerBoxNoting("CaltaTor - Creating workspace failure", "OK")
        UI.Run(Sub() created = HostedStorage.Create("Refused" & root, root, Sub() GlobalVariables.CaltaTorStorage_Server_Password(3) = "not the password"))
        Assert.False(created)
        Assert.Equal({"Use 3 different Server-Login combinations. Try again", "Workspace failed. "}, HostedStorage.BoxTexts)
        Assert.DoesNotContain(UI.Seen, Function(t) t.StartsWith("DialogForm:"))
        Assert.Empty(Directory.GetFiles(folder))
    End Sub
End Class

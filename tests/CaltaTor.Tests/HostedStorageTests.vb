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
        ' The set-up dialog with CaltaTor storage chosen refuses the licence and stays open.
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW,
                  Sub(f)
                      Dim d = CType(f, Form_Password_DPW)
                      d.TextBox_workspacename.Text = "Hosted"
                      d.TextBox_Password.Text = "Disk#Pass1"
                      d.TextBox_Password2.Text = "Disk#Pass1"
                      d.CaltaTorStorage_RadioButton.Checked = True
                      d.StorageLicense_TextBox.Text = HostedStorage.Licence
                      f.BeginInvoke(New Action(Sub() d.Login_OK.PerformClick()))
                  End Sub)
        HostedStorage.AnswerBoxNoting("CaltaTor", "OK")
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW AndAlso HostedStorage.BoxTexts.Count > 0, Sub(f) CType(f, Form_Password_DPW).Cancel_Button.PerformClick())
        ' The Setup button's handler (called directly: under Mono the main window can stay disabled
        ' after the log-in dialog, so PerformClick would not reach it).
        UI.Run(Sub() GetType(Form_CaltaTor).GetMethod("Button_Setup_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Program.MainForm, {Program.MainForm.Button_Setup, EventArgs.Empty}))
        Assert.Equal({"Please enter a valid CaltaTor storage license."}, HostedStorage.BoxTexts)

        ' The storage check the set-up's Save runs asks the server only for a licence that decodes;
        ' this one is refused with the code's message and leaves no coordinates.
        HostedStorage.AnswerBoxNoting("CaltaTor® Storage' ", "No")
        Dim created As Boolean = True
        UI.Run(Sub()
                   HostedStorage.AcceptedStorageAnswer()
                   created = Code_Base.Workspace_add_Button(StorageTabTypeSelectionValues.CaltaTor, HostedStorage.Licence)
               End Sub)
        Assert.False(created)
        Assert.StartsWith("This is not a valid storage license.", HostedStorage.BoxTexts(1))
        Assert.Equal({"", "", ""}, {GlobalVariables.CaltaTorStorage_Server_IP(1), GlobalVariables.CaltaTorStorage_Server_Login(2), GlobalVariables.CaltaTorStorage_Server_Password(3)})
        Assert.Equal(0, Workspace.Workspace_Current_Index)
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
        Dim copyName = listed.Split(","c).Single(Function(n) n <> "notes.txt")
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
End Class

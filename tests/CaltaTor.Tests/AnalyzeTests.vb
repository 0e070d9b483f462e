''' <summary>Analyze tab: drive statistics, consistency check and rebuild, information panels.</summary>
Public Class AnalyzeTests
    Implements IDisposable

    ''' <summary>
    ''' What a new process starts without: the document last shown (a later test's empty selection
    ''' must not meet it) and the cached file lists of this test's workspace.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        GlobalVariables.FileInfo_FileOnDisplay = ""
        Code_Base.PathCacheEmpty()
    End Sub

    ''' <summary>Creates and mounts a local workspace (FileTests.Mounted) and adds the files through the drop path.</summary>
    Private Shared Function MountedWorkspace(ParamArray names As String()) As String
        Dim root = FileTests.Mounted()
        Dim sources = Path.Combine(root, "sources")
        Directory.CreateDirectory(sources)
        Dim files = names.Select(Function(n) Path.Combine(sources, n)).ToArray()
        For Each f In files
            File.WriteAllText(f, "Content of " & Path.GetFileName(f) & " " & New String("x"c, 100))
        Next
        If files.Length > 5 Then UI.AnswerBox("CaltaTor - Directory and File selection", "Yes")
        If files.Length > 0 Then UI.Run(Sub() Assert.True(DragDropHandle(files, False)))
        Return root
    End Function

    ''' <summary>Answers the consistency dialog once its check has ended: notes its rows, then runs the action (e.g. a click).</summary>
    Private Shared Sub WhenCheckEnds(ByVal rows As List(Of String), ByVal action As Action(Of Form_Consistency_Check))
        UI.Answer(Function(f) TypeOf f Is Form_Consistency_Check, Sub(f)
                                                                      Dim c = CType(f, Form_Consistency_Check)
                                                                      If Not c.Close_form_Button.Enabled Then
                                                                          WhenCheckEnds(rows, action)
                                                                          Return
                                                                      End If
                                                                      rows.Clear()
                                                                      rows.AddRange(c.ConsistencyCheckFiles.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text))
                                                                      action(c)
                                                                  End Sub)
    End Sub

    ''' <summary>Brings the Analyze tab to the front, so its buttons can be clicked.</summary>
    Private Shared Sub AnalyzeTab()
        Program.MainForm.SuperTabControl1.SelectedTabIndex = 0
        Program.MainForm.SuperTabControl3.SelectedTabIndex = 2
        Assert.True(Program.MainForm.UpdateStats.CanSelect)
    End Sub

    ''' <summary>
    ''' The status images are blank here (no resources), so each gets its own colour, red = 30 x its index;
    ''' a bullet's colour then tells which image it shows (3 green, 4 yellow, 5 red, 6 grey).
    ''' </summary>
    Private Shared Sub MarkBullets()
        Dim list As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
        For i = 0 To Program.MainForm.ImageList_Status.Images.Count - 1
            Dim b As New Drawing.Bitmap(16, 16)
            Using g = Drawing.Graphics.FromImage(b)
                g.Clear(Drawing.Color.FromArgb(255, 30 * i, 0, 0))
            End Using
            list.Images.Add(b)
        Next
        Program.MainForm.ImageList_Status = list
    End Sub

    Private Shared Function Bullet(ByVal box As PictureBox) As Integer
        Return CInt(CType(box.Image, Drawing.Bitmap).GetPixel(8, 8).R / 30)
    End Function

    Private Shared Function Storage(ByVal n As Integer) As String
        Dim index = Workspace.Workspace_Current_Index
        Return {Workspace.WS_CaltaTor_FragmentDirectory1(index), Workspace.WS_CaltaTor_FragmentDirectory2(index), Workspace.WS_CaltaTor_FragmentDirectory3(index)}(n - 1)
    End Function

    <Fact>
    Public Sub UpdateShowsTheThreeStoragePlaces()
        MountedWorkspace()
        Dim f As Form_CaltaTor = Nothing
        UI.Run(Sub()
                   f = Program.MainForm
                   AnalyzeTab()
                   MarkBullets()
                   f.UpdateStats.PerformClick()
                   Assert.Equal({3, 3, 3, 3, 3, 3, 3, 3, 3}, {f.Drive1_online_PictureBox, f.Drive2_online_PictureBox, f.Drive3_online_PictureBox, f.Drive1_speed_PictureBox, f.Drive2_speed_PictureBox, f.Drive3_speed_PictureBox, f.Dashboard_online_PictureBox, f.Dashboard_speed_PictureBox, f.Dashboard_capacity_PictureBox}.Select(AddressOf Bullet).ToArray())
                   Assert.False(f.DriveStatusGlobalWarning_PictureBox.Visible)
                   Assert.Equal(Storage(2), f.Stats_Drive2_Label.Text)
                   ' The small information panel told what ran, and closed when it ended.
                   Assert.Equal({"Drive 1|OK", "Drive 2|OK", "Drive 3|OK"}, f.InfoPanelMainScreenListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text).ToArray())
                   Assert.Equal(Cursors.Arrow, f.Cursor)
               End Sub)
    End Sub

    ''' <summary>The content fragments of a storage place (one document per test, so all of them belong to it).</summary>
    Private Shared Function Fragments(ByVal n As Integer, ByVal ext As String) As String()
        Return Directory.GetFiles(Storage(n), "*" & ext).Where(Function(f) Not Path.GetFileName(f).Contains(".txt")).ToArray()
    End Function

    Private Shared Function Check(ByVal button As Func(Of Form_CaltaTor, Button)) As List(Of String)
        Dim rows As New List(Of String)
        WhenCheckEnds(rows, Sub(c) c.Close_form_Button.PerformClick())
        UI.Run(Sub()
                   AnalyzeTab()
                   button(Program.MainForm).PerformClick()
               End Sub)
        Assert.Equal(0, UI.Pending())
        Return rows
    End Function

    <Fact>
    Public Sub AnalyzeListsEveryFileWithItsResult()
        MountedWorkspace("plan.txt", "memo.txt")
        Assert.Equal({"..\memo.txt Version 1|OK", "..\plan.txt Version 1|OK"}, Check(Function(f) f.analyze_Button).OrderBy(Function(r) r).ToArray())
    End Sub

    <Fact>
    Public Sub RebuildWritesBackADeletedFragment()
        MountedWorkspace("plan.txt")
        Dim lost = Fragments(2, ".CaltaTorxCA").Single()
        Dim content = File.ReadAllBytes(lost)
        File.Delete(lost)
        Assert.Equal({"..\plan.txt Version 1|Inconsistent - can be fixed"}, Check(Function(f) f.analyze_Button))
        Assert.False(File.Exists(lost))
        Assert.Equal({"..\plan.txt Version 1|OK - fixed"}, Check(Function(f) f.AnalyzeRepair_Button))
        Assert.Equal(content, File.ReadAllBytes(lost))
        Assert.Equal({"..\plan.txt Version 1|OK"}, Check(Function(f) f.analyze_Button))
    End Sub

    <Fact>
    Public Sub AFileMissingFromTwoPlacesFails()
        MountedWorkspace("plan.txt")
        File.Delete(Fragments(1, ".CaltaTorxCA").Single())
        File.Delete(Fragments(2, ".CaltaTorxCA").Single())
        Assert.Equal({"..\plan.txt Version 1|Failed"}, Check(Function(f) f.AnalyzeRepair_Button))
    End Sub
    <Fact>
    Public Sub AbortStopsARunningCheck()
        Dim names = Enumerable.Range(1, 12).Select(Function(i) "doc" & i & ".txt").ToArray()
        MountedWorkspace(names)
        Dim rows As New List(Of String)
        Dim closeEnabled As Boolean
        UI.Answer(Function(f) TypeOf f Is Form_Consistency_Check, Sub(f)
                                                                      Dim c = CType(f, Form_Consistency_Check)
                                                                      ' Close is disabled while the check runs; Abort stops it.
                                                                      closeEnabled = c.Close_form_Button.Enabled
                                                                      c.Abort_button.PerformClick()
                                                                      WhenCheckEnds(rows, Sub(c2)
                                                                                              closeEnabled = Not closeEnabled And c2.Close_form_Button.Enabled And Not c2.Abort_button.Enabled
                                                                                              c2.Close_form_Button.PerformClick()
                                                                                          End Sub)
                                                                  End Sub)
        UI.Run(Sub()
                   AnalyzeTab()
                   Program.MainForm.analyze_Button.PerformClick()
               End Sub)
        Assert.InRange(rows.Count, 1, names.Length - 1)
        Assert.True(closeEnabled)
    End Sub

    <Fact>
    Public Sub TheAllFilesCheckFailsWhenAnyFileFails()
        Dim root = MountedWorkspace("a.txt")
        Dim partOfA = Fragments(1, ".CaltaTorxCA").Single()
        Dim other = Path.Combine(root, "sources", "b.txt")
        File.WriteAllText(other, "Content of b")
        UI.Run(Sub() Assert.True(DragDropHandle({other}, False)))
        Dim partOfB = Fragments(1, ".CaltaTorxCA").Single(Function(f) f <> partOfA)
        ' Whichever file the check takes last, one file missing part A in two places fails the whole check.
        For Each part In {partOfA, partOfB}
            Dim lost = {part, Path.Combine(Storage(2), Path.GetFileName(part))}
            Dim saved = lost.Select(Function(f) File.ReadAllBytes(f)).ToArray()
            Array.ForEach(lost, AddressOf File.Delete)
            UI.Run(Sub()
                       Dim repaired As Boolean
                       Assert.False(Code_Base.ConsistencyCheck(True, False, repaired, ConsistencyCheckAction.MetaFileAndAllContentFiles, False))
                   End Sub)
            For i = 0 To lost.Length - 1
                File.WriteAllBytes(lost(i), saved(i))
            Next
        Next
    End Sub

    <Fact>
    Public Sub AnalyzeAndRebuildOfTheSelectedFile()
        MountedWorkspace("plan.txt")
        Dim lost = Fragments(3, ".CaltaTorxCC").Single()
        File.Delete(lost)
        UI.AnswerBox("CaltaTor - File Analysis", "OK")
        UI.Run(Sub()
                   Dim f = Program.MainForm
                   f.LstFiles.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "plan.txt").Selected = True
                   f.CheckConsistency_ToolStripMenuItem.PerformClick()
               End Sub)
        Assert.Contains(UI.Seen, Function(t) t.Contains("Consistency Check Results for: plan.txt") AndAlso t.Contains("All Snippets exist: True"))
        Assert.True(File.Exists(lost))
    End Sub
    <Fact>
    Public Sub InformationPanelsShowWhatRunsAndCloseWhenItEnds()
        MountedWorkspace("plan.txt")
        ' The progress panel was up while the file was added, and is gone now.
        Assert.Contains(UI.Seen, Function(t) t.StartsWith("Form_InformationPanel:"))
        UI.Run(Sub()
                   Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is Form_InformationPanel AndAlso f.Visible)
                   Assert.True(Program.MainForm.SuperTabControl1.Enabled)
               End Sub)
        ' The small panel lists the steps, and closes (the wait cursor goes) with the dialog.
        Dim steps As New List(Of String)
        WhenCheckEnds(New List(Of String), Sub(c)
                                               steps.AddRange(Program.MainForm.InfoPanelMainScreenListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text))
                                               c.Close_form_Button.PerformClick()
                                           End Sub)
        UI.Run(Sub()
                   AnalyzeTab()
                   Program.MainForm.analyze_Button.PerformClick()
                   Assert.Equal(Cursors.Arrow, Program.MainForm.Cursor)
               End Sub)
        ' The dialog's last step, the drive statistics, is what the panel shows when the check has ended.
        Assert.Equal({"Drive 1|OK", "Drive 2|OK", "Drive 3|OK"}, steps)
    End Sub
End Class

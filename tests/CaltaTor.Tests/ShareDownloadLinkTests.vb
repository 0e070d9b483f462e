Imports System.Text.RegularExpressions

''' <summary>Share Download Link: files offloaded to the upload server (the licence-server stand-in), a link list, the licence's limits.</summary>
Public Class ShareDownloadLinkTests

    ''' <summary>
    ''' Returns the upload folder's subfolders, or an empty array while that folder does not exist
    ''' yet. A test takes this before and after a share, and equal arrays mean no upload folder was
    ''' created. Assert.Equal compares the arrays element by element.
    ''' </summary>
    Private Shared Function UploadFolders() As String()
        Return If(Directory.Exists(LicenseServerStandIn.UploadFolder), Directory.GetDirectories(LicenseServerStandIn.UploadFolder), New String() {})
    End Function

    ''' <summary>A mounted workspace with this many files in its top folder, all of them selected.</summary>
    Private Shared Sub StartWithSelectedFiles(ByVal count As Integer)
        LicenseServerStandIn.EnsureRunning()
        Dim root = FileTests.Mounted()
        ' The range is flattened into name, content pairs, so a count of 2 gives {"file 1.txt",
        ' "text 1", "file 2.txt", "text 2"}.
        Dim files = FileTests.Sources(root, Enumerable.Range(1, count).SelectMany(Function(i) {"file " & i & ".txt", "text " & i}).ToArray())
        ' This answer is queued only for more than five files, where a selection box is expected.
        ' An answer that is queued but never used would leave UI.Pending above zero in the tests
        ' that check it.
        If count > 5 Then UI.AnswerBox("CaltaTor - Directory and File selection", "Yes")
        Dim selected As Integer
        ' Every step runs in one UI.Run on the forms' thread, and the selection count is read
        ' there. It is asserted only after UI.Run returns.
        UI.Run(Sub()
                   FileTests.SelectRoot()
                   FileTests.Drop(False, files)
                   FileTests.SelectRoot()
                   FileTests.SelectFiles(FileTests.Listed().ToArray())
                   selected = MainForm.LstFiles.SelectedItems.Count
               End Sub)
        Assert.Equal(count, selected)
    End Sub

    Private Shared Sub ShareSelected()
        ' This only clicks the menu item. The answers for the dialogs it opens must be queued
        ' before this call, because the poll timer hands them out while the click runs.
        UI.Run(Sub() MainForm.Offload_ToolStripMenuItem.PerformClick())
    End Sub

    ''' <summary>Fills the upload dialog and starts the upload once the answer has returned, so the dialogs that follow are answered too.</summary>
    Private Shared Sub AnswerUploadDialog(ByVal title As String)
        UI.Answer(Function(f) TypeOf f Is Form_upload, Sub(f)
                                                           CType(f, Form_upload).TextBox_LinkTitle.Text = title
                                                           CType(f, Form_upload).RadioButton_24h.Checked = True
                                                           ' The click is posted with BeginInvoke rather than
                                                           ' made here, so this handler returns first. The
                                                           ' dialogs the upload then opens are matched by the
                                                           ' timer in its later ticks.
                                                           f.BeginInvoke(New Action(Sub() UI.Click(f, "Generate link now")))
                                                       End Sub)
    End Sub

    <Fact>
    Public Sub TwoSharedFilesLandInTheUploadFolderWithALinkList()
        LicenseServerStandIn.EnsureRunning()
        FileTests.MountedWithFiles("plan one.txt", "the first plan", "budget two.txt", "budget of May")
        AnswerUploadDialog("Plans for May")
        UI.AnswerBox("CaltaTor - Offloading", "OK")
        ' These are filled inside the lambda on the forms' thread and read after UI.Run returns.
        Dim link As String = Nothing, checkedOut As List(Of String) = Nothing
        UI.Run(Sub()
                   FileTests.SelectFiles("plan one.txt", "budget two.txt")
                   MainForm.Offload_ToolStripMenuItem.PerformClick()
                   ' The link is read from the clipboard on the same thread, right after the
                   ' share.
                   link = Clipboard.GetText()
                   checkedOut = FileTests.CheckedOut()
               End Sub)

        ' Zero pending answers means both the upload dialog and the offloading box appeared and
        ' were answered.
        Assert.Equal(0, UI.Pending())
        ' Group 1 captures the upload's folder name and group 2 the link list's file name. Both
        ' are reused below to find the files on disk.
        Dim m = Regex.Match(link, "^https://license\.vendor\.example/up/linklist\.aspx\?file=(\w+)/(linklist\.html)$")
        Assert.True(m.Success, link)
        Dim folder = Path.Combine(LicenseServerStandIn.UploadFolder, m.Groups(1).Value)
        Assert.Equal("the first plan", File.ReadAllText(Path.Combine(folder, "plan one.txt")))
        Assert.Equal("budget of May", File.ReadAllText(Path.Combine(folder, "budget two.txt")))
        Dim linkList = File.ReadAllText(Path.Combine(folder, m.Groups(2).Value))
        Assert.Contains("https://license.vendor.example/up/download.aspx?file=" & m.Groups(1).Value & "/plan one.txt", linkList)
        Assert.Contains("https://license.vendor.example/up/download.aspx?file=" & m.Groups(1).Value & "/budget two.txt", linkList)
        ' The .upload file lies beside the folder and is read as key@value lines. The expected
        ' values follow from the 24h button and the title set in AnswerUploadDialog.
        Dim upload = File.ReadAllLines(folder & ".upload")
        Assert.Contains("expirationdateinh@24", upload)
        Assert.Contains("uploadmemo@Plans for May", upload)
        Assert.Contains(upload, Function(l) l.StartsWith("activated@"))
        ' The check-outs for the upload are cancelled: no working copy, no lock.
        Assert.Empty(checkedOut)
        Assert.False(File.Exists(Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, "plan one.txt")))
        Dim locks = Path.Combine(Workspace.WS_CaltaTor_FragmentDirectory1(Workspace.Workspace_Current_Index), ".CaltaTor.Checkout")
        Assert.Empty(Directory.GetFiles(locks))
    End Sub

    <Fact>
    Public Sub MoreFilesThanTheFreeVersionAllowsAreRefused()
        StartWithSelectedFiles(4)
        ' The licence is set after the files are selected, so only the share itself runs under the
        ' free version.
        LicenseIdentification.WhoAmI = CaltaTor_Version.Free_for_personal_use
        Dim before = UploadFolders()
        Dim opened = FileTests.Opener()
        AnswerUploadDialog("Four files")
        UI.AnswerBox("New CaltaTor® Upgrade now' ", "Yes")

        ShareSelected()

        ' This requires that the upgrade box appeared and was answered with Yes, as well as the
        ' upload dialog.
        Assert.Equal(0, UI.Pending())
        Assert.Equal(before, UploadFolders())
        ' The test expects the Yes on the upgrade box to open this one address.
        Assert.Equal({"http://www.caltator.example"}, FileTests.Opened(opened, 1))
    End Sub

    <Fact>
    Public Sub MoreThanFifteenFilesAreRefusedOnEveryLicence()
        ' Sixteen files is one more than the test's name allows. Because that is more than five,
        ' StartWithSelectedFiles also answers the selection box.
        StartWithSelectedFiles(16)
        LicenseIdentification.WhoAmI = CaltaTor_Version.Enterprise
        Dim before = UploadFolders()
        AnswerUploadDialog("Sixteen files")
        ' The refusal is expected as an offloading box answered with OK. Pending must reach zero,
        ' so the box has to appear.
        UI.AnswerBox("CaltaTor - Offloading", "OK")

        ShareSelected()

        Assert.Equal(0, UI.Pending())
        Assert.Equal(before, UploadFolders())
    End Sub

    <Fact>
    Public Sub CancellingTheUploadDialogUploadsNothing()
        StartWithSelectedFiles(2)
        Dim before = UploadFolders()
        ' Only the upload form gets an answer here. Any dialog that appears after Cancel would
        ' stay open until UI.Run times out.
        UI.Answer(Function(f) TypeOf f Is Form_upload, Sub(f) UI.Click(f, "Cancel"))

        ShareSelected()

        Assert.Equal(0, UI.Pending())
        Assert.Equal(before, UploadFolders())
    End Sub
End Class

''' <summary>Creates SFTP workspaces on the three local accounts caltator1..3 (127.0.0.1:2222).</summary>
Public Module Sftp
    Public Const Port As String = "2222"
    ''' <summary>The windows the last creation met.</summary>
    Public Seen As New List(Of String)

    ''' <summary>
    ''' The program's SFTP connection to storage n, held by the Demo form's default instance (default
    ''' instances are per thread: read on the forms' thread).
    ''' </summary>
    Public Function Client(ByVal n As Integer) As KellermanSoftware.NetSFtpLibrary.SFTP
        Dim c As KellermanSoftware.NetSFtpLibrary.SFTP = Nothing
        UI.Run(Sub() c = CaltaTor.My.MyProject.Forms.Demo._sftpCaltaTor(n))
        Return c
    End Function

    ''' <summary>The Analyze tab's Reconnect button (its handler: the tab is not on screen).</summary>
    Public Sub ClickReconnect()
        UI.Run(Sub() GetType(Form_CaltaTor).GetMethod("Reconnect_Button_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Program.MainForm, {Program.MainForm.Reconnect_Button, EventArgs.Empty}))
    End Sub

    ''' <summary>The main form's audit trail, read on the forms' thread.</summary>
    Public Function AuditTrail() As List(Of String)
        Dim rows As List(Of String) = Nothing
        UI.Run(Sub() rows = Program.AuditTrail())
        Return rows
    End Function

    ''' <summary>Where a remote path ("\X" = login home/X) of server n lies on this machine.</summary>
    Public Function OnServer(ByVal n As Integer, ByVal remote As String) As String
        Return "/home/caltator" & n & "/" & remote.Replace("\", "/").TrimStart("/"c)
    End Function

    ''' <summary>Fills the set-up dialog's SFTP tab with the three accounts (server 3 may be given).</summary>
    Public Sub FillSftpTab(ByVal f As Form_Setup_Workspace, ByVal useLocalCache As Boolean, Optional ByVal user3 As String = "caltator3")
        ' The test's own licence: a licensed version shows the SFTP tab.
        LicenseIdentification.WhoAmI = CaltaTor_Version.Professional
        LicenseHandling.GUISettingForLicenseAndWorkspaceType(False, -1)
        f.TabControl_storagetype.SelectedIndex = 1
        Dim users = {"caltator1", "caltator2", user3}
        Dim boxes = {New TextBoxBase() {f.SFTPIP_TextBox1, f.SFTPPort_TextBox1, f.SFTPUser_TextBox1, f.SFTPPassword_TextBox1},
                     New TextBoxBase() {f.SFTPIP_TextBox2, f.SFTPPort_TextBox2, f.SFTPUser_TextBox2, f.SFTPPassword_TextBox2},
                     New TextBoxBase() {f.SFTPIP_TextBox3, f.SFTPPort_TextBox3, f.SFTPUser_TextBox3, f.SFTPPassword_TextBox3}}
        For i = 0 To 2
            boxes(i)(0).Text = "127.0.0.1"
            boxes(i)(1).Text = Port
            boxes(i)(2).Text = users(i)
            boxes(i)(3).Text = "pw_" & users(i)
        Next
        f.SFTP_UseLocalCache_CheckBox.Checked = useLocalCache
        ' A single-user workspace, whatever an earlier set-up chose.
        f.TeamFunctionsDisabledRadioButton.Checked = True
    End Sub

    ''' <summary>Answers the workspace name and password, then takes the expert set-up.</summary>
    Public Sub AnswerNameAndPassword(ByVal name As String)
        UI.Answer(Function(f) TypeOf f Is Form_Password_DPW, Sub(f)
                                                                 Dim d = CType(f, Form_Password_DPW)
                                                                 d.TextBox_workspacename.Text = name
                                                                 d.TextBox_Password.Text = "Wsp-pass1"
                                                                 d.TextBox_Password2.Text = "Wsp-pass1"
                                                                 d.GoToExpert_Button.PerformClick()
                                                             End Sub)
    End Sub

    ''' <summary>
    ''' A new user starts the program, cancels the first set-up, then creates an SFTP workspace with
    ''' the Setup button; returns the workspace file.
    ''' </summary>
    Public Function CreateWorkspace(ByVal name As String, ByVal useLocalCache As Boolean) As String
        Program.FreshUser()
        UI.Answer(Function(f) TypeOf f Is Form_Password_CPW, Sub(f) Program.FillCPW(f, "anna", "Secret-1", "Secret-1"))
        Program.StartAndLogIn()
        UI.AnswerBox("CaltaTor - Admin not initiated", "OK")
        Dim folder = Path.Combine(Path.GetTempPath(), "sftp-tests-" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, name & ".CaltaTor")
        AnswerNameAndPassword(name)
        ' The set-up dialog is answered once its Load has taken the name (the name dialog opens inside it).
        UI.Answer(Function(f) TypeOf f Is Form_Setup_Workspace AndAlso CType(f, Form_Setup_Workspace).WorkspaceName_Label.Text = name, Sub(f)
                                                                    FillSftpTab(CType(f, Form_Setup_Workspace), useLocalCache)
                                                                    CType(f, Form_Setup_Workspace).Button_Save.PerformClick()
                                                                    ' A refused set-up stays open: the test closes it.
                                                                    If f.Visible Then CType(f, Form_Setup_Workspace).Button_Cancel.PerformClick()
                                                                End Sub)
        FileDialogs.AnswerFileDialog("CaltaTor - Save the Workspace File", file)
        Try
            UI.Run(Sub()
                       Program.MainForm.Button_Setup.PerformClick()
                       UI.Pump(300)
                   End Sub)
        Finally
            Seen = UI.Seen.ToList()
            UI.ClearAnswers()
        End Try
        Return file
    End Function

    ''' <summary>Drops the paths on the file list as a file manager would (its DragDrop handler).</summary>
    Public Sub Drop(ParamArray paths() As String)
        Dim data As New DataObject()
        Dim list As New System.Collections.Specialized.StringCollection()
        list.AddRange(paths)
        data.SetFileDropList(list)
        Dim args As New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(Form_CaltaTor).GetMethod("LstFiles_DragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Program.MainForm, {Program.MainForm, args})
    End Sub

    ''' <summary>Selects the tree's root node, so the file list shows the top folder.</summary>
    Public Sub SelectRoot()
        Program.MainForm.Tv1.SelectedNode = Nothing
        Program.MainForm.Tv1.SelectedNode = Program.MainForm.Tv1.Nodes(0)
    End Sub

    ''' <summary>Selects the listed files with these names, and only them.</summary>
    Public Sub SelectFiles(ByVal ParamArray names() As String)
        For Each item As ListViewItem In Program.MainForm.LstFiles.Items
            item.Selected = names.Contains(item.Text)
            If item.Selected Then item.Focused = True
        Next
    End Sub

    ''' <summary>Presses keys on the file list (its KeyUp handler).</summary>
    Public Sub Key(ByVal keys As Keys)
        GetType(Form_CaltaTor).GetMethod("LstFiles_KeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Program.MainForm, {Program.MainForm, New KeyEventArgs(keys)})
    End Sub

    ''' <summary>An xdg-open in PATH that opens nothing, so a checked-out file starts no editor.</summary>
    Public Sub Opener()
        Dim dir = Path.Combine(Path.GetTempPath(), "sftp-tests-opener")
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "exit 0" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(dir, "xdg-open")).WaitForExit()
        If Not Environment.GetEnvironmentVariable("PATH").Split(":"c).Contains(dir) Then Environment.SetEnvironmentVariable("PATH", dir & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub
End Module

''' <summary>Local workspaces: create, mount, switch and unmount.</summary>
Public Class LocalWorkspaceTests

    <Fact>
    Public Sub CreateFromFirstRun()
        Program.FreshUser()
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
                                                                 FileDialogs.AnswerFolderDialog(root)
                                                                 d.SelectDrive_Button.PerformClick()
                                                                 d.Login_OK.PerformClick()
                                                             End Sub)
        FileDialogs.AnswerFileDialog("CaltaTor - Save the Workspace File", Path.Combine(root, "Private.CaltaTor"))
        Try
            UI.Run(Sub()
                       Program.MainForm.Show()
                       UI.Pump(500)
                   End Sub)
        Finally
            UI.ClearAnswers()
        End Try
        Assert.True(File.Exists(Path.Combine(root, "Private.CaltaTor")))
        Dim index = Workspace.Workspace_Current_Index
        Assert.True(index > 0)
        Assert.Equal("Private", Workspace.WS_Name(index))
        Assert.StartsWith(Path.Combine(root, "D1"), Workspace.WS_CaltaTor_FragmentDirectory1(index))
        ' The admin's user record lies in all three storage places.
        For Each storage In {Workspace.WS_CaltaTor_FragmentDirectory1(index), Workspace.WS_CaltaTor_FragmentDirectory2(index), Workspace.WS_CaltaTor_FragmentDirectory3(index)}
            Assert.NotEmpty(Directory.GetFiles(Path.Combine(storage, UserLocalData.UserDirectory)))
        Next
    End Sub
End Class

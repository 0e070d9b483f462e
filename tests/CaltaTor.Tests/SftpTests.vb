''' <summary>SFTP workspaces on the three local SFTP accounts (tests/servers/start).</summary>
Public Class SftpTests

    <Fact>
    Public Sub CreateSftpWorkspace()
        UI.AnswerBox("CaltaTor - Admin not initiated", "OK")
        Dim file = Sftp.CreateWorkspace("Cloud", False)
        Console.WriteLine(String.Join(vbLf, Program.AuditTrail()))
        Assert.True(IO.File.Exists(file))
        Dim index = Workspace.Workspace_Current_Index
        Assert.True(index > 0)
        Assert.Equal("Cloud", Workspace.WS_Name(index))
        Assert.Equal(FileSystemCommandType.SFTP, Workspace.Workspace_ActiveFilesystemType)
        Dim root = Workspace.WS_SFTP_Root(index)
        Assert.StartsWith("\CaltaTor_ROOT_", root)
        For n = 1 To 3
            Assert.True(Directory.Exists(Sftp.OnServer(n, root)))
        Next
    End Sub
End Class

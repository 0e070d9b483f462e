''' <summary>SFTP workspaces on the three local SFTP accounts (tests/servers/start).</summary>
Public Class SftpTests

    <Fact>
    Public Sub CreateSftpWorkspace()
        Dim file = Sftp.CreateWorkspace("Cloud", False)
        Assert.DoesNotContain(Sftp.Seen, Function(s) s.Contains("Admin not initiated"))
        Assert.True(IO.File.Exists(file))
        Dim index = Workspace.Workspace_Current_Index
        Assert.True(index > 0)
        Assert.Equal("Cloud", Workspace.WS_Name(index))
        Assert.Equal(FileSystemCommandType.SFTP, Workspace.Workspace_ActiveFilesystemType)
        Dim root = Workspace.WS_SFTP_Root(index)
        Assert.StartsWith("\CaltaTor_ROOT_", root)
        For n = 1 To 3
            ' The admin's user record lies on all three servers.
            Assert.NotEmpty(Directory.GetFiles(Sftp.OnServer(n, root & "\" & UserLocalData.UserDirectory)))
        Next
    End Sub
End Class

' Routes each file and directory operation to one of three backends: the local disk through
' System.IO, an SFTP server through SFTP_File, or a SQL store through SQL_File. Nearly every
' public method starts by passing its path to GetStorageTypeAndNicePath. That function picks the
' backend from the SFTP1/SFTP2/SFTP3 prefix and from the workspace's file system type and hoster.
' For remote storage it rewrites the path in place into a path relative to the matched fragment
' directory, and it returns a drive number from 1 to 3. Remote writes and reads go through a
' temporary file under GlobalVariables.CaltaTorLocalTempWorkingDirectory, which is removed with
' FileNuke afterwards. Most failures come back as False, Nothing, an empty string or a SystemLog
' entry, but several local branches let exceptions reach the caller.
Imports System.Drawing.Imaging
Imports System.IO
Imports DevComponents.DotNetBar
Imports MySql.Data.MySqlClient
Imports System.Web.HttpUtility

Module FAC

    Public Function FileAccessController_FileExists(ByVal PathFile As String, ForceCheckinLocalFilesystem As Boolean, workspaceindex As Int32) As Boolean
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        Dim exists As Boolean
        If PathFile = String.Empty Then Return False
        ' GetStorageTypeAndNicePath takes PathFile by reference, so after this call the SFTP and
        ' SQL branches receive the path relative to its fragment directory, while local types keep
        ' the full path because that function returns before changing it.
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(PathFile, DriveNumber, workspaceindex)
        ' CaltaTorSQL_via_local paths are handled the same way as ordinary local paths.
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            Return System.IO.File.Exists(PathFile)
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
            Return SFTP_File.FileAccessController_SFTP_FileExists(DriveNumber, PathFile, workspaceindex)
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
            Return SQL_File.FileAccessController_SQL_FileExists(DriveNumber, PathFile, workspaceindex, exists)
        End If
        ' Reached for any storage type with no branch above, such as SFTP_via_local or the default
        ' value returned for a negative workspace index.
        Return False
    End Function

    ''' <summary>
    ''' Counts how many of the three fragment directories contain relPath, giving 0 to 3. If any
    ''' drive is not ready, nothing is checked, 0 is returned and errorflag is set, so 0 alone does
    ''' not mean the directory is missing.
    ''' </summary>
    Public Function FileAccessController_DirectoryExistsInCaltaTor(ByVal relPath As String, WorkspaceIndex As Int32, ByRef errorflag As Boolean) As Integer
        Dim dr1, dr2, dr3 As Boolean
        Dim DirCountCaltaTor As Integer = 0
        ' Readiness is checked on the configured fragment directory roots, not on relPath, so all
        ' three drives must be reachable before any of them is probed.
        dr1 = DriveReady_(Workspace.WS_CaltaTor_FragmentDirectory1(WorkspaceIndex), WorkspaceIndex)
        dr2 = DriveReady_(Workspace.WS_CaltaTor_FragmentDirectory2(WorkspaceIndex), WorkspaceIndex)
        dr3 = DriveReady_(Workspace.WS_CaltaTor_FragmentDirectory3(WorkspaceIndex), WorkspaceIndex)

        If dr1 And dr2 And dr3 Then
            Dim ad, bd, cd As String
            ' Each candidate keeps its fragment directory prefix so that DirectoryExists can route
            ' it through GetStorageTypeAndNicePath to the right backend and drive number. For
            ' example, if relPath "docs" exists under directories 1 and 3 only, the count is 2.
            ad = System.IO.Path.Combine(Workspace.WS_CaltaTor_FragmentDirectory1(WorkspaceIndex), relPath)
            bd = System.IO.Path.Combine(Workspace.WS_CaltaTor_FragmentDirectory2(WorkspaceIndex), relPath)
            cd = System.IO.Path.Combine(Workspace.WS_CaltaTor_FragmentDirectory3(WorkspaceIndex), relPath)

            Dim ExistsFlag1 As Boolean = FAC.FileAccessController_DirectoryExists(ad, WorkspaceIndex)
            If ExistsFlag1 = True Then DirCountCaltaTor += 1
            ExistsFlag1 = FAC.FileAccessController_DirectoryExists(bd, WorkspaceIndex)
            If ExistsFlag1 = True Then DirCountCaltaTor += 1
            ExistsFlag1 = FAC.FileAccessController_DirectoryExists(cd, WorkspaceIndex)
            If ExistsFlag1 = True Then DirCountCaltaTor += 1

        End If
        ' errorflag reports readiness only. When all drives are ready and none holds relPath, the
        ' result is 0 and errorflag is False.
        If dr1 And dr2 And dr3 Then
            errorflag = False
        Else
            errorflag = True
        End If
        Return DirCountCaltaTor
    End Function

    ''' <summary>
    ''' Uses the same routing as FileExists, but an empty path is not rejected first. It is
    ''' classified like any other path and, having no SFTP prefix, goes to Directory.Exists.
    ''' </summary>
    Public Function FileAccessController_DirectoryExists(ByVal Path As String, WorkspaceIndex As Int32) As Boolean
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        Dim a As Boolean
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(Path, DriveNumber, WorkspaceIndex)
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            a = System.IO.Directory.Exists(Path)
            Return a
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
            a = SFTP_File.FileAccessController_SFTP_DirectoryExists(DriveNumber, Path, WorkspaceIndex)
            Return a
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
            a = SQL_File.FileAccessController_SQL_DirectoryExists(DriveNumber, Path, WorkspaceIndex)
            Return a
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns -1 for a storage type with no branch, so callers can tell it apart from an empty
    ''' directory, which gives 0. The local branch has no Try, so a missing directory or denied
    ''' access throws to the caller.
    ''' </summary>
    Public Function FileAccessController_DirectoryGetFiles_Count(ByVal Path As String, ByVal SearchPattern As String, ByVal SearchOption As System.IO.SearchOption, ByVal WorkspaceIndex As Integer) As Long
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        Dim a As Long
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(Path, DriveNumber, WorkspaceIndex)
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            ' GetFiles builds the full array of matching paths before it is counted, so a
            ' recursive search over a large tree holds every name in memory at once.
            a = System.IO.Directory.GetFiles(Path, SearchPattern, SearchOption).LongCount
            Return a
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
            a = SFTP_File.FileAccessController_SFTP_DirectoryGetFiles_Count(DriveNumber, Path, SearchPattern, SearchOption, WorkspaceIndex)
            Return a
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
            a = SQL_File.FileAccessController_SQL_DirectoryGetFiles_Count(DriveNumber, Path, SearchPattern, SearchOption, WorkspaceIndex)
            Return a
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Returns True when the local directory already existed or was just created. CreateDirectory
    ''' also creates any missing parent directories. Local failures are logged with the tag 132 and
    ''' give False instead of an exception.
    ''' </summary>
    Public Function FileAccessController_DirectoryCreate(ByVal AbsDirPath As String, ByVal WorkspaceIndex As Int32) As Boolean
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(AbsDirPath, DriveNumber, WorkspaceIndex)
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            Try
                If Not System.IO.Directory.Exists(AbsDirPath) Then
                    System.IO.Directory.CreateDirectory(AbsDirPath)
                End If
            Catch ex As Exception
                SystemLog(ex.Message & " 132", True)
                Return False
            End Try
            Return True
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
            Return SFTP_File.FileAccessController_SFTP_DirectoryCreate(DriveNumber, AbsDirPath, WorkspaceIndex)
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
            Return SQL_File.FileAccessController_SQL_DirectoryCreate(DriveNumber, AbsDirPath, WorkspaceIndex)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Has no result, so a failed local delete shows up only as a log entry with tag 133. A storage
    ''' type with no branch does nothing.
    ''' </summary>
    Public Sub FileAccessController_FileDelete(ByVal PathFile As String, ByVal WorkspaceIndex As Int32)
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(PathFile, DriveNumber, WorkspaceIndex)
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            Try
                Call FileNuke(PathFile, 2)
            Catch ex As Exception
                SystemLog(ex.Message & " 133", True)
            End Try
            Return
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
            SFTP_File.FileAccessController_SFTP_FileDelete(DriveNumber, PathFile, WorkspaceIndex)
            Return
        End If

        If FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
            SQL_File.FileAccessController_SQL_FileDelete(DriveNumber, PathFile, WorkspaceIndex)
            Return
        End If
    End Sub

    ''' <summary>
    ''' Unlike FileDelete, the local branch does not catch exceptions. A missing directory, or a
    ''' non-empty one with recursive False, throws to the caller.
    ''' </summary>
    Public Sub FileAccessController_DirectoryDelete(ByVal PathFile As String, ByVal recursive As Boolean, ByVal WorkspaceIndex As Integer)
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(PathFile, DriveNumber, WorkspaceIndex)
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            System.IO.Directory.Delete(PathFile, recursive)
            Return
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
            SFTP_File.FileAccessController_SFTP_DirectoryDelete(DriveNumber, PathFile, recursive, WorkspaceIndex)
            Return
        End If

        If FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
            SQL_File.FileAccessController_SQL_DirectoryDelete(DriveNumber, PathFile, recursive, WorkspaceIndex)
            Return
        End If
    End Sub


    ''' <summary>
    ''' An empty result comes back as Nothing, not as a zero-length array, so callers must test for
    ''' Nothing before reading Length. A local error also gives Nothing, so Nothing means either no
    ''' matches or a failure.
    ''' </summary>
    Public Function FileAccessController_DirectoryGetFiles(ByVal PathFile As String, ByVal SearchPattern As String, ByVal SearchOption As System.IO.SearchOption, WorkspaceIndex As Int32) As String()
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        Dim FilesArray As String() = Nothing
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(PathFile, DriveNumber, WorkspaceIndex)

        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            Try
                FilesArray = System.IO.Directory.GetFiles(PathFile, SearchPattern, SearchOption)
                If FilesArray.Length = 0 Then FilesArray = Nothing
            Catch ex As Exception
                SystemLog("FileAccessController_DirectoryGetFiles " & ex.Message.ToString, True)
                FilesArray = Nothing
            End Try
        Else
            If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
                FilesArray = SFTP_File.FileAccessController_SFTP_DirectoryGetFiles(DriveNumber, PathFile, SearchPattern, SearchOption, WorkspaceIndex)
                ' The null-conditional test leaves a Nothing from the SFTP backend as Nothing
                ' instead of throwing on Length.
                If FilesArray?.Length = 0 Then FilesArray = Nothing
            Else
                If FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
                    FilesArray = SQL_File.FileAccessController_SQL_DirectoryGetFiles(DriveNumber, PathFile, SearchPattern, SearchOption, WorkspaceIndex)
                    If FilesArray.Length = 0 Then FilesArray = Nothing
                End If
            End If
        End If
        Return FilesArray
    End Function

    ''' <summary>
    ''' Follows the opposite convention to DirectoryGetFiles: a local failure gives an empty array,
    ''' and Nothing is returned only for a storage type with no branch. ErrorsDetected is passed by
    ''' reference to the SFTP and SQL backends but stays local to this function.
    ''' </summary>
    Public Function FileAccessController_DirectoryGetDirectories(ByVal PathFile As String, ByVal SearchPattern As String, ByVal SearchOption As System.IO.SearchOption, WorkspaceIndex As Int32) As String()
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        Dim DirectoriesArray As String()
        Dim ErrorsDetected As Boolean = False
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(PathFile, DriveNumber, WorkspaceIndex)
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            Try
                DirectoriesArray = System.IO.Directory.GetDirectories(PathFile, SearchPattern, SearchOption)
            Catch ex As Exception
                ' New String(-1) {} is a zero-length array, so a caller can loop over the result
                ' of a failed local listing without a Nothing check.
                DirectoriesArray = New String(-1) {}
            End Try
            Return DirectoriesArray
        Else
            If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
                DirectoriesArray = SFTP_File.FileAccessController_SFTP_DirectoryGetDirectories(DriveNumber, PathFile, SearchPattern, SearchOption, ErrorsDetected, WorkspaceIndex)
                If DirectoriesArray.Length = 0 Then
                End If
                Return DirectoriesArray
            Else
                If FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
                    DirectoriesArray = SQL_File.FileAccessController_SQL_DirectoryGetDirectories(DriveNumber, PathFile, SearchPattern, SearchOption, ErrorsDetected, WorkspaceIndex)
                    If DirectoriesArray.Length = 0 Then
                    End If
                    Return DirectoriesArray
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Renames only within one kind of storage. An SFTP path on either side gives False. Two local
    ''' sides use the VB Rename on the original full paths. A CaltaTorSQL source needs the same
    ''' drive number on both sides, and then the backend receives the relative paths. A mixed local
    ''' and SQL pair gives False.
    ''' </summary>
    Public Function FileAccessController_FileRename(ByVal OldPathFile As String, ByVal NewPathFile As String, ByVal WorkspaceIndex As Int32) As Boolean
        Dim FsControllerFileSystemCommandTypeSource, FsControllerFileSystemCommandTypeDestination As FileSystemCommandType
        Dim DriveNumberSource, DriveNumberDestination As Integer
        Dim sftpsource, sftpdestination As Boolean
        Dim S, D As String
        ' S and D are working copies because GetStorageTypeAndNicePath rewrites its path argument.
        ' The parameters keep the full paths for the local Rename call and for the log message.
        S = OldPathFile
        D = NewPathFile
        sftpsource = False
        FsControllerFileSystemCommandTypeSource = GetStorageTypeAndNicePath(S, DriveNumberSource, WorkspaceIndex)
        FsControllerFileSystemCommandTypeDestination = GetStorageTypeAndNicePath(D, DriveNumberDestination, WorkspaceIndex)
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.SFTP Then
            sftpsource = True
        End If
        sftpdestination = False
        If FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.SFTP Then
            sftpdestination = True
        End If
        If sftpsource = True Or sftpdestination = True Then Return False
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL_via_local Then
            If FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.CaltaTorSQL_via_local Then
                Try
                    Rename(OldPathFile, NewPathFile)
                    Return True
                Catch ex As Exception
                    SystemLog("File rename failed " & OldPathFile & " " & NewPathFile, True)
                    Return False
                End Try
            End If
        Else
            If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL Then
                ' A destination outside every fragment directory keeps DriveNumber -1, which never
                ' equals a source drive matched as 1 to 3, so that rename is refused with False.
                If DriveNumberDestination = DriveNumberSource Then
                    Return SQL_File.FileAccessController_SQL_FileRename(DriveNumberDestination, S, D, WorkspaceIndex)
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Follows the same storage rules as FileRename: SFTP on either side or a mixed local and SQL
    ''' pair gives False, and a SQL rename needs one drive number on both sides.
    ''' </summary>
    Public Function FileAccessController_DirectoryRename(ByVal OldPath As String, ByVal NewPath As String, ByVal WorkspaceIndex As Int32) As Boolean
        Dim FsControllerFileSystemCommandTypeSource, FsControllerFileSystemCommandTypeDestination As FileSystemCommandType
        Dim DriveNumberSource, DriveNumberDestination As Integer
        Dim sftpsource, sftpdestination As Boolean
        Dim S, D, N As String
        S = OldPath
        D = NewPath
        N = ""
        sftpsource = False
        FsControllerFileSystemCommandTypeSource = GetStorageTypeAndNicePath(S, DriveNumberSource, WorkspaceIndex)
        FsControllerFileSystemCommandTypeDestination = GetStorageTypeAndNicePath(D, DriveNumberDestination, WorkspaceIndex)
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.SFTP Then
            sftpsource = True
        End If
        sftpdestination = False
        If FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.SFTP Then
            sftpdestination = True
        End If
        If sftpsource = True Or sftpdestination = True Then Return False
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL_via_local Then
            If FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.CaltaTorSQL_via_local Then
                Try
                    ' Only the last segment of NewPath is used, so the directory is renamed inside
                    ' its current parent. For example, OldPath "C:\a\old" with NewPath "C:\b\new"
                    ' gives "C:\a\new", not a move to C:\b.
                    Dim dirName As String = New IO.DirectoryInfo(NewPath).Name
                    N = dirName
                    ' RenameDirectory takes a bare name and rejects one that contains path
                    ' separators, which is why only the last segment is passed. Local failures
                    ' give False without a log entry.
                    My.Computer.FileSystem.RenameDirectory(OldPath, dirName)
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End If
        Else
            If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL Then
                If DriveNumberDestination = DriveNumberSource Then
                    Return SQL_File.FileAccessController_SQL_DirectoryRename(DriveNumberDestination, S, D, WorkspaceIndex)
                End If
            End If

        End If
        Return False
    End Function

    ''' <summary>
    ''' TargetPath is the parent to move into, not the new full path. The source directory keeps its
    ''' own name under that parent. SFTP on either side gives False, and SQL moves need the same
    ''' drive number on both sides.
    ''' </summary>
    Public Function FileAccessController_DirectoryMove(ByVal SourcePath As String, ByVal TargetPath As String, ByVal WorkspaceIndex As Int32) As Boolean
        Dim FsControllerFileSystemCommandTypeSource, FsControllerFileSystemCommandTypeDestination As FileSystemCommandType
        Dim DriveNumberSource, DriveNumberDestination As Integer
        Dim sftpsource, sftpdestination As Boolean
        Dim S, D, no As String
        S = SourcePath
        D = TargetPath
        no = ""
        sftpsource = False
        FsControllerFileSystemCommandTypeSource = GetStorageTypeAndNicePath(S, DriveNumberSource, WorkspaceIndex)
        FsControllerFileSystemCommandTypeDestination = GetStorageTypeAndNicePath(D, DriveNumberDestination, WorkspaceIndex)
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.SFTP Then
            sftpsource = True
        End If
        sftpdestination = False
        If FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.SFTP Then
            sftpdestination = True
        End If
        If sftpsource = True Or sftpdestination = True Then Return False
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL_via_local Then
            If FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.CaltaTorSQL_via_local Then
                Try
                    Dim dirName As String = New IO.DirectoryInfo(SourcePath).Name
                    no = dirName
                    ' For example, SourcePath "C:\a\docs" with TargetPath "C:\b" gives the
                    ' destination "C:\b\docs".
                    dirName = IO.Path.Combine(TargetPath, dirName)
                    ' When the computed destination equals the source, nothing moves and True is
                    ' still returned. Directory.Move throws if the destination already exists, and
                    ' that error, like any other local error, ends in False without logging.
                    If SourcePath <> dirName Then IO.Directory.Move(SourcePath, dirName)
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End If
        Else
            If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL Then
                If DriveNumberDestination = DriveNumberSource Then
                    Return SQL_File.FileAccessController_SQL_DirectoryMove(DriveNumberDestination, S, D, WorkspaceIndex)
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes Text as the whole content of the file on any backend. It returns False and sets
    ''' ErrorMessage when a local write or temp-file write fails. Remote backends receive the text
    ''' through a temporary local copy.
    ''' </summary>
    Public Function FileAccessController_TextFileWrite(ByVal PathFile As String, ByVal Text As String, ByVal WorkspaceIndex As Int32, ByRef ErrorMessage As String) As Boolean
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        Dim SftpUploadResult As Boolean = True
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(PathFile, DriveNumber, WorkspaceIndex)
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            Try
                Dim Directory As String
                ' An existing file is deleted first through FileDelete, which routes this same
                ' path to its local branch. Otherwise the parent directory is created if missing.
                ' The directory is checked only when the file is absent, since an existing file
                ' implies its folder exists.
                If FileAccessController_FileExists(PathFile, False, WorkspaceIndex) = True Then
                    FileAccessController_FileDelete(PathFile, WorkspaceIndex)
                Else
                    Directory = System.IO.Path.GetDirectoryName(PathFile)
                    If System.IO.Directory.Exists(Directory) = False Then
                        If FileAccessController_DirectoryCreate(Directory, WorkspaceIndex) = False Then
                            Return False
                        End If
                    End If
                End If
                ' A StreamWriter opened on a path creates or truncates the file and writes UTF-8
                ' without a byte order mark.
                Dim s As New IO.StreamWriter(PathFile)
                s.Write(Text)
                s.Close()
                Return True
            Catch ex As Exception
                SystemLog(ex.Message & " 134 " & PathFile, True)
                ErrorMessage = ex.Message
                Return False
            End Try
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Or _
            FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
            Dim s2, s3 As String
            s2 = PathFile
            ' PathFile is already relative at this point, so the temp copy mirrors it under the
            ' temp working directory. For example, "docs\a.txt" becomes
            ' CaltaTorLocalTempWorkingDirectory plus "\docs\a.txt". Missing subfolders are created
            ' on the next lines.
            s3 = IO.Path.Combine(GlobalVariables.CaltaTorLocalTempWorkingDirectory, PathFile)
            Dim directory2 As String
            Try
                directory2 = IO.Path.GetDirectoryName(s3)
                If System.IO.Directory.Exists(directory2) = False Then System.IO.Directory.CreateDirectory(directory2)
                Dim s As New IO.StreamWriter(s3)
                s.Write(Text)
                s.Close()
            Catch ex As Exception
                SystemLog(ex.Message & " 135 " & PathFile, True)
                ErrorMessage = ex.Message
                Return False
            End Try
            If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
                ' SftpUploadResult holds the result of whichever backend receives the temp copy,
                ' the SQL one included. The local temp path s3 and the relative remote path s2 are
                ' passed together.
                SftpUploadResult = SFTP_File.FileAccessController_SFTP_TextFileWrite(DriveNumber, s3, s2, WorkspaceIndex)
            Else
                SftpUploadResult = SQL_File.FileAccessController_SQL_TextFileWrite(DriveNumber, s3, s2, WorkspaceIndex)
            End If
            ' The temp copy is removed whether or not the upload succeeded. The upload result is
            ' then the return value.
            FileNuke(s3, 2)
            Return SftpUploadResult
        End If
        Return False
    End Function

    ''' <summary>
    ''' Always works on the current workspace, and only plain local storage can be appended to. SFTP
    ''' and both SQL types return False, unlike most calls here, where CaltaTorSQL_via_local counts
    ''' as local.
    ''' </summary>
    Public Function FileAccessController_TextFileAppend(ByVal PathFile As String, ByVal Text As String) As Boolean
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(PathFile, DriveNumber, Workspace.Workspace_Current_Index)
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Then
            Try
                ' AppendAllText creates the file if it is missing. Any exception is swallowed and
                ' reported only as False.
                System.IO.File.AppendAllText(PathFile, Text)
                Return True
            Catch ex As Exception
            End Try
            Return False
        Else
            If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
                Return False
            Else
                If FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Or _
                    FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
                    Return False
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Local reads are not wrapped in Try, so a missing or locked file throws to the caller. For
    ''' SFTP and SQL, the file is downloaded to a randomly named temp file, read, and deleted.
    ''' </summary>
    Public Function FileAccessController_TextFileReader(ByVal PathFile As String, ByVal WorkspaceIndex As Int32) As String
        Dim FsControllerFileSystemCommandType As FileSystemCommandType

        Dim DriveNumber As Integer
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(PathFile, DriveNumber, WorkspaceIndex)

        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL_via_local Then
            Return System.IO.File.ReadAllText(PathFile)
        End If
        If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Or FsControllerFileSystemCommandType = FileSystemCommandType.CaltaTorSQL Then
            Dim s1, s2, aa, s3 As String
            s1 = PathFile
            s2 = String.Empty
            aa = String.Empty
            ' RandomFileNameFunctionFast gives a name in the temp working directory, or
            ' String.Empty when it cannot produce one. In that case the read ends with a log entry
            ' and an empty result.
            s3 = Code_FileOperations.RandomFileNameFunctionFast(GlobalVariables.CaltaTorLocalTempWorkingDirectory)
            If s3 = String.Empty Then
                SystemLog("no random File found #987", True)
                Return String.Empty
            End If
            Dim directory As String
            directory = IO.Path.GetDirectoryName(s3)
            ' The folder of the temp name is created on demand so the download has somewhere to
            ' write.
            If System.IO.Directory.Exists(directory) = False Then System.IO.Directory.CreateDirectory(directory)
            If FsControllerFileSystemCommandType = FileSystemCommandType.SFTP Then
                SFTP_File.FileAccessController_SFTP_FileDownload(DriveNumber, s3, s1, WorkspaceIndex)
            Else
                SQL_File.FileAccessController_SQL_FileDownload(DriveNumber, s3, s1, WorkspaceIndex)
            End If
            ' If no file appears after the download, String.Empty is returned. That cannot be told
            ' apart from a remote file that is really empty.
            If System.IO.File.Exists(s3) = True Then
                aa = System.IO.File.ReadAllText(s3)
                FileNuke(s3, 2)
            End If
            Return aa
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Copies a file between any two of local, SQL and SFTP storage by classifying both paths. The
    ''' local side is passed by its original full path and the remote side by its rewritten relative
    ''' path. Nothing is returned, so only the local-to-local branch reports a failure to the user.
    ''' </summary>
    Public Sub FileAccessController_FileCopy(ByVal SourcePathFile As String, ByVal DestinationPathFile As String, ByVal WorkspaceIndex As Int32)
        Dim FsControllerFileSystemCommandTypeSource, FsControllerFileSystemCommandTypeDestination As FileSystemCommandType
        Dim DriveNumberSource, DriveNumberDestination As Integer
        Dim sftpsource, sftpdestination As Boolean
        Dim S, D As String
        S = SourcePathFile
        D = DestinationPathFile
        sftpsource = False
        FsControllerFileSystemCommandTypeSource = GetStorageTypeAndNicePath(S, DriveNumberSource, WorkspaceIndex)
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.SFTP Then
            sftpsource = True
        End If
        sftpdestination = False
        FsControllerFileSystemCommandTypeDestination = GetStorageTypeAndNicePath(D, DriveNumberDestination, WorkspaceIndex)
        If FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.SFTP Then
            sftpdestination = True
        End If
        ' The direct copy requires both sides to be plain OperatingSystem. CaltaTorSQL_via_local
        ' does not qualify here, unlike most other calls in this module.
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.OperatingSystem And FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.OperatingSystem Then
            Try
                FileSystem.FileCopy(S, D)
            Catch ex As Exception
                SystemLog(ex.Message & " 136", True)
                AuditTrailAddEvent("Access Drive", "Failed", D)
                ' The log entry is written to the current workspace, not to WorkspaceIndex.
                LogFileAddEntry_main("Error writing to", 2, D, Workspace.Workspace_Current_Index)
                Form_InformationPanelSmall.InfoMiniPanel("Writing to " & D, "Failure", False, True, True, False, True)
            End Try
            Return
        End If
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL Or FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.CaltaTorSQL Then
            If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.OperatingSystem And FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.CaltaTorSQL Then
                SQL_File.FileAccessController_SQL_FileUpload(DriveNumberDestination, SourcePathFile, D, WorkspaceIndex, True)
            End If
            If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL And FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.OperatingSystem Then
                SQL_File.FileAccessController_SQL_FileDownload(DriveNumberSource, DestinationPathFile, S, WorkspaceIndex)
            End If
            ' Within one SQL drive the backend copies the file itself. Across drives the file is
            ' relayed: it is downloaded from the source drive to a temp file, uploaded to the
            ' destination drive, and the temp file is then deleted.
            If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL And FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.CaltaTorSQL Then
                If DriveNumberSource = DriveNumberDestination Then
                    SQL_File.fileAccessController_SQL_Filecopy(DriveNumberDestination, S, D, WorkspaceIndex)
                Else
                    Dim randomfile As String
                    Dim failed As Boolean
                    randomfile = Code_FileOperations.RandomFileNameFunctionFast(GlobalVariables.CaltaTorLocalTempWorkingDirectory)
                    If randomfile = String.Empty Then
                        SystemLog("no random File found #988", True)
                        Return
                    End If
                    failed = SQL_File.FileAccessController_SQL_FileDownload(DriveNumberSource, randomfile, S, WorkspaceIndex)
                    failed = SQL_File.FileAccessController_SQL_FileUpload(DriveNumberDestination, randomfile, D, WorkspaceIndex, True)
                    FileNuke(randomfile, 2)
                End If
            End If
        End If

        ' This block is checked separately from the SQL block above and uses the flags set
        ' earlier. Local to SFTP uploads, SFTP to local downloads, and SFTP to SFTP relays through
        ' a temp file even when both paths are on the same drive.
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.SFTP Or FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.SFTP Then
            If sftpsource = False And sftpdestination = True Then
                SFTP_File.FileAccessController_SFTP_FileUpload(DriveNumberDestination, SourcePathFile, D, WorkspaceIndex)
            End If
            If sftpsource = True And sftpdestination = False Then
                SFTP_File.FileAccessController_SFTP_FileDownload(DriveNumberSource, DestinationPathFile, S, WorkspaceIndex)
            End If
            If sftpsource = True And sftpdestination = True Then
                Dim randomfile As String
                randomfile = Code_FileOperations.RandomFileNameFunctionFast(GlobalVariables.CaltaTorLocalTempWorkingDirectory)
                If randomfile = String.Empty Then
                    SystemLog("no random File found #988", True)
                    Return
                End If
                Call SFTP_File.FileAccessController_SFTP_FileDownload(DriveNumberSource, randomfile, S, WorkspaceIndex)
                Call SFTP_File.FileAccessController_SFTP_FileUpload(DriveNumberDestination, randomfile, D, WorkspaceIndex)
                FileNuke(randomfile, 2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Has no result, so a caller cannot tell a move that was skipped from one that worked.
    ''' </summary>
    Public Sub FileAccessController_FileMove(ByVal SourcePathFile As String, ByVal DestinationPathFile As String, ByVal WorkspaceIndex As Int32)
        Dim FsControllerFileSystemCommandTypeSource, FsControllerFileSystemCommandTypeDestination As FileSystemCommandType
        Dim DriveNumberSource, DriveNumberDestination As Integer
        Dim sftpsource, sftpdestination As Boolean
        Dim S, D As String
        S = SourcePathFile
        D = DestinationPathFile
        sftpsource = False
        FsControllerFileSystemCommandTypeSource = GetStorageTypeAndNicePath(S, DriveNumberSource, WorkspaceIndex)
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.SFTP Then
            sftpsource = True
        End If
        sftpdestination = False

        FsControllerFileSystemCommandTypeDestination = GetStorageTypeAndNicePath(D, DriveNumberDestination, WorkspaceIndex)
        If FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.SFTP Then
            sftpdestination = True
        End If

        ' A pair within one SQL drive moves its row, and other pairs with SQL or SFTP do nothing.
        ' All remaining pairs are moved with File.Move on the original paths. Errors are logged,
        ' not thrown.
        If FsControllerFileSystemCommandTypeSource = FileSystemCommandType.CaltaTorSQL Or FsControllerFileSystemCommandTypeDestination = FileSystemCommandType.CaltaTorSQL Then
            ' Requiring both the same type and the same drive number keeps SQL-to-local pairs and
            ' cross-drive pairs out of the backend call. Those pairs are left untouched.
            If FsControllerFileSystemCommandTypeSource = FsControllerFileSystemCommandTypeDestination And DriveNumberSource = DriveNumberDestination Then SQL_File.FileAccessController_SQL_FileMove(DriveNumberSource, S, D, WorkspaceIndex)
        ElseIf sftpsource = False And sftpdestination = False Then
            Try
                System.IO.File.Move(SourcePathFile, DestinationPathFile)
            Catch ex As Exception
                SystemLog(ex.Message & " 130 " & SourcePathFile, True)
            End Try
        Else

        End If


    End Sub

    ''' <summary>
    ''' Only plain OperatingSystem paths are changed, so CaltaTorSQL_via_local and remote paths are
    ''' silently skipped. The three setters are not wrapped in Try. If one throws, the times set
    ''' before it stay changed.
    ''' </summary>
    Public Sub FileAccessController_FileSetTimes(ByVal PathFile As String, ByVal CreationTime As DateTime, ByVal LastWriteTime As DateTime, ByVal LastAccessTime As DateTime, WorkspaceIndex As Int32)
        Dim FsControllerFileSystemCommandType As FileSystemCommandType
        Dim DriveNumber As Integer
        FsControllerFileSystemCommandType = GetStorageTypeAndNicePath(PathFile, DriveNumber, WorkspaceIndex)
        If FsControllerFileSystemCommandType = FileSystemCommandType.OperatingSystem Then
            System.IO.File.SetCreationTime(PathFile, CreationTime)
            System.IO.File.SetLastWriteTime(PathFile, LastWriteTime)
            System.IO.File.SetLastAccessTime(PathFile, LastAccessTime)
        End If
    End Sub

    ''' <summary>
    ''' Adds the Hidden flag while keeping the file's other attributes. It does nothing when the
    ''' active workspace's filesystem type value is 20. Otherwise it uses the path as given, without
    ''' routing by storage type. Failures are logged with tag 131.
    ''' </summary>
    Public Sub FileAccessController_FileSetAttributes_Hidden(ByVal PathFile As String)
        If Workspace.Workspace_ActiveFilesystemType = 20 Then Return
        Try
            System.IO.File.SetAttributes(PathFile, System.IO.File.GetAttributes(PathFile) Or FileAttributes.Hidden)
        Catch ex As Exception
            SystemLog(ex.Message & " 131", True)
        End Try
    End Sub

    ''' <summary>
    ''' Works on the current workspace. Any error reading attributes is logged and reported as not
    ''' hidden.
    ''' </summary>
    Public Function FileAccessController_FileGetAttributes_Hidden(ByVal PathFile As String) As Boolean
        Dim i As Integer
        ' GetStorageTypeAndNicePath may rewrite PathFile in place, so the attribute check below
        ' reads the rewritten path.
        If Not GetStorageTypeAndNicePath(PathFile, i, Workspace.Workspace_Current_Index) Then
            Try
                ' Masking with Hidden tests that single flag whatever the other attributes are.
                ' For example, Hidden plus ReadOnly still counts as hidden.
                If (System.IO.File.GetAttributes(PathFile) And FileAttributes.Hidden) = FileAttributes.Hidden Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                SystemLog("Attribute Error", False)
                Return False
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reports every directory as not hidden, without looking at the path or its storage.
    ''' </summary>
    Public Function FileAccessController_DirectoryGetAttributes_Hidden(ByVal PathFile As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Appends the bytes of appendFile to the end of sourceFile. FileMode.Append creates sourceFile
    ''' if it does not exist. appendFile is read whole into memory first, both paths are treated as
    ''' local, and any error gives False.
    ''' </summary>
    Public Function FileAccessController_FileConcat(ByVal sourceFile As String, ByVal appendFile As String) As Boolean
        Try
            Using s As New FileStream(sourceFile, FileMode.Append, FileAccess.Write)
                Dim b() As Byte = File.ReadAllBytes(appendFile)
                s.Write(b, 0, b.Length)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Classifies path for the given workspace. For remote storage it also rewrites the path in
    ''' place to be relative to the matched fragment directory and sets DriveNumber to 1, 2 or 3.
    ''' DriveNumber starts at -1 and stays there for local results. A negative workspace index
    ''' empties the path and returns the enum's default value.
    ''' </summary>
    Public Function GetStorageTypeAndNicePath(ByRef path As String, ByRef DriveNumber As Integer, ByVal WorkspaceIndex As Int32) As FileSystemCommandType
        Dim index, match As Boolean
        Dim subpath As String
        DriveNumber = -1
        If WorkspaceIndex < 0 Then
            path = String.Empty
            Return Nothing
        End If
        ' Only the first five characters are compared. For example, "SFTP1\x" matches, and so does
        ' "SFTP10\x", whose first five characters are "SFTP1".
        index = Left(path, "SFTP1".Length) = "SFTP1" Or Left(path, "SFTP2".Length) = "SFTP2" Or Left(path, "SFTP3".Length) = "SFTP3"

        If index = True Then
        Else
            ' A path without an SFTP1 to SFTP3 prefix is treated as local, whatever the
            ' workspace's type.
            Return FileSystemCommandType.OperatingSystem
        End If

        Dim st As FileSystemCommandType
        ' The workspace's configured type and hoster decide the backend. The prefix only marks the
        ' path as not local.
        If Workspace.WS_FileSystemType(WorkspaceIndex) = FileSystemCommandType.SFTP Or _
            Workspace.WS_FileSystemType(WorkspaceIndex) = FileSystemCommandType.CaltaTorSQL Then
            If Workspace.WS_Hoster(WorkspaceIndex) = Workspace_Hoster.CaltaTor Then
                ' Workspaces hosted by CaltaTor are served from the SQL store. Every other SFTP or
                ' SQL workspace goes to the SFTP server.
                st = FileSystemCommandType.CaltaTorSQL
            Else
                st = FileSystemCommandType.SFTP
            End If

            ' Fragment directories are tried in the order 1, 2, 3, and the first prefix match
            ' wins. An unset directory at any step ends the search with the default value, even
            ' when a later directory would have matched.
            subpath = Workspace.WS_CaltaTor_FragmentDirectory1(WorkspaceIndex)

            If IsNothing(subpath) Then Return Nothing
            ' The test is a plain prefix comparison. For example, with directory 1 set to
            ' "SFTP1\store", the path "SFTP1\store2\x" also matches and becomes "2\x".
            match = Left(path, subpath.Length) = subpath
            If match = True Then
                ' Only the first occurrence is replaced, and then one leading separator is
                ' dropped, so the backend gets a relative path. For example, with fragment
                ' directory 1 set to "SFTP1\store", the path "SFTP1\store\docs\a.txt" becomes
                ' "docs\a.txt" with DriveNumber 1.
                path = Replace(path, subpath, String.Empty, 1, 1, CompareMethod.Binary)
                If path <> String.Empty AndAlso (path(0) = "\" Or path(0) = "/") Then path = path.Remove(0, 1)
                DriveNumber = 1
                Return st
            End If

            subpath = Workspace.WS_CaltaTor_FragmentDirectory2(WorkspaceIndex)

            If IsNothing(subpath) Then Return Nothing
            match = Left(path, subpath.Length) = subpath
            If match = True Then
                path = Replace(path, subpath, String.Empty, 1, 1, CompareMethod.Binary)
                If path <> String.Empty AndAlso (path(0) = "\" Or path(0) = "/") Then path = path.Remove(0, 1)
                DriveNumber = 2
                Return st
            End If

            subpath = Workspace.WS_CaltaTor_FragmentDirectory3(WorkspaceIndex)

            If IsNothing(subpath) Then Return Nothing
            match = Left(path, subpath.Length) = subpath
            If match = True Then
                path = Replace(path, subpath, String.Empty, 1, 1, CompareMethod.Binary)
                If path <> String.Empty AndAlso (path(0) = "\" Or path(0) = "/") Then path = path.Remove(0, 1)
                DriveNumber = 3
                Return st
            End If
        ElseIf Workspace.WS_FileSystemType(WorkspaceIndex) = FileSystemCommandType.SFTP_via_local Then
            If Left(path, "SYNC1".Length).ToLower = "SYNC1".ToLower Then
                path = Replace(path, "SYNC1", GlobalVariables.UploadDirectoryRoot, 1, 1, CompareMethod.Binary)
                If path <> String.Empty AndAlso path(0) = "\" Then path = path.Remove(0, 1)
                DriveNumber = 1
                Return FileSystemCommandType.SFTP_via_local
            End If
            If Left(path, "SYNC2".Length).ToLower = "SYNC2".ToLower Then
                path = Replace(path, "SYNC2", GlobalVariables.UploadDirectoryRoot, 1, 1, CompareMethod.Binary)
                If path <> String.Empty AndAlso path(0) = "\" Then path = path.Remove(0, 1)
                DriveNumber = 2
                Return FileSystemCommandType.SFTP_via_local
            End If
            If Left(path, "SYNC3".Length).ToLower = "SYNC3".ToLower Then
                path = Replace(path, "SYNC3", GlobalVariables.UploadDirectoryRoot, 1, 1, CompareMethod.Binary)
                If path <> String.Empty AndAlso path(0) = "\" Then path = path.Remove(0, 1)
                DriveNumber = 3
                Return FileSystemCommandType.SFTP_via_local
            End If

        ElseIf Workspace.WS_FileSystemType(WorkspaceIndex) = FileSystemCommandType.OperatingSystem Then
            ' A local workspace reports OperatingSystem even for a path with an SFTP prefix, and
            ' the path is left unchanged.
            Return FileSystemCommandType.OperatingSystem
        Else
            Return Nothing ' Erstmal KEINE Dateisystem erkannt
        End If
        ' For an SFTP or SQL workspace, this is reached when the path matches none of the three
        ' fragment directories. The path is then returned unchanged with DriveNumber -1, yet it
        ' still carries a remote storage type.
        Return st
    End Function



End Module

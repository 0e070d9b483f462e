Imports System.IO


''' <summary>
''' Thin wrappers over the Demo SFTP calls. Every remote operation first checks whether the drive is
''' online for the given workspace and returns a fixed fallback when it is not: False, Nothing, -1
''' or "". The attribute, time, append and concat helpers work on local paths and never check the
''' drive.
''' </summary>
Module SFTP_File

    ''' ---------------------------------------------------------------
    ''' <summary>
    '''     Determines whether the specifed file exists.
    ''' </summary>
    ''' <param name="PathFile">The file to check</param>
    ''' <returns>True if the caller has the required permissions and path contains the name
    ''' of an existing file; otherwise, false. This method also returns false if path is
    '''  a null reference (Nothing in Visual Basic), an invalid path, or a zero-length string. 
    ''' If the caller does Not have sufficient permissions to read the specified file, no
    ''' exception Is thrown And the method returns false regardless of the existence of path.
    ''' </returns>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_FileExists(ByVal DriveNumber As Integer, ByVal PathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        Return Demo.CaltaTor_SFTP_FileExists(DriveNumber, PathFile)

    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    '''     Determines whether the specifed Directory exists.
    ''' </summary>
    ''' <param name="Path">The Directory to check</param>
    ''' <returns>True if the caller has the required permissions and path contains the name
    ''' of an existing Directory; otherwise, false. This method also returns false if path is
    '''  a null reference (Nothing in Visual Basic), an invalid path, or a zero-length string. 
    ''' If the caller does Not have sufficient permissions to read the specified Directory, no
    ''' exception Is thrown And the method returns false regardless of the existence of path.
    ''' </returns>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_DirectoryExists(ByVal DriveNumber As Integer, ByVal Path As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        Return Demo.CaltaTor_SFTP_DirectoryExists(DriveNumber, Path)
    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Returns the count Of files in the specified directory And all subdirectories.
    ''' </summary>
    ''' <param name="Path">The directory from which files are retrieved</param>
    ''' <param name="SearchPattern">The search string to match against file names in path</param>
    ''' <param name="SearchOption">One of the enumeration values that specifies whether the search operation should include only the current directory Or should include all subdirectories</param>
    ''' <returns>Long that contains the number of files in the specified directory and all its subdirectories</returns>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_DirectoryGetFiles_Count(ByVal DriveNumber As Integer, ByVal Path As String, ByVal SearchPattern As String, ByVal SearchOption As SearchOption, ByVal WorkspaceIndex As Integer) As Long

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return -1

        Return Demo.CaltaTor_SFTP_DirectoryGetFiles_Count(DriveNumber, Path, SearchPattern)
    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    '''     Create the specified directory file storage
    ''' </summary>
    ''' <param name="PathFile">Name of the directory to create</param>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_DirectoryCreate(ByVal DriveNumber As Integer, ByVal PathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        'call mobile function
        Demo.CaltaTor_SFTP_DirectoryCreate(DriveNumber, PathFile)

        ' True only means the drive was online and the call was made. The outcome of the create
        ' call is not checked.
        Return True
    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    '''     Deletes the specified file.
    ''' </summary>
    ''' <param name="PathFile">Name of the file to be deleted</param>
    ''' <returns>True if the File is successfully deleted; otherwise false. If the pathyour
    ''' specify Is a directory, UnauthorizedAccessException Is thrown.</returns>
    ''' <remarks>The filed only the current thread has full trust 
    ''' (Security required permissions)
    ''' </remarks>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_FileDelete(ByVal DriveNumber As Integer, ByVal PathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        Dim firstTry As Boolean = False

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        'call mobile function
        Demo.CaltaTor_SFTP_DeleteFile(DriveNumber, PathFile, firstTry)

        Return True

    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    '''     Deletes the specified directory And, if indicated, any subdirectories And files 
    '''     in the directory. If the directory does Not exist, this method does nothing.
    ''' </summary>
    ''' <param name="PathFile">Name of the file to be deleted</param>
    ''' <returns>True if the Directory is successfully deleted; otherwise false. If the path
    ''' you specify Is a directory, UnauthorizedAccessException Is thrown.</returns>
    ''' <remarks>The filed only the current thread has full trust 
    ''' (Security required permissions)
    ''' </remarks>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_DirectoryDelete(ByVal DriveNumber As Integer, ByVal PathFile As String, ByVal recursive As Boolean, ByVal WorkspaceIndex As Integer) As Boolean

        Dim firstTry As Boolean = True

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        'call mobile function
        Demo.CaltaTor_SFTP_DeleteDirectory(DriveNumber, PathFile, firstTry)

        Return True

    End Function


    ''' ---------------------------------------------------------------
    ''' <summary>
    '''     Returns the names of files (including their paths) that match the specified search 
    '''     pattern(Default="*" == All) in the specified directory, using a value to determine whether to search subdirectories.
    ''' </summary>
    ''' <param name="PathFile">The relative or absolute path to the directory to search. 
    ''' This string Is Not Case-Sensitive</param>
    ''' <param name="SearchPattern">The search string to match against the Names Of files 
    ''' in path. This parameter can Not contain a two dots to specify a parent directory.</param>
    ''' <param name="SearchOption">One of the enumeration values that specifies whether the 
    ''' search operation should include only the current directory Or should include all subdirectories.
    ''' </param>
    ''' <returns>An array of the full names (including paths) of the files in the specified 
    ''' directory that match the specified search pattern And option, Or an empty array if no 
    ''' files are found.</returns>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_DirectoryGetFiles(ByVal DriveNumber As Integer, ByVal PathFile As String, ByVal SearchPattern As String, ByVal SearchOption As IO.SearchOption, ByVal WorkspaceIndex As Integer) As String()

        Dim firstTry As Boolean = True
        Dim retryCounter As Integer = 5

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return Nothing

        ' Each pass passes firstTry to the listing call, and the loop ends as soon as it comes
        ' back False. Otherwise it stops after five calls: retryCounter goes 5, 4, 3, 2, 1, 0, and
        ' the fifth call brings it to 0.
        Do
            'call mobile function
            FileAccessController_SFTP_DirectoryGetFiles = Demo.CaltaTor_SFTP_LoadFileList(DriveNumber, PathFile, SearchPattern, SearchOption, firstTry)
            retryCounter -= 1
        Loop Until firstTry = False Or retryCounter <= 0

        'check error counter. If more than 5 retries, then something is wrong. Don't overload the system, just exit and go on. 
        If retryCounter <= 0 Then SystemLog("#454", False)

    End Function


    ''' ---------------------------------------------------------------
    ''' <summary>
    '''     Returns the names of subdirectories (including their paths) that match the specified search 
    '''     pattern(Default="*" == All) in the specified directory, using a value to determine whether to search subdirectories.
    ''' </summary>
    ''' <param name="DriveNumber">Index number of the SFTP drive we want to work with</param>
    ''' <param name="PathFile">The relative or absolute path to the directory to search. 
    ''' This string Is Not Case-Sensitive</param>
    ''' <param name="SearchPattern">The search string to match against the Names Of subdirectories 
    ''' in path. This parameter can Not contain a two dots to specify a parent directory.</param>
    ''' <param name="SearchOption">One of the enumeration values that specifies whether the 
    ''' search operation should include only the current directory Or should include all subdirectories.
    ''' </param>
    ''' <returns>An Array of the full names (including paths) of the files in the specified 
    ''' directory that match the specified search pattern And option, Or an empty array if no 
    ''' files are found.</returns>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_DirectoryGetDirectories(ByVal DriveNumber As Integer, ByVal PathFile As String, ByVal SearchPattern As String, ByVal SearchOption As IO.SearchOption, ByRef ErrorSet As Boolean, ByVal WorkspaceIndex As Integer) As String()

        Dim firstTry As Boolean = True
        Dim retryCounter As Integer = 5

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return Nothing

        ' This uses the same bounded retry as DirectoryGetFiles: at most five listing calls,
        ' ending early once firstTry is False.
        Do
            'call mobile function
            FileAccessController_SFTP_DirectoryGetDirectories = Demo.CaltaTor_SFTP_LoadDirectoryList(DriveNumber, PathFile, SearchPattern, SearchOption, firstTry)
            retryCounter -= 1
        Loop Until firstTry = False Or retryCounter <= 0

        'check error counter. If more than 5 retries, then something is wrong. Don't overload the system, just exit and go on. 
        If retryCounter <= 0 Then SystemLog("#454", False)

        ' ErrorSet is set to False only on this path. When the drive is offline the function
        ' returns Nothing before this line and leaves the caller's ErrorSet as it was.
        ErrorSet = False
        ' ToArray runs on whatever the last listing call returned. The offline case never reaches
        ' this line, because it has already returned Nothing.
        Return FileAccessController_SFTP_DirectoryGetDirectories.ToArray
    End Function


    ''' ---------------------------------------------------------------
    ''' <summary>
    '''     Renames a file either on the same Domain
    ''' </summary>
    ''' <param name="OldPathFile">Path Name of the old file</param>
    ''' <param name="NewPathFile">Path Name of the new file</param>
    ''' <returns>True id the command succeded or false at any error
    ''' </returns>
    ''' <remarks>
    ''' Construct Two strings each with the name of the file should be converted</remarks>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_FileRename(ByVal DriveNumber As Integer, ByVal OldPathFile As String, ByVal NewPathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        'call mobile function
        Demo.CaltaTor_SFTP_RenameFile(DriveNumber, OldPathFile, NewPathFile)

        ' True reflects only that the drive was online when the rename was issued.
        Return True
    End Function


    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' This function send the entire content of the LocalPathFile to the RemotePathFile
    ''' If file exist ... Overwrite
    ''' </summary>
    ''' <param name="DriveNumber">DriveNumber</param>
    ''' <param name="LocalPathFile">String Path and File name where the file exists</param>
    ''' <param name="RemotePathFile">String remote PathFile name where the file should be created</param>
    ''' <remarks>It assume Shared permission
    ''' must be substitute With a FileAppendText function Or something similar in other
    ''' class waJapp and CaltaTor &gt; Code_FileOperationsEncode.vb</remarks>
    ''' ----------------------------------------------------------------
    Function FileAccessController_SFTP_TextFileWrite(ByVal DriveNumber As Integer, ByVal LocalPathFile As String, ByVal RemotePathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        ' Unlike FileWrite, this passes back the upload call's own result, so False can mean
        ' offline or a failed upload.
        Return Demo.CaltaTor_SFTP_UploadFile(DriveNumber, LocalPathFile, RemotePathFile)

    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' This function upload the entire content of the LocalPathFile to the RemotePathFile
    ''' If file exist ... Overwrite
    ''' </summary>
    ''' <param name="DriveNumber">DriveNumber</param>
    ''' <param name="LocalPathFile">String Path and File name where the file exists</param>
    ''' <param name="RemotePathFile">String remote PathFile name where the file should be created</param>
    ''' <remarks>It assume Shared permission
    ''' must be substitute With a FileAppendText function Or something similar in other
    ''' class waJapp and CaltaTor &gt; Code_FileOperationsEncode.vb</remarks>
    ''' ----------------------------------------------------------------
    Function FileAccessController_SFTP_FileUpload(ByVal DriveNumber As Integer, ByVal LocalPathFile As String, ByVal RemotePathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        ' The upload call's result is returned as is. This matches TextFileWrite.
        Return Demo.CaltaTor_SFTP_UploadFile(DriveNumber, LocalPathFile, RemotePathFile)

    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' This function send the entire content of the LocalPathFile to the RemotePathFile
    ''' If file exist ... Overwrite
    ''' </summary>
    ''' <param name="DriveNumber">DriveNumber</param>
    ''' <param name="LocalPathFile">String Path and File name where the file exists</param>
    ''' <param name="RemotePathFile">String remote PathFile name where the file should be created</param>
    ''' <remarks>It assume Shared permission
    ''' must be substitute With a FileAppendText function Or something similar in other
    ''' class waJapp and CaltaTor &gt; Code_FileOperationsEncode.vb</remarks>
    ''' ----------------------------------------------------------------
    Function FileAccessController_SFTP_FileWrite(ByVal DriveNumber As Integer, ByVal LocalPathFile As String, ByVal RemotePathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        ' The upload result is discarded here, so this returns True whenever the drive is online.
        ' Use FileUpload when the caller needs to know whether the upload succeeded.
        Demo.CaltaTor_SFTP_UploadFile(DriveNumber, LocalPathFile, RemotePathFile)

        Return True

    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Appends the Text to the end of the filename if it exists; otherwise, creates a file.
    ''' </summary>
    ''' <param name="PathFile">String file name where the file exists</param>
    ''' <param name="Text">String to add to the end of the file</param>
    ''' <remarks>The file handle Is automatically closed after the 
    ''' function execution
    ''' </remarks>
    ''' ---------------------------------------------------------------
    Sub FileAccessController_SFTP_TextFileAppend(ByVal PathFile As String, ByVal Text As String)
        ' This works on a local path only, with no drive or online check. AppendAllText creates
        ' the file if it does not exist and closes it when done.
        IO.File.AppendAllText(PathFile, Text)
    End Sub


    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Returns the text contained in the file.
    ''' </summary>
    ''' <param name="DriveNumber">Index number of the SFTP drive we want to work With</param>
    ''' <param name="LocalPathFile">String Path And File name where the file exists</param>
    ''' <param name="RemoteSFTPPathFile">String remote remote PathFile name where the file will be download from</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>If the file Is not readable an exception Is raised. For example the file
    ''' is missing</remarks>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_TextFileReader(ByVal DriveNumber As Integer, ByVal LocalPathFile As String, ByVal RemoteSFTPPathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        'we need to download file normally always as stream. But to use the standard function for compatibility reasons, we need to download it as text
        Demo.CaltaTor_SFTP_DownloadFile(DriveNumber, LocalPathFile, RemoteSFTPPathFile)

        ' The return value reports only that the drive was online and the download was started.
        ' The text ends up in LocalPathFile, not in the return value.
        Return True
    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Returns the text contained in the file.
    ''' </summary>
    ''' <param name="DriveNumber">Index number of the SFTP drive we want to work With</param>
    ''' <param name="PathFile">String Path And File name where the file exists</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>If the file Is not readable an exception Is raised. For example the file
    ''' is missing</remarks>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_FileReader(ByVal DriveNumber As Integer, ByVal PathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        'we need to download file normally always as stream. But to use the standard function for compatibility reasons, we need to download it as text
        Demo.CaltaTor_SFTP_DownloadFile(DriveNumber, PathFile, PathFile)

        Return True
    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Returns the text contained in the file.
    ''' </summary>
    ''' <returns>Text</returns>
    ''' <remarks>If the file Is not readable an exception Is raised. For example the file
    ''' is missing</remarks>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_FileDownload(ByVal DriveNumber As Integer, ByVal LocalPathFile As String, ByVal RemoteSFTPPathFile As String, ByVal WorkspaceIndex As Integer) As String

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return ""

        'we need to download file normally always as stream. But to use the standard function for compatibility reasons, we need to download it as text
        Demo.CaltaTor_SFTP_DownloadFile(DriveNumber, LocalPathFile, RemoteSFTPPathFile)

        ' An empty string is returned whether or not the drive was online, so the return value
        ' says nothing about the download.
        Return ""

    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Copies the content of an existing file to a new file. Overwriting a file of the 
    ''' same name is Not allowed.
    ''' </summary>
    ''' <param name="SourcePathFile">String Path that the file will be copied from</param>
    ''' <param name="DestinationPathFile">String Path that the file will be copied to</param>
    ''' <remarks>Replace the file If it exists </remarks>
    ''' ---------------------------------------------------------------
    Sub FileAccessController_SFTP_FileCopy(ByVal SourcePathFile As String, ByVal DestinationPathFile As String)
        MsgBox("abc")
    End Sub

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Move a file from a location to another
    ''' </summary>
    ''' <param name="DriveNumber">Index number of the SFTP drive we want to work With</param>
    ''' <param name="SourcePathFile">String Path that the file will be moved from</param>
    ''' <param name="DestinationPathFile">String Path that the file will be Moved to</param>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_FileMove(ByVal DriveNumber As Integer, ByVal SourcePathFile As String, ByVal DestinationPathFile As String, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        'a move on the same drive is a rename of the remote path
        Demo.CaltaTor_SFTP_RenameFile(DriveNumber, SourcePathFile, DestinationPathFile)
        Return True

    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Sets the date and time a file was created, last written to, or last accessed. 
    ''' </summary>
    ''' <param name="PathFile">String Path that the file will be moved from</param>
    ''' <param name="CreationTime">Set date to when the file was created</param>
    ''' <param name="LastWriteTime">Set date to when the file was last written To</param>
    ''' <param name="LastAccessTime">Set date to when the file was last accessed</param>
    ''' ---------------------------------------------------------------
    Sub FileAccessController_SFTP_FileSetTimes(ByVal PathFile As String, ByVal CreationTime As DateTime, ByVal LastWriteTime As DateTime, ByVal LastAccessTime As DateTime)
        ' The three times are set by separate calls. If a later one throws, the earlier ones stay
        ' applied, so the file can be left with only some of its times updated.
        System.IO.File.SetCreationTime(PathFile, CreationTime)
        System.IO.File.SetLastWriteTime(PathFile, LastWriteTime)
        System.IO.File.SetLastAccessTime(PathFile, LastAccessTime)
    End Sub

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Configure a file as hidden 
    ''' </summary>
    ''' <param name="PathFile">String Path that the file will archive as hidden</param>
    ''' ---------------------------------------------------------------
    Sub FileAccessController_SFTP_FileSetAttributes_Hidden(ByVal PathFile As String)

        'add Attributes Hidden
        File.SetAttributes(PathFile, File.GetAttributes(PathFile) Or FileAttributes.Hidden)

    End Sub

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Is a file hidden?
    ''' </summary>
    ''' <param name="PathFile">String Path that Is read To verify If the file Is configured as 
    ''' a hidden file 
    ''' </param>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_FileGetAttributes_Hidden(ByVal PathFile As String) As Boolean

        ' Hidden is masked out of the combined flags, so other attributes being set do not affect
        ' the result.
        If ((File.GetAttributes(PathFile) And FileAttributes.Hidden) = FileAttributes.Hidden) Then Return True Else Return False

    End Function


    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Is a folder hidden? nothing yet in FTP
    ''' </summary>
    ''' <param name="PathFile">String Path that Is read To verify If the file Is configured as 
    ''' a hidden folder
    ''' </param>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_DirectoryGetAttributes_Hidden(ByVal PathFile As String) As Boolean
        ' This reads the local folder's attributes through DirectoryInfo. No remote drive is
        ' involved.
        Dim dirInfo As DirectoryInfo = New DirectoryInfo(PathFile)

        If ((dirInfo.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden) Then Return True Else Return False
    End Function

    ''' ---------------------------------------------------------------
    ''' <summary>
    ''' Is a file joined to a another file
    ''' </summary>
    ''' <param name="sourceFile">String Path that Is read To verify If the file Is configured as 
    ''' a hidden file
    ''' </param>
    ''' <param name="appendFile">String path of the file that will be appended to sourceFile
    ''' </param>
    ''' ---------------------------------------------------------------
    Function FileAccessController_SFTP_FileConcat(ByVal sourceFile As String, ByVal appendFile As String) As Boolean
        Try

            ' FileMode.Append creates sourceFile if it is missing. Because it is opened before
            ' appendFile is read, a failed read can leave an empty new sourceFile behind.
            Using stream As FileStream = New FileStream(sourceFile, FileMode.Append, FileAccess.Write)
                ' The whole appendFile is loaded into memory in one go, so its size is bounded by
                ' available memory.
                Dim fileBytes As Byte() = File.ReadAllBytes(appendFile)
                stream.Write(fileBytes, 0, fileBytes.Length)
            End Using

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' This passes through the integer result from Demo for the given workspace. login True logs in
    ''' and False logs out. A login that reaches fewer than all three servers sets ErrorSet.
    ''' </summary>
    Function SFTP_LoginLogout(ByVal login As Boolean, ByVal Workspace_Index As Integer, ByRef ErrorSet As Boolean) As Integer
        SFTP_LoginLogout = Demo.CaltaTor_SFTP_LoginLogout(login, Workspace_Index)
        If login Then ErrorSet = (SFTP_LoginLogout < 3)
    End Function

    Function SFTP_CancelTransfer(ByVal DriveNumber As Integer, ByVal WorkspaceIndex As Integer) As Boolean

        'if mobile device offline then skip
        If Not Demo.CaltaTor_SFTP_AreWeOnline(DriveNumber, WorkspaceIndex) Then Return False

        'cancel the mobile transfer
        Demo.CaltaTor_SFTP_CancelTransfer(DriveNumber)
        ' True only means the drive was online when the cancel was sent.
        Return True
    End Function

    ''' <summary>
    ''' The return value is ErrorSet, so True means failure. When the active filesystem is neither
    ''' SFTP nor hosted storage, nothing is done and False is returned.
    ''' </summary>
    Function SFTP_reconnect() As Boolean
        Dim ErrorSet As Boolean = False

        ' Reconnecting only applies when the current workspace's active filesystem is SFTP.
        If Workspace.Workspace_ActiveFilesystemType = FileSystemCommandType.SFTP Then
            ' Logout comes before login so that the session is reopened from scratch for the
            ' current workspace.
            SFTP_LoginLogout(False, Workspace.Workspace_Current_Index, ErrorSet)
            SFTP_LoginLogout(True, Workspace.Workspace_Current_Index, ErrorSet)

            ' Drive statistics are refreshed only after a reconnect that left ErrorSet False, so a
            ' failed reconnect does not refresh them.
            If ErrorSet = False Then
                Code_FileOperations.GetSetCaltaTorDriveStatistics(True, True)
            End If

        ElseIf Workspace.Workspace_ActiveFilesystemType = FileSystemCommandType.CaltaTorSQL Then
            ' Hosted storage keeps no session: reconnecting pings the three servers, and the drive
            ' statistics show which of them answered.
            Dim ServersAnswered As Integer
            ErrorSet = Not SQL_File.SQL_PingAllServers(Workspace.Workspace_Current_Index, ServersAnswered)
            Code_FileOperations.GetSetCaltaTorDriveStatistics(True, True)
        End If

        Return ErrorSet
    End Function

End Module

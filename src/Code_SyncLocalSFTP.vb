''' <summary>
''' Keeps a workspace's local fragment folders in step with up to three SFTP servers, and uploads
''' single files in the background. Thread_Sync builds one Sync per server from that server's
''' workspace settings and starts each Sync's SyncLocalRemote on its own thread. SyncLocalRemote
''' makes two passes over one client connection: first over the remote tree, then over the local
''' tree. In each pass it decides whether to upload, download or move a file to a trash folder. It
''' makes that choice by comparing modification times of the data files, their sidecar sync files
''' and one global sync file per root. Each thread reports progress through
''' GlobalVariables.Sync_message_storage, keyed by its server number. Thread_UploadFile_SFTP copies
''' a file to a temporary name and hands the copy to an Upload object on a new thread, which deletes
''' the copy once the transfer finishes.
''' </summary>
Module Code_SyncLocalSFTP


    ''' <summary>
    ''' Maps server 1 or 2 to its own workspace port setting; every other number, including 0 or 4,
    ''' falls through to server 3. The stored text is parsed with Int32.Parse, so text that is not
    ''' an integer throws to the caller.
    ''' </summary>
    Private Function SFTP_Port(ByVal servernumber As Integer, ByVal WorkspaceID As Integer) As Integer
        Select Case servernumber
            Case 1
                Return Int32.Parse(Workspace.WS_sftp_Port1(WorkspaceID))
            Case 2
                Return Int32.Parse(Workspace.WS_sftp_Port2(WorkspaceID))
            Case Else
                Return Int32.Parse(Workspace.WS_sftp_Port3(WorkspaceID))
        End Select
    End Function

    ''' <summary>
    ''' Same server-number mapping as SFTP_Port, with any value other than 1 or 2 selecting server
    ''' 3's host address.
    ''' </summary>
    Private Function SFTP_Adress(ByVal servernumber As Integer, ByVal WorkspaceID As Integer) As String
        Select Case servernumber
            Case 1
                Return Workspace.WS_sftp_Adress1(WorkspaceID)
            Case 2
                Return Workspace.WS_sftp_Adress2(WorkspaceID)
            Case Else
                Return Workspace.WS_sftp_Adress3(WorkspaceID)
        End Select
    End Function

    ''' <summary>
    ''' Same server-number mapping for the login name; values other than 1 and 2 resolve to server
    ''' 3.
    ''' </summary>
    Private Function SFTP_UserName(ByVal servernumber As Integer, ByVal WorkspaceID As Integer) As String
        Select Case servernumber
            Case 1
                Return Workspace.WS_sftp_UserName1(WorkspaceID)
            Case 2
                Return Workspace.WS_sftp_UserName2(WorkspaceID)
            Case Else
                Return Workspace.WS_sftp_UserName3(WorkspaceID)
        End Select
    End Function

    ''' <summary>
    ''' Same server-number mapping for the password; values other than 1 and 2 resolve to server 3.
    ''' </summary>
    Private Function SFTP_Password(ByVal servernumber As Integer, ByVal WorkspaceID As Integer) As String
        Select Case servernumber
            Case 1
                Return Workspace.WS_sftp_Password1(WorkspaceID)
            Case 2
                Return Workspace.WS_sftp_Password2(WorkspaceID)
            Case Else
                Return Workspace.WS_sftp_Password3(WorkspaceID)
        End Select
    End Function

    ''' <summary>
    ''' Starts the three server syncs concurrently and returns at once without joining them. The
    ''' three threads share no client object, but all of them write progress into the same global
    ''' status collection under different keys.
    ''' </summary>
    Public Sub Thread_Sync(ByVal WorkspaceID As String)

        ' The server numbers are strings that VB converts implicitly to Integer for the lookup
        ' helpers and the constructor, so "1" selects Case 1.
        Dim Server1 As String = "1"
        Dim obj_Sync1 As Sync
        ' All settings, including the parsed port, are read here on the calling thread. A port
        ' that fails to parse throws before any sync thread is started.
        obj_Sync1 = New Sync(Workspace.WS_CaltaTor_FragmentDirectory1(WorkspaceID), WorkspaceID, SFTP_Adress(Server1, WorkspaceID), SFTP_UserName(Server1, WorkspaceID), SFTP_Password(Server1, WorkspaceID), SFTP_Port(Server1, WorkspaceID), Server1)

        Dim Server2 As String = "2"
        Dim obj_Sync2 As Sync
        obj_Sync2 = New Sync(Workspace.WS_CaltaTor_FragmentDirectory2(WorkspaceID), WorkspaceID, SFTP_Adress(Server2, WorkspaceID), SFTP_UserName(Server2, WorkspaceID), SFTP_Password(Server2, WorkspaceID), SFTP_Port(Server2, WorkspaceID), Server2)

        Dim Server3 As String = "3"
        Dim obj_Sync3 As Sync
        obj_Sync3 = New Sync(Workspace.WS_CaltaTor_FragmentDirectory3(WorkspaceID), WorkspaceID, SFTP_Adress(Server3, WorkspaceID), SFTP_UserName(Server3, WorkspaceID), SFTP_Password(Server3, WorkspaceID), SFTP_Port(Server3, WorkspaceID), Server3)

        ' Threads created this way are foreground threads by default, so each one keeps the
        ' process alive until its SyncLocalRemote returns.
        Dim thread_Sync1 As Threading.Thread = New Threading.Thread(AddressOf obj_Sync1.SyncLocalRemote)
        Dim thread_Sync2 As Threading.Thread = New Threading.Thread(AddressOf obj_Sync2.SyncLocalRemote)
        Dim thread_Sync3 As Threading.Thread = New Threading.Thread(AddressOf obj_Sync3.SyncLocalRemote)

        thread_Sync1.Start()
        thread_Sync2.Start()
        thread_Sync3.Start()

    End Sub

    ''' <summary>
    ''' Holds the settings and the client for one server. SyncLocalRemote disposes the client when
    ''' it ends, so each instance serves a single run.
    ''' </summary>
    Public Class Sync
        ''' <summary>
        ''' Each Sync creates its own client at construction, so the three sync threads never share
        ''' a connection.
        ''' </summary>
        Private _sftp As KellermanSoftware.NetSFtpLibrary.SFTP = New KellermanSoftware.NetSFtpLibrary.SFTP("LICENSE_USER", "LICENSE_KEY")
        Private _SFTP_Adress As String
        Private _SFTP_Password As String
        Private _SFTP_Port As Integer
        Private _SFTP_UserName As String
        Private _FragmentDirectory As String
        Private _WorkspaceID As String
        ''' <summary>
        ''' The server number as text. It is the key into Sync_message_storage and selects the SYNC
        ''' folder name in SyncLocalRemote.
        ''' </summary>
        Private _StorageNr As String

        ''' <summary>
        ''' Pairs a remote listing entry with the full remote path built for it. The remote pass can
        ''' then read the file's Modified time and byte size from the listing, with no further
        ''' server call per file.
        ''' </summary>
        Structure RemoteFileStructure
            Dim relPathFile As String
            Dim files_remote As KellermanSoftware.NetSFtpLibrary.FTPFileInfo
        End Structure

        ''' <summary>
        ''' Its signature matches SetLabelText, which lets that method re-invoke itself on the
        ''' label's owning thread.
        ''' </summary>
        Delegate Sub SetLabelTextDelegate(ByVal LabelObject As Label, ByVal Value As String)

        ''' <summary>
        ''' The port arrives as text and is converted when it is assigned to the Integer field. The
        ''' workspace id is stored as text, and CStr turns a storage number such as 2 into "2".
        ''' </summary>
        Public Sub New(ByVal FragmentDirectory As String, ByVal WorkspaceID As Integer, ByVal SFTP_Adress As String, ByVal SFTP_UserName As String, ByVal SFTP_Password As String, ByVal SFTP_Port As String, ByVal StorageNr As Integer)
            _SFTP_Adress = SFTP_Adress
            _SFTP_Password = SFTP_Password
            _SFTP_Port = SFTP_Port
            _SFTP_UserName = SFTP_UserName
            _FragmentDirectory = FragmentDirectory
            _WorkspaceID = WorkspaceID
            _StorageNr = CStr(StorageNr)
        End Sub

        ''' <summary>
        ''' Runs one full sync for this server. It configures the client and probes the connection,
        ''' then walks the remote tree: files newer on one side are copied across, and remote files
        ''' older than the last global sync are moved to the remote trash. After a disconnect it
        ''' walks the local tree the same way, moving local files older than the last global sync to
        ''' a local trash folder. If that pass gets through without an exception, it stamps the
        ''' global sync file on both sides. Time differences within one second count as equal and
        ''' cause no transfer.
        ''' </summary>
        Public Sub SyncLocalRemote()

            Dim StorageType As Integer
            Dim Lst_Files_remote As List(Of RemoteFileStructure) = New List(Of RemoteFileStructure)

            Dim Lst_Files_local As List(Of String) = New List(Of String)
            Dim I_time As Int64
            Dim I_time_global As Int64
            Dim I_time_file As Int64
            Dim SyncFilePath_local As String
            Dim SyncFilePath_remote As String
            Dim SyncGlobalFilePath_local As String
            Dim SyncGlobalFilePath_remote As String
            Dim FileStatus As Boolean
            Dim FileStatus_local As Boolean
            Dim failuerFlag As Boolean
            Dim PathFileAbs_remote As String
            Dim PathFileAbs_local As String
            Dim PathFileAbs_local_Type2 As String
            Dim PathFileAbs_remote_Type2 As String
            Dim FileDate_remote As DateTime
            Dim FileDate_local As DateTime
            Dim fileSizeInBytes_local As Double
            Dim fileSizeInBytes_remote As Double
            Dim FileDate_SyncGlobal_remote As DateTime
            Dim FileDate_SyncGlobal_local As DateTime
            Dim FileDate_Syncfile_remote As DateTime
            Dim FileDate_Syncfile_local As DateTime
            Dim FileDate_remoteListing As DateTime
            Dim PathFileAbs_local_destination As String
            Dim PathFileRel_remote As String
            Dim DirectoryName_local As String
            Dim FileName_remote As String
            Dim FileExtension As String

            Dim connection As Boolean
            Dim Start_Connection As Date
            Dim syncRoot As String 'Folder in SFTP server
            ' _StorageNr is text compared with integer cases, so "2" matches Case 2. syncRoot is
            ' the path segment that Replace later swaps for UploadDirectoryRoot to turn fragment
            ' paths into local destination paths. Replace changes every occurrence of that text in
            ' a path, not just the first.
            Select Case _StorageNr
                Case 1 : syncRoot = "SYNC1"
                Case 2 : syncRoot = "SYNC2"
                Case Else : syncRoot = "SYNC3"
            End Select

            ' The workspace's remote root. The remote pass maps a remote path to a local one by
            ' replacing this text with _FragmentDirectory, and the local pass does the reverse.
            PathFileAbs_remote_Type2 = Workspace.WS_SFTP_Root(_WorkspaceID) ' for type 2 '
            PathFileAbs_local_Type2 = _FragmentDirectory ' for type 2 '

            'retry until connected or time limit exceeded
            _sftp.HostAddress = _SFTP_Adress
            ' Log-in uses a user name and password with an empty key file and passphrase.
            ' Overwriting is off, which is why UpdateSyncFileOnBothSides deletes an existing
            ' remote sync file before uploading a new one.
            _sftp.UserName = _SFTP_UserName
            _sftp.Password = _SFTP_Password
            _sftp.Port = _SFTP_Port
            _sftp.OverwriteFiles = False
            _sftp.OverwriteReadOnlyFiles = False
            _sftp.SshKeyFile = ""
            _sftp.SshPassphrase = ""
            _sftp.OverwriteFiles = False
            _sftp.OverwriteReadOnlyFiles = False
            _sftp.SshKeyFile = ""
            _sftp.SshPassphrase = ""
            ' CalcHourDifference serves as the connection probe. The loop retries it with no pause
            ' between attempts until one succeeds or more than 60 seconds have passed since this
            ' start time.
            Start_Connection = Now
            Do
                Try
                    _sftp.CalcHourDifference()
                    connection = True
                Catch ex As Exception
                    connection = False
                    ' Giving up also sets connection to True to leave the loop. Afterwards the
                    ' flag does not tell whether the probe succeeded, and the calls that follow
                    ' simply fail into the Catch blocks.
                    If DateDiff(DateInterval.Second, Start_Connection, Now) > 60 Then connection = True 'giving up
                End Try
            Loop Until connection = True


            ' get global SyncFile Type 2' local and remote'
            Try

                Lst_Files_remote.Clear()
                ' The Boolean result is ignored. If listing throws partway, the entries gathered
                ' up to that point are still synced below.
                getAllFolders_remote(_sftp, PathFileAbs_remote_Type2, Lst_Files_remote)
                PathFileAbs_local_Type2 = _FragmentDirectory
                FAC.GetStorageTypeAndNicePath(PathFileAbs_local_Type2, StorageType, _WorkspaceID)
                ' Builds the local global sync file path: the fragment folder with syncRoot
                ' replaced, plus the global sync file name and the sync extension. The local pass
                ' rebuilds the same path.
                SyncFilePath_local = IO.Path.Combine(Replace(_FragmentDirectory, syncRoot, GlobalVariables.UploadDirectoryRoot), FileName_SyncGlobal & FileExtension_Syncfile)
                ' A missing global sync file is dated 99 years back, so every remote file then
                ' counts as newer than the last global sync.
                If IO.File.Exists(SyncFilePath_local) Then FileDate_SyncGlobal_local = IO.File.GetLastWriteTime(SyncFilePath_local) Else FileDate_SyncGlobal_local = DateAdd(DateInterval.Year, -99, Now)
                SyncFilePath_remote = IO.Path.Combine(PathFileAbs_remote_Type2, FileName_SyncGlobal & FileExtension_Syncfile)
                ' Only the failure flag from this call is used in this pass. A thrown lookup, for
                ' example on a dead connection, skips the whole remote walk.
                FileDate_SyncGlobal_remote = SmartGetFileDate(_sftp, SyncFilePath_remote, failuerFlag)
                If Not failuerFlag Then 'proceed sync as usual for type2 folders

                    For Each entry In Lst_Files_remote

                        ' Publishes the remote path being processed to this server's status slot,
                        ' which is keyed by the storage number.
                        GlobalVariables.Sync_message_storage(_StorageNr) = entry.relPathFile

                        FileStatus = True
                        ' Sidecar sync files and checksum files are never synced as data, and
                        ' neither is any path containing the trash folder name. All three checks
                        ' ignore case.
                        Select Case IO.Path.GetExtension(entry.files_remote.FileName).ToLower
                            Case FileExtension_Syncfile.ToLower : FileStatus = False
                            Case FileExtension_Checksum.ToLower : FileStatus = False
                        End Select
                        If InStr(entry.relPathFile.ToLower, DirectoryName_TrashBin.ToLower) > 0 Then FileStatus = False
                        If FileStatus Then

                            ' relPathFile already holds the full remote path, because
                            ' getAllFolders_remote joins each name with its directory. The remote
                            ' sidecar is that path plus the sync extension.
                            PathFileRel_remote = entry.relPathFile
                            SyncFilePath_remote = PathFileRel_remote & FileExtension_Syncfile
                            ' In this pass FileStatus_local means the remote file exists, which
                            ' holds for every listed entry. FileStatus, set a few lines down,
                            ' tells whether the local copy exists.
                            FileStatus_local = True

                            ' The remote file's modification time from the directory listing.
                            FileDate_remoteListing = entry.files_remote.Modified
                            ' SizeInBytes is compared against FileInfo.Length, which is also in
                            ' bytes, so the size check is an exact byte match.
                            fileSizeInBytes_remote = entry.files_remote.SizeInBytes
                            ' Remote-to-local mapping by two text replacements: the remote root
                            ' becomes the fragment folder, then syncRoot becomes
                            ' UploadDirectoryRoot.
                            PathFileAbs_local = Replace(PathFileRel_remote, PathFileAbs_remote_Type2, _FragmentDirectory)
                            PathFileAbs_local_destination = Replace(PathFileAbs_local, syncRoot, UploadDirectoryRoot)
                            FileStatus = IO.File.Exists(PathFileAbs_local_destination)


                            If FileStatus Then ' target file exists local
                                Dim FileInfo As IO.FileInfo = New IO.FileInfo(PathFileAbs_local_destination)
                                FileDate_local = FileInfo.LastWriteTime
                                fileSizeInBytes_local = FileInfo.Length
                            Else ' target file does not exist already
                                ' Nothing gives DateTime.MinValue for the date and 0 for the size.
                                ' These values are not used when the local file is missing,
                                ' because the local-missing branch compares against the global
                                ' sync time instead.
                                FileDate_local = Nothing
                                fileSizeInBytes_local = Nothing
                            End If

                            SyncFilePath_local = PathFileAbs_local_destination & FileExtension_Syncfile
                            ' A missing local sidecar is dated 99 years back, so any existing
                            ' local file counts as written after its last sync.
                            If IO.File.Exists(SyncFilePath_local) Then FileDate_Syncfile_local = IO.File.GetLastWriteTime(SyncFilePath_local) Else FileDate_Syncfile_local = DateAdd(DateInterval.Year, -99, Now)

                            Select Case True
                                Case (FileStatus_local And FileStatus) 'local und remote file exists
                                    ' Local time minus remote time, in whole seconds. For example,
                                    ' remote 12:00:00 and local 12:00:04 give 4, so the file is
                                    ' uploaded. A difference from -1 to 1 matches no case and
                                    ' leaves both copies alone.
                                    I_time = DateDiff(DateInterval.Second, FileDate_remoteListing, FileDate_local)
                                    Select Case I_time
                                        Case Is > 1 ' local newer: upload to remote
                                            ' Each sidecar is refreshed only after a successful
                                            ' upload. A failed transfer leaves the old sync times
                                            ' in place, so the same decision is made on the next
                                            ' run.
                                            If SmartUpload(_sftp, PathFileAbs_local_destination, PathFileRel_remote) Then
                                                UpdateSyncFileOnBothSides(_sftp, SyncFilePath_local, SyncFilePath_remote)
                                            End If
                                        Case Is < -1 'remote newer: download to local
                                            ' The connection flag is reused here as the failure
                                            ' flag. The download logic runs only if reading the
                                            ' remote sidecar's date did not throw.
                                            FileDate_Syncfile_remote = SmartGetFileDate(_sftp, SyncFilePath_remote, connection)
                                            If Not connection Then
                                                I_time_global = DateDiff(DateInterval.Second, FileDate_Syncfile_local, FileDate_Syncfile_remote)
                                                ' Remote sidecar time minus local sidecar time. For
                                                ' example, 09:00:00 locally and 09:00:02 remotely
                                                ' give 2. If the sizes also match, the file counts
                                                ' as already synced. A missing remote sidecar gives
                                                ' a far-past date and a negative difference, so then
                                                ' the size alone decides.
                                                If I_time_global <= 3 And fileSizeInBytes_local = fileSizeInBytes_remote Then
                                                    'this file is already in sync. Move on, nothing to to here.
                                                Else
                                                    ' A local file written more than 3 seconds after its
                                                    ' own sidecar has edits that were never synced. A
                                                    ' numbered copy is kept before the download replaces
                                                    ' the file.
                                                    I_time_file = DateDiff(DateInterval.Second, FileDate_Syncfile_local, FileDate_local)
                                                    If I_time_file > 3 Then
                                                        Dim FileName As String = IO.Path.GetFileName(PathFileAbs_local_destination)
                                                        Dim DirectoryName As String = IO.Path.GetDirectoryName(PathFileAbs_local_destination)
                                                        ' Returns a free name in the same folder, such as
                                                        ' "name (2).ext", so the copy never overwrites an
                                                        ' existing file.
                                                        FileName = GetCopyFileName_locale(FileName, String.Empty, DirectoryName)
                                                        Try
                                                            Dim dest As String = IO.Path.Combine(DirectoryName, FileName)
                                                            IO.File.Copy(PathFileAbs_local_destination, dest) 'copy file local to local
                                                        Catch ex As Exception
                                                            ' If the copy fails, the download is skipped so the
                                                            ' local file is kept.
                                                            StorageType = 1
                                                            ' Skips this file's download, so a local file that
                                                            ' could not be backed up is not replaced.
                                                            Continue For
                                                        End Try
                                                    End If
                                                    If SmartDownload(_sftp, PathFileAbs_local_destination, PathFileRel_remote) Then
                                                        UpdateSyncFileOnBothSides(_sftp, SyncFilePath_local, SyncFilePath_remote)
                                                    End If
                                                End If
                                            End If
                                    End Select
                                Case (FileStatus_local And (Not FileStatus)) 'remote file exists but not local
                                    ' Remote modification time minus the local global sync time.
                                    ' For example, a global sync at 08:00:00 and a remote change
                                    ' at 08:30:00 give 1800, so a file created remotely since then
                                    ' is downloaded. A negative result means the file predates the
                                    ' last global sync and vanished locally, so it is moved to the
                                    ' remote trash.
                                    I_time = DateDiff(DateInterval.Second, FileDate_SyncGlobal_local, FileDate_remoteListing)
                                    Select Case I_time
                                        Case Is > 1 'remote file is newer than the last global sync: download to local
                                            If SmartDownload(_sftp, PathFileAbs_local_destination, PathFileRel_remote) Then
                                                UpdateSyncFileOnBothSides(_sftp, SyncFilePath_local, SyncFilePath_remote)
                                            End If
                                        Case Is < -1 'remote file is older than the last global sync: it has been deleted on local: Move file remote to trash bin
                                            ' The workspace root is passed so the trash folder is
                                            ' created directly under it.
                                            MoveToTrashBin_remote(_sftp, PathFileRel_remote, PathFileAbs_remote_Type2)
                                    End Select
                                Case ((Not FileStatus_local) And FileStatus) 'local file exists but not remote
                                    StorageType = 1
                            End Select
                        End If

                    Next
                End If
            Catch ex As Exception
                ' Any exception ends the remote pass silently. Finally disconnects the client
                ' before the local pass starts.
                Dim msg As String = ex.Message
                StorageType = 1
            Finally
                _sftp.Disconnect()
            End Try

            ' get global SyncFile Type 2' local and remote SYNCed'
            Try

                PathFileAbs_local_Type2 = _FragmentDirectory
                ' The local root is the fragment folder with syncRoot replaced, the same mapping
                ' the remote pass used for destination paths.
                PathFileAbs_local_Type2 = Replace(PathFileAbs_local_Type2, syncRoot, GlobalVariables.UploadDirectoryRoot)
                Lst_Files_local.Clear()
                ' Collects only the known data extensions and skips trash and log folders, so the
                ' filters below mainly guard against sidecar and checksum names.
                getAllFolders_local(PathFileAbs_local_Type2, Lst_Files_local)
                SyncGlobalFilePath_local = IO.Path.Combine(PathFileAbs_local_Type2, FileName_SyncGlobal & FileExtension_Syncfile)
                If IO.File.Exists(SyncGlobalFilePath_local) Then FileDate_SyncGlobal_local = IO.File.GetLastWriteTime(SyncGlobalFilePath_local) Else FileDate_SyncGlobal_local = DateAdd(DateInterval.Year, -99, Now)
                SyncGlobalFilePath_remote = IO.Path.Combine(PathFileAbs_remote_Type2, FileName_SyncGlobal & FileExtension_Syncfile)
                ' As in the remote pass, a thrown lookup of the global sync file skips the whole
                ' local walk.
                FileDate_SyncGlobal_remote = SmartGetFileDate(_sftp, SyncGlobalFilePath_remote, failuerFlag)

                If Not failuerFlag Then 'proceed sync as usual for type2 folders

                    For Each entry In Lst_Files_local

                        ' Publishes the local path being processed to this server's status slot.
                        GlobalVariables.Sync_message_storage(_StorageNr) = entry

                        FileStatus = True
                        Select Case IO.Path.GetExtension(entry).ToLower
                            Case FileExtension_Syncfile.ToLower : FileStatus = False
                            Case FileExtension_Checksum.ToLower : FileStatus = False
                        End Select
                        If InStr(entry.ToLower, DirectoryName_TrashBin.ToLower) > 0 Then FileStatus = False

                        If FileStatus Then
                            ' Local-to-remote mapping by replacing the local root text with the
                            ' remote root.
                            PathFileAbs_remote = Replace(entry, PathFileAbs_local_Type2, PathFileAbs_remote_Type2)
                            SyncFilePath_remote = PathFileAbs_remote & FileExtension_Syncfile
                            DirectoryName_local = IO.Path.GetDirectoryName(PathFileAbs_remote)
                            FileName_remote = IO.Path.GetFileName(PathFileAbs_remote)
                            ' FileStatus receives the failure flag here. A True return sets
                            ' FileStatus_local, which in this pass means the remote copy exists.
                            If SmartFileExists(_sftp, PathFileAbs_remote, FileStatus) Then
                                FileStatus_local = True
                                FileDate_remote = SmartGetFileDate(_sftp, PathFileAbs_remote, failuerFlag)
                                ' A failed date or size read sets FileStatus to True, which skips
                                ' this file in the block below.
                                If failuerFlag Then FileStatus = True
                                fileSizeInBytes_remote = SmartGetFileSize(_sftp, PathFileAbs_remote, failuerFlag)
                                If failuerFlag Then FileStatus = True
                                FileDate_Syncfile_remote = SmartGetFileDate(_sftp, SyncFilePath_remote, failuerFlag)
                            Else
                                FileStatus_local = False
                            End If
                            ' Reached only when no remote lookup threw. FileStatus then switches
                            ' meaning to "local file exists", which is true for every listed
                            ' entry.
                            If Not FileStatus Then
                                FileStatus = True
                                Dim lokale_datei As New IO.FileInfo(entry)
                                FileDate_local = lokale_datei.LastWriteTime
                                fileSizeInBytes_local = lokale_datei.Length
                                FileExtension = IO.Path.GetExtension(entry)
                                SyncFilePath_local = entry & FileExtension_Syncfile
                                ' Missing local sidecar gives the 99-years-back date, so the file
                                ' counts as changed since its last sync.
                                If IO.File.Exists(SyncFilePath_local) Then FileDate_Syncfile_local = IO.File.GetLastWriteTime(SyncFilePath_local) Else FileDate_Syncfile_local = DateAdd(DateInterval.Year, -99, Now)

                                Select Case True
                                    Case (FileStatus_local And FileStatus) 'local und remote file exists
                                        If FileExtension.ToLower = FileExtension_Metadata_A.ToLower Or FileExtension.ToLower = FileExtension_Metadata_B.ToLower Or FileExtension.ToLower = FileExtension_Metadata_C.ToLower Then
                                            StorageType = 1
                                        Else
                                            StorageType = 1
                                        End If
                                        ' Local time minus remote time in seconds, with the same
                                        ' one-second tolerance as the remote pass. For example,
                                        ' remote 10:00:10 and local 10:00:00 give -10, so the
                                        ' remote copy is considered newer.
                                        I_time = DateDiff(DateInterval.Second, FileDate_remote, FileDate_local)
                                        Select Case I_time
                                            Case Is > 1 'file is newer local-> upload to remote
                                                If SmartUpload(_sftp, entry, PathFileAbs_remote) Then
                                                    UpdateSyncFileOnBothSides(_sftp, SyncFilePath_local, SyncFilePath_remote)
                                                End If
                                            Case Is < -1 'file is newer remote -> download to local
                                                ' Re-reads the remote sidecar date and reuses
                                                ' FileStatus as the failure flag, so the download
                                                ' decision below needs a successful read.
                                                FileDate_Syncfile_remote = SmartGetFileDate(_sftp, SyncFilePath_remote, FileStatus) 'to get current filedatefrom remote
                                                I_time_global = DateDiff(DateInterval.Second, FileDate_Syncfile_local, FileDate_Syncfile_remote)
                                                If Not FileStatus Then
                                                    ' Within 3 seconds of sidecar time and with equal
                                                    ' sizes, the copies count as synced. Otherwise, for
                                                    ' example when a remote size of -1 marks a failed
                                                    ' lookup, the file is downloaded again.
                                                    If I_time_global <= 3 And fileSizeInBytes_local = fileSizeInBytes_remote Then
                                                        ' see if sync file is changed an if not verify FileSize with remote filesize -> if faulty -> replace local file by downloading from remote.
                                                    Else
                                                        If SmartDownload(_sftp, entry, PathFileAbs_remote) Then UpdateSyncFileOnBothSides(_sftp, SyncFilePath_local, SyncFilePath_remote)
                                                    End If
                                                End If
                                            Case Else
                                                StorageType = 1
                                        End Select
                                    Case (FileStatus_local And (Not FileStatus)) 'remote file exists but not local
                                        StorageType = 1
                                    Case ((Not FileStatus_local) And FileStatus) 'local file exists but not remote
                                        ' Local modification time minus the local global sync
                                        ' time. For example, a global sync at 08:00:00 and a local
                                        ' file at 09:00:00 give 3600, so the new local file is
                                        ' uploaded. A file older than the last global sync was
                                        ' deleted remotely, so it is moved to the local trash.
                                        I_time = DateDiff(DateInterval.Second, FileDate_SyncGlobal_local, FileDate_local)
                                        Select Case I_time
                                            Case Is > 1 'file is newer local
                                                If SmartUpload(_sftp, entry, PathFileAbs_remote) Then
                                                    UpdateSyncFileOnBothSides(_sftp, SyncFilePath_local, SyncFilePath_remote)
                                                End If
                                            Case Is < -1 'local file is older than the last global sync -> move given file local to trash bin
                                                MoveToTrashBin_lokal(entry)
                                        End Select
                                End Select

                            End If
                        End If

                    Next
                    ' Stamping the global sync file marks the end of a completed run. The next run
                    ' uses this time to tell new files from deleted ones. An exception inside the
                    ' loop jumps to Catch and leaves the old stamp.
                    UpdateSyncFileOnBothSides(_sftp, SyncGlobalFilePath_local, SyncGlobalFilePath_remote)
                End If
            Catch ex As Exception
                StorageType = 1
                Dim msg As String = ex.Message
            Finally
                _sftp.Disconnect()
                ' After Dispose this instance's client cannot be used, so SyncLocalRemote must not
                ' be called again on the same Sync.
                _sftp.Dispose()
            End Try


            ' Written even when a pass was skipped or failed, so "done" only signals that the
            ' thread has finished.
            GlobalVariables.Sync_message_storage(_StorageNr) = "done"

        End Sub

        ''' <summary>
        ''' Drops one leading backslash so Path.Combine does not treat path2 as rooted and discard
        ''' path1. Indexing path2(0) throws on an empty string.
        ''' </summary>
        Private Function SmartPathCombine(path1 As String, path2 As String) As String

            If path2(0) = "\" Then path2 = path2.Remove(0, 1)
            Return IO.Path.Combine(path1, path2)

        End Function

        ''' <summary>
        ''' Marks a file as synced. The local sidecar is touched or created empty, any remote
        ''' sidecar is deleted, and the local one is uploaded. SmartUpload then copies the server's
        ''' timestamp onto the local sidecar, so both sidecars end up with the same time for later
        ''' comparisons. Callers ignore the result.
        ''' </summary>
        Private Function UpdateSyncFileOnBothSides(ByVal _sftp As KellermanSoftware.NetSFtpLibrary.SFTP, ByVal absPathFile_local As String, ByVal relPathFile_remote As String) As Boolean

            Dim failureFlag As Boolean
            Dim Result As Boolean = False

            Try
                If IO.File.Exists(absPathFile_local) Then 'sync file local
                    IO.File.SetLastWriteTime(absPathFile_local, Now)
                Else
                    IO.File.WriteAllText(absPathFile_local, String.Empty)
                End If
                ' Callers pass full remote paths here. SmartFileExists splits off the directory
                ' and navigates to it from "/".
                If SmartFileExists(_sftp, relPathFile_remote, failureFlag) Then ' sync file remote
                    _sftp.DeleteFile(relPathFile_remote)
                End If
                ' If the existence check threw, the upload is skipped and the function returns
                ' False.
                If Not failureFlag Then
                    Result = SmartUpload(_sftp, absPathFile_local, relPathFile_remote)
                End If
            Catch ex As Exception
                Result = False
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Moves a remote file into one trash folder directly under root, whatever subfolder the
        ''' file came from, and then removes its sidecar. A file whose parent folder already ends
        ''' with the trash name counts as done. With no As clause, the function returns Object
        ''' holding a Boolean.
        ''' </summary>
        Private Function MoveToTrashBin_remote(ByVal _sftp As KellermanSoftware.NetSFtpLibrary.SFTP, ByVal absPathFile_remote As String, ByVal root As String)

            Dim Dir As String
            Dim FileName As String
            Dim DirectoryName As String

            Dir = IO.Path.GetDirectoryName(absPathFile_remote)

            'check if file is already located in Trash Bin'
            If Microsoft.VisualBasic.Right(Dir, GlobalVariables.DirectoryName_TrashBin.Length).ToLower = GlobalVariables.DirectoryName_TrashBin.ToLower Then
                Return True
            End If

            Dim TimeNow As DateTime = Now

            Try

                Dim PathfileTarget As String = IO.Path.Combine(root, GlobalVariables.DirectoryName_TrashBin, IO.Path.GetFileName(absPathFile_remote))
                Dim DirectoryNameTarget As String = IO.Path.Combine(root, GlobalVariables.DirectoryName_TrashBin)
                ' Path.Combine inserts backslashes on Windows, so every path is turned into SFTP
                ' form with forward slashes before it reaches the server.
                PathfileTarget = Replace(PathfileTarget, "\", "/")
                DirectoryNameTarget = Replace(DirectoryNameTarget, "\", "/")
                root = Replace(root, "\", "/")
                absPathFile_remote = Replace(absPathFile_remote, "\", "/")

                If Not _sftp.DirectoryExists(DirectoryNameTarget) Then 'target directory doesn't exist'
                    ' Removing the trash name leaves the parent folder, where the trash folder is
                    ' then created. Replace removes every occurrence of that name in the path.
                    Dim RelPathParent As String = Replace(DirectoryNameTarget, GlobalVariables.DirectoryName_TrashBin, String.Empty)
                    _sftp.CurrentDirectory = RelPathParent
                    _sftp.CreateDirectory(GlobalVariables.DirectoryName_TrashBin)
                End If
                _sftp.CurrentDirectory = root
                ' Source and target are made relative by deleting the root text, and the move runs
                ' with the current directory set to root.
                Dim PathFileRel_source As String = Replace(absPathFile_remote, root, String.Empty)
                Dim PathFileRel_target As String = Replace(PathfileTarget, root, String.Empty)
                Dim Resulttemp As Boolean = _sftp.MoveFile(PathFileRel_source, PathFileRel_target)
                ' If the move reports failure, the function returns False and leaves the sidecar
                ' alone.
                If Not Resulttemp Then Return False
                DirectoryName = IO.Path.GetDirectoryName(absPathFile_remote)
                _sftp.CurrentDirectory = DirectoryName
                FileName = IO.Path.GetFileName(absPathFile_remote)
                ' Delete by bare name after changing to the file's original folder. Any exception
                ' from here on still returns False, even though the file has already been moved.
                If _sftp.FileExists(FileName) Then _sftp.DeleteFile(FileName)
                FileName = FileName & FileExtension_Syncfile
                _sftp.DeleteFile(FileName)

            Catch ex As Exception
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Moves a local file into a trash folder inside its own directory, never a shared one. A
        ''' timestamp prefix keeps repeated deletions of the same name apart. The moved file's write
        ''' time is set to the time of the move.
        ''' </summary>
        Private Function MoveToTrashBin_lokal(ByVal absPathFile_lokal As String)

            'check if file is already located in Trash Bin'
            If Microsoft.VisualBasic.Right(IO.Path.GetDirectoryName(absPathFile_lokal), GlobalVariables.DirectoryName_TrashBin.Length).ToLower = GlobalVariables.DirectoryName_TrashBin.ToLower Then
                Return True
            End If

            Dim TimeNow As DateTime = Now
            ' Now.ToString follows the current culture. Spaces, colons, slashes and dots are
            ' removed, and the resolution is one second.
            Dim TimeNowString As String = TimeNow.ToString
            TimeNowString = Replace(TimeNow.ToString, " ", String.Empty)
            TimeNowString = Replace(TimeNowString, ":", String.Empty)
            TimeNowString = Replace(TimeNowString, "/", String.Empty)
            TimeNowString = Replace(TimeNowString, " ", String.Empty)
            TimeNowString = Replace(TimeNowString, ".", String.Empty)
            Try

                Dim DirectoryNameTarget As String = IO.Path.Combine(IO.Path.GetDirectoryName(absPathFile_lokal), GlobalVariables.DirectoryName_TrashBin)
                Dim PathfileTarget As String = IO.Path.Combine(DirectoryNameTarget, IO.Path.GetFileName(absPathFile_lokal))
                Dim FileName As String = IO.Path.GetFileName(absPathFile_lokal)
                ' The prefix is the compacted time text from above joined by an underscore. Two
                ' moves of the same name within one second would produce the same target.
                FileName = TimeNowString & "_" & FileName
                PathfileTarget = IO.Path.Combine(DirectoryNameTarget, FileName)
                If Not IO.Directory.Exists(DirectoryNameTarget) Then
                    IO.Directory.CreateDirectory(DirectoryNameTarget)
                End If
                IO.File.Move(absPathFile_lokal, PathfileTarget)
                ' The file's write time becomes the move time, so it records when the file entered
                ' the trash rather than its last edit.
                IO.File.SetLastWriteTime(PathfileTarget, TimeNow)
                ' The sync extension is appended to the data path, and that path is what
                ' FileNuke receives.
                absPathFile_lokal = absPathFile_lokal & FileExtension_Syncfile
                PathfileTarget = IO.Path.ChangeExtension(PathfileTarget, FileExtension_Syncfile)
                FileNuke(absPathFile_lokal, 2)

            Catch ex As Exception
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Recursively collects only files with the listed data extensions. An empty Case arm falls
        ''' through to Add, and Case Else skips the file. Subfolders whose full path contains the
        ''' trash name or ".CaltaTor.Logfiles" are not entered. On an exception it returns False, and
        ''' entries found so far stay in the list.
        ''' </summary>
        Private Function getAllFolders_local(ByVal sDir As String, ByRef lstFilesFound As List(Of String)) As Boolean

            Try

                For Each f As String In IO.Directory.GetFiles(sDir, "*")
                    Dim fileextension As String = IO.Path.GetExtension(f).ToLower
                    Select Case fileextension
                        Case FileExtension_CheckOut.ToLower
                        Case FileExtension_Contentdata_A.ToLower
                        Case FileExtension_Contentdata_B.ToLower
                        Case FileExtension_Contentdata_C.ToLower
                        Case FileExtension_Metadata_A.ToLower
                        Case FileExtension_Metadata_B.ToLower
                        Case FileExtension_Metadata_C.ToLower
                        Case FileExtension_Userdata_A.ToLower
                        Case FileExtension_Userdata_B.ToLower
                        Case FileExtension_Userdata_C.ToLower
                        Case Else
                            Continue For
                    End Select
                    lstFilesFound.Add(f.ToString)
                Next

                For Each d As String In IO.Directory.GetDirectories(sDir)
                    If d = "." Or d = ".." Then d = String.Empty
                    If d.ToLower.Contains(DirectoryName_TrashBin.ToLower) Then d = String.Empty
                    If d.ToLower.Contains(".CaltaTor.Logfiles".ToLower) Then d = String.Empty
                    If Not (d = String.Empty) Then
                        getAllFolders_local(d, lstFilesFound)
                    End If

                Next
            Catch ex As Exception
                Dim msg As String = ex.Message
                Return False
            End Try
            ' The same list is passed ByRef at every recursion level, so each level's Distinct
            ' replaces the caller's list with a deduplicated copy.
            lstFilesFound = lstFilesFound.Distinct.ToList
            Return True

        End Function

        ''' <summary>
        ''' Walks the remote tree from sDir and adds each data file with its full path. The listing
        ''' is requested for both "*" and ".*" so hidden entries are included too. Subfolders
        ''' containing the trash name or the log folder name are not entered.
        ''' </summary>
        Private Function getAllFolders_remote(ByVal _sftp As KellermanSoftware.NetSFtpLibrary.SFTP, ByVal sDir As String, ByRef lstFilesFound As List(Of RemoteFileStructure)) As Boolean

            Dim lst_ftp_DirectoryListing As List(Of KellermanSoftware.NetSFtpLibrary.FTPFileInfo) = New List(Of KellermanSoftware.NetSFtpLibrary.FTPFileInfo)
            Dim lst_Data_Norm As List(Of KellermanSoftware.NetSFtpLibrary.FTPFileInfo) = New List(Of KellermanSoftware.NetSFtpLibrary.FTPFileInfo)
            Dim lst_Data_Hidden As List(Of KellermanSoftware.NetSFtpLibrary.FTPFileInfo) = New List(Of KellermanSoftware.NetSFtpLibrary.FTPFileInfo)
            Dim fileextension As String
            Dim File_Remote As RemoteFileStructure
            Dim constraint As String

            Try

                ' Changes the client's current directory. The Smart helpers reset it to "/" before
                ' navigating, so they do not depend on where this walk leaves it.
                _sftp.CurrentDirectory = sDir
                lst_Data_Norm = _sftp.GetDirectoryListing("*", True)
                lst_Data_Hidden = _sftp.GetDirectoryListing(".*", True)
                lst_ftp_DirectoryListing.AddRange(lst_Data_Norm)
                lst_ftp_DirectoryListing.AddRange(lst_Data_Hidden)


                For Each f As KellermanSoftware.NetSFtpLibrary.FTPFileInfo In lst_ftp_DirectoryListing
                    If f.IsDirectory = False Then
                        fileextension = IO.Path.GetExtension(f.FileName).ToLower
                        Select Case fileextension
                            Case FileExtension_CheckOut.ToLower
                            Case FileExtension_Contentdata_A.ToLower
                            Case FileExtension_Contentdata_B.ToLower
                            Case FileExtension_Contentdata_C.ToLower
                            Case FileExtension_Metadata_A.ToLower
                            Case FileExtension_Metadata_B.ToLower
                            Case FileExtension_Metadata_C.ToLower
                            Case FileExtension_Userdata_A.ToLower
                            Case FileExtension_Userdata_B.ToLower
                            Case FileExtension_Userdata_C.ToLower
                            Case Else
                                Continue For
                        End Select
                        File_Remote.files_remote = f
                        ' Path.Combine joins with a backslash on Windows. The helpers that later
                        ' use this path replace backslashes with forward slashes before talking to
                        ' the server.
                        File_Remote.relPathFile = IO.Path.Combine(sDir, f.FileName)
                        lstFilesFound.Add(File_Remote)
                    End If
                Next

                For Each d As KellermanSoftware.NetSFtpLibrary.FTPFileInfo In lst_ftp_DirectoryListing

                    If d.IsDirectory Then
                        ' Blanking the name marks a directory to skip. It changes the listing
                        ' object itself, not a copy of the name.
                        If d.FileName = "." Or d.FileName = ".." Then d.FileName = String.Empty
                        If d.FileName.ToLower.Contains(DirectoryName_TrashBin.ToLower) Then d.FileName = String.Empty
                        If d.FileName.ToLower.Contains(".CaltaTor.Logfiles".ToLower) Then d.FileName = String.Empty
                        If Not (d.FileName = String.Empty) Then
                            constraint = IO.Path.Combine(sDir, d.FileName)
                            ' The recursive result is ignored. An exception inside a subfolder
                            ' ends only that branch, and the parent goes on with its other
                            ' folders.
                            getAllFolders_remote(_sftp, constraint, lstFilesFound)
                        End If
                    End If

                Next

            Catch ex As Exception
                Dim msg As String = ex.Message
                Return False
            End Try
            lstFilesFound = lstFilesFound.Distinct.ToList
            Return True

        End Function

        ''' <summary>
        ''' Uploads a file to a full remote path and first creates any missing remote folders one
        ''' segment at a time from "/". It then copies the server's modification time onto the local
        ''' file, so later second-level comparisons see the two as equal. Errors while creating
        ''' folders occur outside the Try and reach the caller; upload errors return False.
        ''' </summary>
        Private Function SmartUpload(ByVal _sftp As KellermanSoftware.NetSFtpLibrary.SFTP, ByVal flocal As String, ByVal fremote As String) As Boolean

            Dim rem_dir As String
            Dim FolderMessage As String
            Dim rem_dir_Pure() As String

            rem_dir = IO.Path.GetDirectoryName(fremote)
            ' Starting at "/" lets each relative segment below be checked and created under the
            ' previous one.
            _sftp.CurrentDirectory = "/"
            rem_dir = Replace(rem_dir, "\", "/")

            If Not _sftp.DirectoryExists(rem_dir) Then
                rem_dir_Pure = rem_dir.Split("/"c)

                For Each param As String In rem_dir_Pure

                    If Not param = String.Empty Then
                        If Not _sftp.DirectoryExists(param) Then _sftp.CreateDirectory(param)
                        ' Trimming a trailing slash avoids a doubled "//" when the current
                        ' directory is "/".
                        _sftp.CurrentDirectory = _sftp.CurrentDirectory.TrimEnd("/"c) & "/" & param
                    End If

                Next
            Else
                _sftp.CurrentDirectory = rem_dir
            End If

            Try
                _sftp.UploadFile(flocal, fremote)
                ' The date is read by bare file name, which works because the current directory
                ' was just set to the file's folder.
                Dim SFTP_date_temp As DateTime = _sftp.GetFileDate(IO.Path.GetFileName(fremote))
                IO.File.SetLastWriteTime(flocal, SFTP_date_temp)
            Catch ex As Exception
                FolderMessage = ex.Message
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Creates the missing local folders segment by segment, downloads the file and stamps it
        ''' with the server's modification time. Any exception returns False.
        ''' </summary>
        Private Function SmartDownload(ByVal _sftp As KellermanSoftware.NetSFtpLibrary.SFTP, ByVal flocal As String, ByVal fremote As String) As Boolean

            Dim loc_dir As String
            Dim loc_dir_Pure() As String
            Dim loc_dir_build As String = String.Empty

            Try
                loc_dir = IO.Path.GetDirectoryName(flocal)

                If Not IO.Directory.Exists(loc_dir) Then
                    loc_dir = Replace(loc_dir, "/", "\")
                    loc_dir_Pure = loc_dir.Split("\"c)

                    For Each param As String In loc_dir_Pure
                        If Not param = String.Empty Then
                            If loc_dir_build = String.Empty Then
                                loc_dir_build = param
                            Else
                                loc_dir_build = loc_dir_build & "\" & param
                            End If
                            If Not IO.Directory.Exists(loc_dir_build) Then
                                IO.Directory.CreateDirectory(loc_dir_build)
                            End If
                        End If
                    Next
                End If

                _sftp.DownloadFile(flocal, fremote)
                ' Reads the date by bare name from the client's current remote directory, which
                ' this method does not set. It relies on the earlier lookups that navigated to the
                ' file's folder.
                Dim SFTP_date_temp As DateTime = _sftp.GetFileDate(IO.Path.GetFileName(fremote))
                IO.File.SetLastWriteTime(flocal, SFTP_date_temp)

            Catch ex As Exception
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Tells apart "absent" (False with failureFlag False) and "could not check" (False with
        ''' failureFlag True). A missing directory counts as absent.
        ''' </summary>
        Private Function SmartFileExists(ByVal _sftp As KellermanSoftware.NetSFtpLibrary.SFTP, ByVal relPathFile_remote As String, ByRef failureFlag As Boolean) As Boolean

            Dim FileName As String
            Dim DirectoryName As String = IO.Path.GetDirectoryName(relPathFile_remote)
            FileName = IO.Path.GetFileName(relPathFile_remote)
            Dim Result As Boolean
            failureFlag = False

            Try
                _sftp.CurrentDirectory = "/"
                DirectoryName = Replace(DirectoryName, "\", "/")
                If _sftp.DirectoryExists(DirectoryName) Then
                    _sftp.CurrentDirectory = DirectoryName
                    Result = _sftp.FileExists(FileName)
                    Return Result
                End If
            Catch ex As Exception
                failureFlag = True
                Return False
            End Try

            Return False
        End Function

        ''' <summary>
        ''' A missing file or folder returns a date 99 years before now, and so does a failed
        ''' lookup, which also sets failureflag. Any real date then compares as newer in the
        ''' callers' DateDiff checks.
        ''' </summary>
        Private Function SmartGetFileDate(ByVal _sftp As KellermanSoftware.NetSFtpLibrary.SFTP, ByVal relPathFile_remote As String, ByRef failureflag As Boolean) As Date

            Dim DirectoryName As String = IO.Path.GetDirectoryName(relPathFile_remote)
            Dim FileName As String = IO.Path.GetFileName(relPathFile_remote)
            failureflag = False

            Try
                _sftp.CurrentDirectory = "/"
                DirectoryName = Replace(DirectoryName, "\", "/")
                If _sftp.DirectoryExists(DirectoryName) Then
                    _sftp.CurrentDirectory = DirectoryName
                    If _sftp.FileExists(FileName) Then
                        Return _sftp.GetFileDate(FileName)
                    Else
                        Return DateAdd(DateInterval.Year, -99, Now)
                    End If
                End If
            Catch ex As Exception
                failureflag = True
            End Try

            Return DateAdd(DateInterval.Year, -99, Now)

        End Function

        ''' <summary>
        ''' Returns -1 for a missing file or a failed lookup. A local size is never negative, so -1
        ''' never matches and the equality check forces a resync.
        ''' </summary>
        Private Function SmartGetFileSize(ByVal _sftp As KellermanSoftware.NetSFtpLibrary.SFTP, ByVal relPathFile_remote As String, ByRef failureflag As Boolean) As Double

            Dim DirectoryName As String = IO.Path.GetDirectoryName(relPathFile_remote)
            Dim FileName As String = IO.Path.GetFileName(relPathFile_remote)
            failureflag = False

            Try
                _sftp.CurrentDirectory = "/"
                DirectoryName = Replace(DirectoryName, "\", "/")
                If _sftp.DirectoryExists(DirectoryName) Then
                    _sftp.CurrentDirectory = DirectoryName
                    If _sftp.FileExists(FileName) Then
                        Return _sftp.GetFileSize(FileName)
                    Else
                        Return -1
                    End If
                End If
            Catch ex As Exception
                failureflag = True
                Return -1
            End Try

            Return -1

        End Function

        Private Sub SFTP_FtpTransferProgressChangedEvent1(ByVal sender As Object, ByVal e As KellermanSoftware.NetSFtpLibrary.TransferProgressChangedEventArgs)

        End Sub

        Private Sub SFTP_FtpTransferProgressChangedEvent2(ByVal sender As Object, ByVal e As KellermanSoftware.NetSFtpLibrary.TransferProgressChangedEventArgs)

        End Sub

        Private Sub SFTP_FtpTransferProgressChangedEvent3(ByVal sender As Object, ByVal e As KellermanSoftware.NetSFtpLibrary.TransferProgressChangedEventArgs)

        End Sub

        Private Sub SFTP_FtpTransferCompleted1(ByVal sender As Object, ByVal e As KellermanSoftware.NetSFtpLibrary.TransferCompletedEventArgs)

        End Sub

        Private Sub SFTP_FtpTransferCompleted2(ByVal sender As Object, ByVal e As KellermanSoftware.NetSFtpLibrary.TransferCompletedEventArgs)

        End Sub

        Private Sub SFTP_FtpTransferCompleted3(ByVal sender As Object, ByVal e As KellermanSoftware.NetSFtpLibrary.TransferCompletedEventArgs)

        End Sub

        Public Sub SetLabelText(ByVal LabelObject As Label, ByVal Value As String)

            ' InvokeRequired required compares the thread ID of the
            ' calling thread to the thread ID of the creating thread.
            ' If these threads are different, it returns true.
            If LabelObject.InvokeRequired Then
                Dim d As New SetLabelTextDelegate(AddressOf SetLabelText)
                ' Invoke runs the delegate on the label's owning thread and waits for it. The
                ' second call then finds InvokeRequired False and sets the text.
                LabelObject.Invoke(d, LabelObject, Value)
            Else
                LabelObject.Text = Value
                ' Refresh repaints at once, so the new text shows even while the UI thread is
                ' busy.
                LabelObject.Refresh()
            End If

        End Sub

        ''' <summary>
        ''' Returns a file name, not a path, that is free in TargetPath. It starts from the original
        ''' or the suggested name and then tries "bare (2).ext", "bare (3).ext" and so on. For
        ''' example, if "a.dat" and "a (2).dat" exist, it returns "a (3).dat". When the counter
        ''' reaches 100 it stops and returns the last candidate, even if that name is taken.
        ''' </summary>
        Private Function GetCopyFileName_locale(ByVal filename As String, ByVal NewFileName As String, ByVal TargetPath As String) As String
            Dim counter As Integer
            Dim maxcount As Integer = 100
            Dim FileExt As String
            Dim FileBareName As String
            Dim fullfilepath As String = String.Empty
            Dim fileavailable = False
            counter = 1
            If NewFileName = String.Empty Then
                FileExt = IO.Path.GetExtension(filename)
                FileBareName = IO.Path.GetFileNameWithoutExtension(filename)
                fullfilepath = filename
            Else
                FileExt = IO.Path.GetExtension(NewFileName)
                FileBareName = IO.Path.GetFileNameWithoutExtension(NewFileName)
                fullfilepath = NewFileName
            End If
            Do Until fileavailable = True Or counter >= maxcount
                If IO.File.Exists(IO.Path.Combine(TargetPath, fullfilepath)) Then
                    counter = counter + 1
                    fullfilepath = FileBareName & " (" & counter.ToString & ")" & FileExt
                Else
                    fileavailable = True
                End If

            Loop

            Return fullfilepath
        End Function

    End Class

    ''' <summary>
    ''' Uploads a snapshot of a local file. The file is copied to a temporary name in the same
    ''' folder, and the copy is handed to an Upload running on its own thread, which deletes the
    ''' copy afterwards. The call returns as soon as the thread has started.
    ''' </summary>
    Public Sub Thread_UploadFile_SFTP(ByVal WorkspaceID As String, ByVal ServerNumber As Integer, ByVal PathFileAbs_local As String, ByVal PathFile_remote As String, ByVal _resume As Boolean)

        Dim dir As String = IO.Path.GetDirectoryName(PathFileAbs_local)
        Dim FileTempPath As String = RandomFileNameFunctionFast(dir)
        Dim fileNAme_current As String = IO.Path.GetFileName(PathFileAbs_local)
        ' Copying the file lets the original change while the upload runs. File.Copy throws if the
        ' temporary path already exists.
        IO.File.Copy(PathFileAbs_local, FileTempPath)

        Select Case ServerNumber
            Case 1
                ' Removes the first five characters, which is the length of the server prefix,
                ' without checking what they are. A path shorter than five characters throws.
                PathFile_remote = PathFile_remote.Remove(0, "SFTP1".Length)
            Case 2
                PathFile_remote = PathFile_remote.Remove(0, "SFTP2".Length)
            Case Else
                PathFile_remote = PathFile_remote.Remove(0, "SFTP3".Length)
        End Select

        Dim syncUpload As Upload
        ' Connection settings are read on the calling thread, so a bad port setting throws here
        ' and the thread is never started.
        syncUpload = New Upload(FileTempPath, PathFile_remote, _resume, SFTP_Adress(ServerNumber, WorkspaceID), SFTP_UserName(ServerNumber, WorkspaceID), SFTP_Password(ServerNumber, WorkspaceID), SFTP_Port(ServerNumber, WorkspaceID))
        Dim thread_UploadList As Threading.Thread
        thread_UploadList = New Threading.Thread(AddressOf syncUpload.UploadFile)
        thread_UploadList.Start()

    End Sub

    ''' <summary>
    ''' Performs one upload of one file with its own client. The client is disposed when UploadFile
    ''' ends, so each instance is used once.
    ''' </summary>
    Public Class Upload
        Private _PathFile_remote As String
        Private _PathFile_local As String
        Private _sftp As KellermanSoftware.NetSFtpLibrary.SFTP = New KellermanSoftware.NetSFtpLibrary.SFTP("LICENSE_USER", "LICENSE_KEY")
        Private _SFTP_Adress As String
        Private _SFTP_Password As String
        Private _SFTP_Port As Integer
        Private _SFTP_UserName As String
        Private _resume As Boolean

        Public Sub New(ByVal PathFileAbs_local As String, ByVal PathFile_remote As String, ByVal _resume As Boolean, ByVal SFTP_Adress As String, ByVal SFTP_UserName As String, ByVal SFTP_Password As String, ByVal SFTP_Port As String)

            _PathFile_local = PathFileAbs_local
            _PathFile_remote = PathFile_remote
            _SFTP_Adress = SFTP_Adress
            _SFTP_Password = SFTP_Password
            _SFTP_Port = SFTP_Port
            _SFTP_UserName = SFTP_UserName
            Me._resume = _resume

        End Sub

        ''' <summary>
        ''' Resumes the upload if resuming is requested and the remote file already exists;
        ''' otherwise it starts an asynchronous upload. It waits until the client is idle and then
        ''' deletes the local temporary copy. Exceptions are swallowed, and an exception before the
        ''' delete leaves the temporary copy in place.
        ''' </summary>
        Public Sub UploadFile()

            Try
                _sftp.HostAddress = _SFTP_Adress
                _sftp.UserName = _SFTP_UserName
                _sftp.Password = _SFTP_Password
                _sftp.Port = _SFTP_Port
                _sftp.OverwriteFiles = False
                _sftp.OverwriteReadOnlyFiles = False
                _sftp.SshKeyFile = ""
                _sftp.SshPassphrase = ""

                If _resume Then
                    If _sftp.FileExists(_PathFile_remote) Then
                        _sftp.ResumeUploadFile(_PathFile_local, _PathFile_remote)
                    Else
                        _sftp.UploadFileAsync(_PathFile_local, _PathFile_remote)
                    End If
                Else
                    _sftp.UploadFileAsync(_PathFile_local, _PathFile_remote)
                End If

                ' Waits for the asynchronous upload to finish, so the local copy is not deleted
                ' while it is still being read. Sleep(0) only yields the time slice, so the loop
                ' keeps a CPU core busy.
                Do Until (_sftp.IsBusy = False)
                    Threading.Thread.Sleep(0)
                Loop

                IO.File.Delete(_PathFile_local)

            Catch ex As Exception

            Finally
                ' Disconnect and Dispose run on every path, ending this client's use.
                _sftp.Disconnect()
                _sftp.Dispose()
            End Try

        End Sub

    End Class

End Module

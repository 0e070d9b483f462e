Imports System.IO
Imports System.Threading
Imports KellermanSoftware.NetSFtpLibrary


Namespace NetSFtpLibrarySimpleDemo


''' <summary>
''' Example Demo form from SFTP full source code
''' Used for example of upload, download , delete and so on
''' It's rewritten for CaltaTor in the rest the code...
''' </summary>
''' <remarks>
''' It's important to note that we've run the Async commands on a separate thread. You can buffer or start
''' additional file transfers and directory listing operations without issues.
''' </remarks>
Partial Public Class Demo

    Private _sftp As SFTP
    Public _sftpCaltaTor_tmp As SFTP  ' <- only used for login test
    ''' <summary>
    ''' Indexes 1 to 3 are the three storage servers and index 0 is never assigned. Every
    ''' CaltaTor_SFTP_* method uses DriveNumber directly as the index, so a value outside 0..3 throws
    ''' IndexOutOfRangeException. Elements stay Nothing until CaltaTor_SFTP_InitializeSFTPComponent
    ''' runs.
    ''' </summary>
    Public _sftpCaltaTor(3) As SFTP   '  0 <- nothing, 1 - Storage 1 , 2 - Storage 2 ..
    ''' <summary>
    ''' Every listing call overwrites this shared list.
    ''' </summary>
    Private _files As List(Of FTPFileInfo)
    Private _IamBusy As Boolean = False
    Private _uploadInAction As Boolean = False


    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        CaltaTor_SFTP_InitializeSFTPComponent()

    End Sub


#Region "Events"


    ''' <summary>
    ''' Event for transfers
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FtpTransferCompleted(ByVal sender As Object, ByVal e As TransferCompletedEventArgs)
        Code_Base.SystemLog("File transfer completed...", False)
        _uploadInAction = False
    End Sub

    ''' <summary>
    ''' Event for CaltaTor SFTP transfer
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CaltaTor_SFTP_FtpTransferCompleted(ByVal sender As Object, ByVal e As TransferCompletedEventArgs)
        Code_Base.SystemLog("File transfer completed...", False)
        ' Completion clears the transfer gate that CaltaTor_SFTP_UploadFile and
        ' CaltaTor_SFTP_DownloadFile check.
        _uploadInAction = False
    End Sub

    Private Sub CaltaTor_SFTP_FtpTransferCompleted1(ByVal sender As Object, ByVal e As TransferCompletedEventArgs)
        Code_Base.SystemLog("File transfer completed...", False)
        _uploadInAction = False
        ' Each per-server completion also resets the shared async counter.
        FileTransfer.async_count = 0
    End Sub

    Private Sub CaltaTor_SFTP_FtpTransferCompleted2(ByVal sender As Object, ByVal e As TransferCompletedEventArgs)
        Code_Base.SystemLog("File transfer completed...", False)
        _uploadInAction = False
        FileTransfer.async_count = 0
    End Sub

    Private Sub CaltaTor_SFTP_FtpTransferCompleted3(ByVal sender As Object, ByVal e As TransferCompletedEventArgs)
        Code_Base.SystemLog("File transfer completed...", False)
        _uploadInAction = False
        FileTransfer.async_count = 0
    End Sub

    ''' <summary>
    ''' Event again for report on transfer
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FtpTransferProgressChangedEvent(ByVal sender As Object, ByVal e As TransferProgressChangedEventArgs)
    End Sub

    Private Sub FtpTransferProgressChangedEvent1(ByVal sender As Object, ByVal e As TransferProgressChangedEventArgs)
    End Sub

    Private Sub FtpTransferProgressChangedEvent2(ByVal sender As Object, ByVal e As TransferProgressChangedEventArgs)
    End Sub

    Private Sub FtpTransferProgressChangedEvent3(ByVal sender As Object, ByVal e As TransferProgressChangedEventArgs)
    End Sub

    ''' <summary>
    ''' Event again for report on transfer
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CaltaTor_SFTP_FtpTransferProgressChangedEvent(ByVal sender As Object, ByVal e As TransferProgressChangedEventArgs)
        Dim progressString As String
        Dim progressString2 As String
        Dim progressString3 As String

        progressString = "Transfer [" & _sftpCaltaTor(1).CurrentFileBeingTransferred & " in " & _sftpCaltaTor(1).CurrentDirectoryBeingTransferred & "]: " & e.ProgressPercentage & "% (" & e.BytesTransferred.ToString & " of " & e.TotalBytesToTransfer & " bytes)" & vbNewLine
        progressString2 = "Transfer [" & _sftpCaltaTor(2).CurrentFileBeingTransferred & " in " & _sftpCaltaTor(2).CurrentDirectoryBeingTransferred & "]: " & e.ProgressPercentage & "% (" & e.BytesTransferred.ToString & " of " & e.TotalBytesToTransfer & " bytes)" & vbNewLine
        progressString3 = "Transfer [" & _sftpCaltaTor(3).CurrentFileBeingTransferred & " in " & _sftpCaltaTor(3).CurrentDirectoryBeingTransferred & "]: " & e.ProgressPercentage & "% (" & e.BytesTransferred.ToString & " of " & e.TotalBytesToTransfer & " bytes)" & vbNewLine

        progressString = sender.CurrentFileBeingTransferredDestination.ToString + sender.KiloBytePerSecond.ToString

    End Sub

    Private Sub CaltaTor_SFTP_FtpTransferProgressChangedEvent1(ByVal sender As Object, ByVal e As TransferProgressChangedEventArgs)
        FileTransfer.UploadPercentage = e.ProgressPercentage
        ' sender is read late-bound, so this needs Option Strict Off. It fails at run time if the
        ' sender has no KiloBytePerSecond member.
        FileTransfer.kBperSec = sender.KiloBytePerSecond
    End Sub

    Private Sub CaltaTor_SFTP_FtpTransferProgressChangedEvent2(ByVal sender As Object, ByVal e As TransferProgressChangedEventArgs)
        FileTransfer.UploadPercentage = e.ProgressPercentage
        FileTransfer.kBperSec = sender.KiloBytePerSecond
    End Sub

    Private Sub CaltaTor_SFTP_FtpTransferProgressChangedEvent3(ByVal sender As Object, ByVal e As TransferProgressChangedEventArgs)
        FileTransfer.UploadPercentage = e.ProgressPercentage
        FileTransfer.kBperSec = sender.KiloBytePerSecond
    End Sub

    Private Sub Demo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Ignore this SFTP object.  Used simply to load the dll in the GUI
        _sftp = New SFTP
        _sftp.EnableLogging()

    End Sub

    ''' <summary>
    ''' This function for CaltaTor Initializes the SFTP component
    ''' </summary>
    Public Sub CaltaTor_SFTP_InitializeSFTPComponent()

        ' This must run before any CaltaTor_SFTP_* call, because those methods dereference
        ' _sftpCaltaTor elements, which are Nothing until these lines run.
        _sftp = New SFTP("YOUR_LICENSE_USER", "YOUR_LICENSE_KEY")
        _sftpCaltaTor_tmp = New SFTP("YOUR_LICENSE_USER", "YOUR_LICENSE_KEY")
        _sftpCaltaTor(1) = New SFTP("YOUR_LICENSE_USER", "YOUR_LICENSE_KEY")
        _sftpCaltaTor(2) = New SFTP("YOUR_LICENSE_USER", "YOUR_LICENSE_KEY")
        _sftpCaltaTor(3) = New SFTP("YOUR_LICENSE_USER", "YOUR_LICENSE_KEY")

        _sftpCaltaTor(1).EnableLogging()
        _sftpCaltaTor(2).EnableLogging()
        _sftpCaltaTor(3).EnableLogging()

        ' The same handler receives both overall and per-file progress, so
        ' FileTransfer.UploadPercentage holds whichever of the two was raised last.
        AddHandler _sftpCaltaTor(1).OverallProgressEvent, AddressOf CaltaTor_SFTP_FtpTransferProgressChangedEvent1
        AddHandler _sftpCaltaTor(1).FileProgressEvent, AddressOf CaltaTor_SFTP_FtpTransferProgressChangedEvent1

        AddHandler _sftpCaltaTor(2).OverallProgressEvent, AddressOf CaltaTor_SFTP_FtpTransferProgressChangedEvent2
        AddHandler _sftpCaltaTor(2).FileProgressEvent, AddressOf CaltaTor_SFTP_FtpTransferProgressChangedEvent2

        AddHandler _sftpCaltaTor(3).OverallProgressEvent, AddressOf CaltaTor_SFTP_FtpTransferProgressChangedEvent3
        AddHandler _sftpCaltaTor(3).FileProgressEvent, AddressOf CaltaTor_SFTP_FtpTransferProgressChangedEvent3
    End Sub


#End Region

#Region "GUI"

    Private Delegate Sub LoadDirectoryDelegate(path As String)
    Private Delegate Sub SetCommandGuiDelegate(enabled As Boolean)
    Private Delegate Sub SetStatusDelegate(text As String)


    'Change the state of the connection GUI
    Private Sub SetConnectGui(enabled As Boolean)
        txtHost.Enabled = enabled
        txtLogin.Enabled = enabled
        txtPass.Enabled = enabled
        txtPort.Enabled = enabled
        txtPrivateKeyFile.Enabled = enabled
        txtPassphrase.Enabled = enabled
        chkOverWrite.Enabled = enabled
        chkReadOnly.Enabled = enabled
    End Sub
    'Change the state of the commands GUI
    Private Sub SetCommandGui(enabled As Boolean)

        ' Calls from a worker thread are re-run on the UI thread. The early Return stops the
        ' controls from being touched off that thread.
        If InvokeRequired Then
            Invoke(New SetCommandGuiDelegate(AddressOf SetCommandGui), enabled)
            Return
        End If
        btnCreateDirectory.Enabled = enabled
        btnDeleteDirectory.Enabled = enabled

        btnDownloadDir.Enabled = enabled
        btnUploadDir.Enabled = enabled
        btnDownloadFile.Enabled = enabled
        btnUploadFile.Enabled = enabled
        btnDeleteFile.Enabled = enabled
        btnRenameFile.Enabled = enabled

    End Sub
    'Set the status bar text (invoke the GUI thread if necessary)
    Private Sub SetStatus(ByVal s As String)
        If status.InvokeRequired Then
            status.Invoke(New SetStatusDelegate(AddressOf SetStatus), s)
            Return
        End If

        ' Items are looked up by Name, so the designer names "Label" and "FTPCode" must not
        ' change.
        status.Items("Label").Text = s
        status.Refresh()
    End Sub
    'Set the status code field
    Private Sub SetCode(ByVal response As FtpResponse)
        status.Items("FTPCode").Text = "FTP Status: " & response.Text
        status.Refresh()

    End Sub
    'Load the specified directory
    Public Sub LoadDirectory(dirName As String)
        SetStatus("Loading directory list...")

        If treeDir.InvokeRequired Then
            Invoke(New LoadDirectoryDelegate(AddressOf LoadDirectory), dirName)
            Return
        End If

        ' The name is appended with no separator. The comparisons in
        ' CaltaTor_SFTP_LoadDirectoryList assume CurrentDirectory ends in "/".
        If dirName.Length > 0 Then
            _sftp.CurrentDirectory = _sftp.CurrentDirectory & dirName
        End If

        _files = _sftp.GetDirectoryListing()
        treeDir.Nodes.Clear()
        treeFiles.Nodes.Clear()

        Dim addedUpDir As Boolean = False
        Dim node As TreeNode

        For Each item As FTPFileInfo In _files
            If item.IsDirectory Then
                treeDir.Nodes.Add(item.FileName)
                If item.FileName = ".." OrElse item.FileName = "." Then addedUpDir = True
            Else
                node = treeFiles.Nodes.Add(item.FileName)
                node.ToolTipText = "Modified: " & item.Modified.ToString() & vbLf & "Size: " & item.SizeInBytes
            End If
        Next

        ' A ".." entry is always offered so the user can move up, even when the server lists
        ' neither "." nor "..".
        If Not addedUpDir Then
            treeDir.Nodes.Insert(0, "..")
        End If

        SetStatus("")
    End Sub
    ''' <summary>
    ''' Is the connection still alive ?
    ''' </summary>
    ''' <param name="DriveNumber">Storage Number</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CaltaTor_SFTP_AreWeOnline(ByVal DriveNumber As Integer, ByVal WorkspaceIndex As Integer) As Boolean
        Dim returnvalue As Integer
        Try
            If Not (_sftpCaltaTor(DriveNumber).IsConnected) Then
                returnvalue = CaltaTor_SFTP_LoginLogoutSingleServer(True, DriveNumber, WorkspaceIndex)
                ' CaltaTor_SFTP_LoginLogoutSingleServer returns -1 on success and 0 on failure, so
                ' -1 here means the server is online again.
                If returnvalue = -1 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            Code_Base.SystemLog("Server not connected: " & DriveNumber & "  " & ex.Message, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Load directory list (SFTP)
    ''' Just directories. If that's a root directory filter the root directory.
    ''' </summary>
    ''' <param name="DriveNumber"></param>
    ''' <returns></returns>
    Public Function CaltaTor_SFTP_LoadDirectoryList(ByVal DriveNumber As Integer, ByVal dirname As String, ByVal SearchPattern As String, ByVal SearchOption As System.IO.SearchOption, ByRef TryAgainIamBusy As Boolean) As String()

        Dim DirectoryList As New List(Of String)

        DirectoryList.Clear()

        ' _IamBusy is a plain Boolean shared by both listing methods. A caller that gets
        ' TryAgainIamBusy = True receives an empty array and has to retry. An empty array with
        ' TryAgainIamBusy = False means no matches or a swallowed error.
        If _IamBusy Then
            TryAgainIamBusy = True
            Return DirectoryList.ToArray()
        End If
        _IamBusy = True

        Code_Base.SystemLog("Loading directory list...", False)

        Try
            ' Check for existence of directory is not necessary.
            Dim remoteDirectory As String
            Dim dirnameSFTP As String

            remoteDirectory = _sftpCaltaTor(DriveNumber).CurrentDirectory
            dirnameSFTP = System.IO.Path.Combine(GlobalVariables.SFTP_Root, dirname)

            ' The directory is changed only when it differs, compared case-insensitively with
            ' forward slashes and a trailing "/". Example: SFTP_Root "r" and dirname "dom\proj"
            ' give "r\dom\proj", compared as "r/dom/proj/".
            If Replace(dirnameSFTP, "\", "/").ToLower() + "/" <> _sftpCaltaTor(DriveNumber).CurrentDirectory.ToLower() Then
                _sftpCaltaTor(DriveNumber).CurrentDirectory = dirnameSFTP
            End If
            _files = _sftpCaltaTor(DriveNumber).GetDirectoryListing(SearchPattern, True)

            ' Backslashes are removed rather than replaced, so "r\dom" becomes "rdom". The filter
            ' below compares entry names against this joined form.
            dirnameSFTP = Replace(dirnameSFTP, "\", String.Empty)
            For Each item As FTPFileInfo In _files
                If item.IsDirectory Then

                    ' check if it's a directory. If yes, check if it's .. or the root directory itself
                    If item.FileName <> "." And item.FileName <> ".." And item.FileName.ToLower() <> dirnameSFTP.ToLower() Then
                        ' Returned entries are relative to SFTP_Root, for example "dom\proj\sub",
                        ' so they can be passed back in as dirname.
                        Dim allInfo As String = System.IO.Path.Combine(dirname, item.FileName)

                        DirectoryList.Add(allInfo)
                    End If

                End If
            Next

        Catch ex As Exception
        End Try

        ' The flag is cleared after the Try, so an exception never leaves the listing methods
        ' locked.
        _IamBusy = False
        TryAgainIamBusy = False
        Return DirectoryList.ToArray()

    End Function

    ''' <summary>
    ''' Load directory list (SFTP)
    ''' Just directories. If that's a root directory filter the root directory.
    ''' 
    ''' I know... their are 2 similar code in this file:
    ''' I rewrote this funtion to get the needed speed.
    ''' It shouldn't need more than 3-5 seconds for retrieving files in 3 servers at once.
    ''' </summary>
    ''' <param name="DriveNumber"></param>
    ''' <returns></returns>
    Public Function CaltaTor_SFTP_LoadFileList(ByVal DriveNumber As Integer, ByVal dirname As String, ByVal SearchPattern As String, ByVal SearchOption As System.IO.SearchOption, ByRef TryAgainIamBusy As Boolean) As String()
        Dim path As String
        Dim FileList As New List(Of String)

        FileList.Clear()

        If _IamBusy Then
            TryAgainIamBusy = True
            Return FileList.ToArray()
        End If
        _IamBusy = True

        path = System.IO.Path.Combine(GlobalVariables.SFTP_Root, dirname)

        Try
            ' Check for existence of directory is not necessary.
            If Replace(path, "\", "/").ToLower() + "/" <> _sftpCaltaTor(DriveNumber).CurrentDirectory.ToLower() Then

                _sftpCaltaTor(DriveNumber).CurrentDirectory = path
            End If

            _files = _sftpCaltaTor(DriveNumber).GetDirectoryListing(SearchPattern, False)

            For Each item As FTPFileInfo In _files
                Dim allInfo As String

                If Not item.IsDirectory Then
                    ' File entries include the SFTP_Root prefix. Directory entries from
                    ' CaltaTor_SFTP_LoadDirectoryList do not.
                    allInfo = System.IO.Path.Combine(path, item.FileName.ToString())
                    FileList.Add(allInfo)
                End If
            Next
        Catch ex As Exception
            ' Nothing marks a failed listing, which keeps it apart from an empty directory or the
            ' busy case, both of which return an empty array.
            FileList = Nothing
        End Try

        _IamBusy = False
        TryAgainIamBusy = False

        If Not IsNothing(FileList) Then
            Return FileList.ToArray()
        Else
            Return Nothing
        End If

    End Function

#End Region

#Region "Commands"

    'Connect or dispose the connection (SFTP)
    Private Sub btnConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConnect.Click
        ' The button is disabled while connecting to block repeated clicks. Integer.Parse throws
        ' FormatException for a non-numeric port.
        btnConnect.Enabled = False

        If btnConnect.Text = "Go" Then
            Try
                SetStatus("Logging in...")
                SetConnectGui(False)


                _sftp.HostAddress = txtHost.Text
                _sftp.UserName = txtLogin.Text
                _sftp.Password = txtPass.Text
                _sftp.Port = Integer.Parse(txtPort.Text)
                _sftp.OverwriteFiles = chkOverWrite.Checked
                _sftp.OverwriteReadOnlyFiles = chkReadOnly.Checked
                _sftp.SshKeyFile = txtPrivateKeyFile.Text
                _sftp.SshPassphrase = txtPassphrase.Text

                _sftp.Connect()
                LoadDirectory(String.Empty)
                btnConnect.Text = "Dispose"

                SetCommandGui(True)
            Catch ex As Exception
                SetStatus(ex.Message)
                SetConnectGui(True)
            End Try
        Else
            _sftp.Disconnect()
            _sftp.Dispose()
            _sftp = New SFTP
            _sftp.EnableLogging()

            treeDir.Nodes.Clear()
            treeFiles.Nodes.Clear()
            btnConnect.Text = "Go"

            SetConnectGui(True)
            SetCommandGui(False)
        End If

        btnConnect.Enabled = True
    End Sub
    ''' <summary>
    ''' Login test to the SFTP server
    ''' This function also creates the domain directory and the ProjectName directory
    ''' if it's not existing on the SFTP server.
    ''' </summary>
    ''' <param name="IP"></param>
    ''' <param name="UserName"></param>
    ''' <param name="Password"></param>
    ''' <param name="Port"></param>
    ''' <param name="Root_Dir">Domain\ProjectName</param>
    ''' <param name="Root_Dir_exists"></param>
    ''' <returns></returns>
    Public Function CaltaTor_SFTP_LoginTest(ByVal IP As String, ByVal UserName As String, ByVal Password As String, ByVal Port As String, ByVal Root_Dir As String, ByRef Root_Dir_exists As Boolean) As Boolean
        Dim Root_Dir_exists_withSlash As Boolean

        Root_Dir_exists = False

        Try
            _sftpCaltaTor_tmp.HostAddress = IP
            _sftpCaltaTor_tmp.UserName = UserName
            _sftpCaltaTor_tmp.Password = Password
            _sftpCaltaTor_tmp.Port = Integer.Parse(Port)
            _sftpCaltaTor_tmp.OverwriteFiles = False
            _sftpCaltaTor_tmp.OverwriteReadOnlyFiles = False
            _sftpCaltaTor_tmp.SshKeyFile = ""
            _sftpCaltaTor_tmp.SshPassphrase = ""

            _sftpCaltaTor_tmp.Connect()


            ' Root_Dir_exists reports the state before any creation. When it comes back False
            ' together with a True result, the directory was created here.
            Root_Dir_exists = _sftpCaltaTor_tmp.DirectoryExists(Root_Dir)
            If Root_Dir_exists = False Then
                CaltaTor_SFTP_DirectoryCreateMono(_sftpCaltaTor_tmp, Root_Dir)
                ' CaltaTor_SFTP_DirectoryCreateMono leaves CurrentDirectory inside the new tree, so
                ' it is reset to "/" before the second check, which uses forward slashes.
                _sftpCaltaTor_tmp.CurrentDirectory = "/"
                Root_Dir = Replace(Root_Dir, "\", "/")

                Root_Dir_exists_withSlash = _sftpCaltaTor_tmp.DirectoryExists(Root_Dir)
                If (Root_Dir_exists_withSlash) = False Then
                    _sftpCaltaTor_tmp.Disconnect()
                    Return False
                End If
            End If

            _sftpCaltaTor_tmp.Disconnect()
            Return True

        Catch ex As Exception
            ' Any exception, including Integer.Parse failing on Port or a failed Connect, ends up
            ' here and returns False.
            Code_Base.SystemLog("SFTP Login Test failed:" & UserName & "@" & IP, True)
            Try
                _sftpCaltaTor_tmp.Disconnect()
            Catch exDisconnect As Exception
            End Try
            Return False
        End Try

    End Function

    ''' <summary>
    ''' SFTP Web login or logout of a SFTP server
    ''' </summary>
    ''' <param name="DriveNumber">1,2, or 3</param>
    ''' <param name="login"></param>
    ''' <param name="Workspace_index">Workspace number</param>
    ''' <returns></returns>
    Public Function CaltaTor_SFTP_LoginLogoutSingleServer(ByVal login As Boolean, ByVal DriveNumber As Integer, ByVal Workspace_index As Integer) As Integer


        If login Then


            _sftpCaltaTor(DriveNumber).HostAddress = {"", Workspace.WS_sftp_Adress1(Workspace_index), Workspace.WS_sftp_Adress2(Workspace_index), Workspace.WS_sftp_Adress3(Workspace_index)}(DriveNumber)
            _sftpCaltaTor(DriveNumber).UserName = {"", Workspace.WS_sftp_UserName1(Workspace_index), Workspace.WS_sftp_UserName2(Workspace_index), Workspace.WS_sftp_UserName3(Workspace_index)}(DriveNumber)
            _sftpCaltaTor(DriveNumber).Password = {"", Workspace.WS_sftp_Password1(Workspace_index), Workspace.WS_sftp_Password2(Workspace_index), Workspace.WS_sftp_Password3(Workspace_index)}(DriveNumber)
            _sftpCaltaTor(DriveNumber).Port = Integer.Parse({"", Workspace.WS_sftp_Port1(Workspace_index), Workspace.WS_sftp_Port2(Workspace_index), Workspace.WS_sftp_Port3(Workspace_index)}(DriveNumber))

            _sftpCaltaTor(DriveNumber).OverwriteFiles = False
            _sftpCaltaTor(DriveNumber).OverwriteReadOnlyFiles = False
            _sftpCaltaTor(DriveNumber).SshKeyFile = ""
            _sftpCaltaTor(DriveNumber).SshPassphrase = ""

            Try
                _sftpCaltaTor(DriveNumber).Connect()
            Catch ex As Exception
                Return 0  ' <- well done. Nothing can be done here.
            End Try

        Else
            Try
                _sftpCaltaTor(DriveNumber).Disconnect()
                _sftpCaltaTor(DriveNumber).Dispose()
            Catch ex As Exception
                Return 0  ' <- well done. Nothing can be done here.
            End Try

        End If
        ' -1 means success to callers such as CaltaTor_SFTP_AreWeOnline. A failed Connect returns 0
        ' above.
        Return -1
    End Function

    ''' <summary>
    ''' Login or logout of 3 servers
    ''' </summary>
    ''' <param name="login"></param>
    ''' <returns></returns>
    Public Function CaltaTor_SFTP_LoginLogout(ByVal login As Boolean, ByVal Workspace_index As Integer) As Integer

        Dim determinateDriveNumber As Integer
        Dim verifieddocumentdataGrid As Boolean = True
        ' failureCounter counts the servers that connected, from 0 to 3. It goes up only when
        ' Connect did not throw, and it is the value returned for both login and logout.
        Dim failureCounter As Integer = 0

        Try
            ' Index 0 means no workspace. Or evaluates both sides, so WS_sftp_Adress1(0) is read
            ' as well. Any exception from that lookup returns 0, which is the same result as no
            ' server connected.
            If Workspace_index = 0 Or IsNothing(Workspace.WS_sftp_Adress1(Workspace_index)) Then
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try

        If login Then       ' <- LOGIN
            Form_InformationPanelSmall.InfoMiniPanel("Storage 1", "", True, False, False, True, True)

            determinateDriveNumber = 1

            _sftpCaltaTor(determinateDriveNumber).HostAddress = Workspace.WS_sftp_Adress1(Workspace_index)
            _sftpCaltaTor(determinateDriveNumber).UserName = Workspace.WS_sftp_UserName1(Workspace_index)
            _sftpCaltaTor(determinateDriveNumber).Password = Workspace.WS_sftp_Password1(Workspace_index)
            _sftpCaltaTor(determinateDriveNumber).Port = Integer.Parse(Workspace.WS_sftp_Port1(Workspace_index))

            _sftpCaltaTor(determinateDriveNumber).OverwriteFiles = False
            _sftpCaltaTor(determinateDriveNumber).OverwriteReadOnlyFiles = False
            _sftpCaltaTor(determinateDriveNumber).SshKeyFile = ""
            _sftpCaltaTor(determinateDriveNumber).SshPassphrase = ""

            Try
                ' Any earlier session on this object is closed before connecting. Errors from
                ' disconnecting an object that is not connected are discarded.
                _sftpCaltaTor(determinateDriveNumber).Disconnect()
            Catch ex As Exception
                Dim here As Integer = 1
            End Try
            Try
                _sftpCaltaTor(determinateDriveNumber).Connect()
            Catch ex As Exception
                Form_InformationPanelSmall.InfoMiniPanel("Storage " & determinateDriveNumber, "failed", False, False, True, True, True)
                Code_Base.SystemLog("Login failed at SFTP Server " & determinateDriveNumber, True)
                Code_Base.AuditTrailAddEvent("Login failed at SFTP Server " & determinateDriveNumber, "failed", "SFTP Server " & determinateDriveNumber)

                ' Cancel is the default button. It stops the remaining logins and returns the
                ' count of servers connected so far. OK moves on to the next server without
                ' counting this one.
                If MessageBox.Show("Login failed at SFTP Server " & determinateDriveNumber & vbNewLine _
                     & vbNewLine & "Would you like to continue anyway?", "CaltaTor - SFTP Login", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                    Form_InformationPanelSmall.InfoMiniPanel("", "OK", False, True, True, True, True)
                    Return failureCounter
                End If

                verifieddocumentdataGrid = False

            End Try
            If (verifieddocumentdataGrid) Then
                failureCounter = 1
            End If

            If (verifieddocumentdataGrid) Then
                Form_InformationPanelSmall.InfoMiniPanel("Storage 1", "good", False, False, True, True, True)
            End If

            ' The flag is reset before each server, so the outcome for one server does not affect
            ' the count for the next.
            verifieddocumentdataGrid = True
            determinateDriveNumber = 2
            Form_InformationPanelSmall.InfoMiniPanel("Storage 2", "", False, False, True, True, True)

            _sftpCaltaTor(determinateDriveNumber).HostAddress = Workspace.WS_sftp_Adress2(Workspace_index)
            _sftpCaltaTor(determinateDriveNumber).UserName = Workspace.WS_sftp_UserName2(Workspace_index)
            _sftpCaltaTor(determinateDriveNumber).Password = Workspace.WS_sftp_Password2(Workspace_index)
            _sftpCaltaTor(determinateDriveNumber).Port = Integer.Parse(Workspace.WS_sftp_Port2(Workspace_index))

            _sftpCaltaTor(determinateDriveNumber).OverwriteFiles = False
            _sftpCaltaTor(determinateDriveNumber).OverwriteReadOnlyFiles = False
            _sftpCaltaTor(determinateDriveNumber).SshKeyFile = ""
            _sftpCaltaTor(determinateDriveNumber).SshPassphrase = ""

            Try
                _sftpCaltaTor(determinateDriveNumber).Disconnect()
            Catch ex As Exception
                Dim here As Integer = 1
            End Try
            Try
                _sftpCaltaTor(determinateDriveNumber).Connect()

            Catch ex As Exception
                Form_InformationPanelSmall.InfoMiniPanel("Storage 2", "failed", False, False, True, True, True)
                Code_Base.SystemLog("Login failed at SFTP Server 2", True)
                Code_Base.AuditTrailAddEvent("Login failed at SFTP Server 2", "failed", "SFTP Server2")

                If MessageBox.Show("Login failed at SFTP Server 2" & vbNewLine _
                     & vbNewLine & "Would you like to continue anyway?", "CaltaTor - SFTP Login", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                    Form_InformationPanelSmall.InfoMiniPanel("", "OK", False, True, True, True, True)
                    Return failureCounter
                End If

                verifieddocumentdataGrid = False

            End Try
            If (verifieddocumentdataGrid) Then
                failureCounter = failureCounter + 1
            End If

            If (verifieddocumentdataGrid) Then
                Form_InformationPanelSmall.InfoMiniPanel("Storage 2", "good", False, False, True, True, True)
            End If



            verifieddocumentdataGrid = True
            determinateDriveNumber = 3
            Form_InformationPanelSmall.InfoMiniPanel("Storage 3", "", False, False, True, True, True)
            _sftpCaltaTor(determinateDriveNumber).HostAddress = Workspace.WS_sftp_Adress3(Workspace_index)
            _sftpCaltaTor(determinateDriveNumber).UserName = Workspace.WS_sftp_UserName3(Workspace_index)
            _sftpCaltaTor(determinateDriveNumber).Password = Workspace.WS_sftp_Password3(Workspace_index)
            _sftpCaltaTor(determinateDriveNumber).Port = Integer.Parse(Workspace.WS_sftp_Port3(Workspace_index))

            _sftpCaltaTor(determinateDriveNumber).OverwriteFiles = False
            _sftpCaltaTor(determinateDriveNumber).OverwriteReadOnlyFiles = False
            _sftpCaltaTor(determinateDriveNumber).SshKeyFile = ""
            _sftpCaltaTor(determinateDriveNumber).SshPassphrase = ""

            Try
                _sftpCaltaTor(determinateDriveNumber).Disconnect()
            Catch ex As Exception
                Dim here As Integer = 1
            End Try
            Try
                _sftpCaltaTor(determinateDriveNumber).Connect()
            Catch ex As Exception
                Form_InformationPanelSmall.InfoMiniPanel("Storage 3", "failed", False, False, True, True, True)
                Code_Base.SystemLog("Login failed at SFTP Server 3", True)
                Code_Base.AuditTrailAddEvent("Login failed at SFTP Server 3", "failed", "SFTP Server3")

                If MessageBox.Show("Login failed at SFTP Server 3" & vbNewLine _
                     & vbNewLine & "Would you like to continue anyway?", "CaltaTor - SFTP Login", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                    Form_InformationPanelSmall.InfoMiniPanel("", "OK", False, True, True, True, True)
                    Return failureCounter
                End If

                verifieddocumentdataGrid = False

            End Try
            If (verifieddocumentdataGrid) Then
                failureCounter = failureCounter + 1
            End If

            If (verifieddocumentdataGrid) Then
                Form_InformationPanelSmall.InfoMiniPanel("Storage 3", "good", False, False, True, True, True)
            End If

            Form_InformationPanelSmall.InfoMiniPanel("", "", False, True, True, True, True)
        Else                ' <- LOGOUT



            ' Each server is closed in its own Try, so a failure on one still lets the others
            ' disconnect. Logout returns 0.
            Try
                _sftpCaltaTor(1).Disconnect()
                _sftpCaltaTor(1).Dispose()
            Catch ex As Exception
                Code_Base.SystemLog(ex.Message & " 121", True)
            End Try
            Try
                _sftpCaltaTor(2).Disconnect()
                _sftpCaltaTor(2).Dispose()
            Catch ex As Exception
                Code_Base.SystemLog(ex.Message & " 122", True)
            End Try
            Try
                _sftpCaltaTor(3).Disconnect()
                _sftpCaltaTor(3).Dispose()
            Catch ex As Exception
                Code_Base.SystemLog(ex.Message & " 123", True)
            End Try



        End If

        Return failureCounter

    End Function

    ''' <summary>
    ''' GUI: Delete Directory (SFTP)
    ''' </summary>
    Private Sub btnDeleteDirectory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteDirectory.Click
        If treeDir.SelectedNode Is Nothing Then
            Dim dlrslt As DialogResult = MessageBox.Show("Please select a directory to delete!")
            Return
        End If
        ' "." and ".." are navigation entries and are never sent to DeleteDirectory.
        If treeDir.SelectedNode.Text = "." OrElse treeDir.SelectedNode.Text = ".." Then Return
        SetStatus("Deleting directory...")

        ' On failure the status keeps the error text and the listing is not refreshed.
        If Not _sftp.DeleteDirectory(treeDir.SelectedNode.Text) Then
            SetStatus("Directory deletion failed...")
            Return
        End If

        SetStatus("")

        LoadDirectory(String.Empty)
        SetCode(_sftp.LastFtpResponse)


    End Sub

    ''' <summary>
    ''' Functional: Delete directory (SFTP)
    ''' </summary>
    ''' <param name="path">Specifies the entire path and file name on the server</param>
    ''' <remarks></remarks>
    Public Sub CaltaTor_SFTP_DeleteDirectory(ByVal DriveNumber As Integer, ByVal path As String, ByRef ErrorSet As Boolean)
        ' ErrorSet stays True unless DeleteDirectory returns True. Exceptions are not caught here
        ' and reach the caller.
        ErrorSet = True
        Dim filename As String
        Dim remoteDirectory As String
        Code_Base.SystemLog("Deleting directory...", False)
        ' The last path segment is the directory to delete, and its parent is resolved under
        ' SFTP_Root. Example: "dom\proj\old" sets the current directory to SFTP_Root\dom\proj and
        ' deletes "old".
        remoteDirectory = System.IO.Path.GetDirectoryName(path)
        remoteDirectory = System.IO.Path.Combine(GlobalVariables.SFTP_Root, remoteDirectory)
        filename = System.IO.Path.GetFileName(path)
        _sftpCaltaTor(DriveNumber).CurrentDirectory = remoteDirectory

        If _sftpCaltaTor(DriveNumber).DeleteDirectory(filename) Then
            ErrorSet = False
            Code_Base.SystemLog(_sftpCaltaTor(DriveNumber).LastFtpResponse.ToString(), False)
        Else
            Code_Base.SystemLog("Directory deletion failed...", True)
        End If

    End Sub

    ''' <summary>
    ''' GUI: Delete File (SFTP)
    ''' </summary>
    Private Sub btnDeleteFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteFile.Click
        If treeFiles.SelectedNode Is Nothing Then
            Dim dlrslt As DialogResult = MessageBox.Show("Please select a file to delete!")
            Return
        End If
        SetStatus("Deleting file...")

        _sftp.DeleteFile(treeFiles.SelectedNode.Text)

        LoadDirectory(String.Empty)
        SetCode(_sftp.LastFtpResponse)
    End Sub

    ''' <summary>
    ''' Functional: Delete File (SFTP)
    ''' </summary>
    ''' <param name="DriveNumber"></param>
    ''' <param name="PathFile">Specifies the entire path and file name on the server.</param>
    ''' <remarks></remarks>
    Public Sub CaltaTor_SFTP_DeleteFile(ByVal DriveNumber As Integer, ByVal PathFile As String, ByRef successflag As Boolean)
        Dim filename As String
        Dim remoteDirectory As String
        remoteDirectory = System.IO.Path.GetDirectoryName(PathFile)
        filename = System.IO.Path.GetFileName(PathFile)
        remoteDirectory = System.IO.Path.Combine(GlobalVariables.SFTP_Root, remoteDirectory)

        Code_Base.SystemLog("Deleting file...", False)
        Try
            _sftpCaltaTor(DriveNumber).CurrentDirectory = remoteDirectory
            _sftpCaltaTor(DriveNumber).DeleteFile(filename)
            successflag = True
        Catch ex As Exception
            successflag = False
        End Try

        ' The last response is logged whether the delete succeeded or threw.
        Code_Base.SystemLog(_sftpCaltaTor(DriveNumber).LastFtpResponse.ToString(), False)

    End Sub

    'Change to the directory that was double clicked
    Private Sub treeDir_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles treeDir.DoubleClick
        If treeDir.SelectedNode Is Nothing Then
            Return
        End If
        LoadDirectory(treeDir.SelectedNode.Text)
    End Sub

    'Rename a file
    Private Sub btnRenameFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRenameFile.Click
        If treeFiles.SelectedNode Is Nothing Then
            Dim dlrslt As DialogResult = MessageBox.Show("Please select a file to rename!")
            Return
        End If

        treeFiles.LabelEdit = True
        If Not treeFiles.SelectedNode.IsEditing Then
            treeFiles.SelectedNode.BeginEdit()
        End If

    End Sub

    Private Sub treeFiles_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles treeFiles.AfterLabelEdit
        ' WinForms passes Nothing when the edit was cancelled or the text was left unchanged, so
        ' nothing is renamed.
        If e.Label Is Nothing Then

        ElseIf e.Label.Length > 0 Then
            SetStatus("Checking for file existence...")

            ' The new name is checked in the current remote directory before RenameFile is called.
            If _sftp.FileExists(e.Label) Then
                Dim dlrslt As DialogResult = MessageBox.Show("File already exists!")
                e.CancelEdit = True
            Else
                SetStatus("Renaming file...")
                _sftp.RenameFile(e.Node.Text, e.Label)
                SetCode(_sftp.LastFtpResponse)
            End If

            SetStatus("")
        Else
            Dim dlrslt As DialogResult = MessageBox.Show("File name's cannot be blank!")
            e.CancelEdit = True
        End If

        treeFiles.LabelEdit = False
    End Sub

    ''' <summary>
    ''' Rename a file  (SFTP)
    ''' and also Rename a directory (SFTP)
    ''' </summary>
    ''' <param name="OldPathFile"></param>
    ''' <param name="NewPathFile"></param>
    Public Sub CaltaTor_SFTP_RenameFile(ByVal DriveNumber As Integer, ByVal OldPathFile As String, ByVal NewPathFile As String)
        Dim remoteDirectoryOld As String
        Dim remoteDirectoryNew As String
        Dim RemoteFileNameOld As String
        Dim RemoteFileNameNew As String

        remoteDirectoryOld = System.IO.Path.GetDirectoryName(OldPathFile)
        remoteDirectoryNew = System.IO.Path.GetDirectoryName(NewPathFile)
        RemoteFileNameOld = System.IO.Path.GetFileName(OldPathFile)
        RemoteFileNameNew = System.IO.Path.GetFileName(NewPathFile)

        ' Renames are only allowed within one directory, compared case-insensitively. Otherwise
        ' the call logs and returns without renaming. The summary says this also serves
        ' directories.
        If remoteDirectoryOld.ToLower() <> remoteDirectoryNew.ToLower() Then
            Code_Base.SystemLog("File Rename OldPath <> NewPath", False)
            Return
        End If

        Code_Base.SystemLog("Checking for file existence...", False)

        remoteDirectoryNew = System.IO.Path.Combine(GlobalVariables.SFTP_Root, remoteDirectoryNew)
        _sftpCaltaTor(DriveNumber).CurrentDirectory = remoteDirectoryNew
        If _sftpCaltaTor(DriveNumber).FileExists(RemoteFileNameNew) Then
            Code_Base.SystemLog("File already exists!", True)
        Else
            Code_Base.SystemLog("Renaming file...", False)
            _sftpCaltaTor(DriveNumber).RenameFile(RemoteFileNameOld, RemoteFileNameNew)
            Code_Base.SystemLog(_sftpCaltaTor(DriveNumber).LastFtpResponse.ToString(), False)
        End If

    End Sub

    'Create a directory
    Private Sub treeDir_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles treeDir.AfterLabelEdit
        ' Nothing means the edit was cancelled or left unchanged. The placeholder node stays in
        ' the tree.
        If e.Label Is Nothing Then

        ElseIf e.Label.Length > 0 Then
            Dim b As Boolean = False
            For Each node As TreeNode In treeDir.Nodes
                ' The node being edited is skipped so that the new name is not counted as a
                ' duplicate of itself.
                If node.Text = e.Label AndAlso Not node.IsEditing Then
                    b = True
                    Exit For
                End If
            Next

            If b Then
                e.CancelEdit = True
                ' The placeholder node added by btnCreateDirectory_Click is removed, so no
                ' directory that does not exist on the server is shown.
                e.Node.Remove()
                Dim dlrslt As DialogResult = MessageBox.Show("Directory already exists!")
            Else
                SetStatus("Creating directory...")

                _sftp.CreateDirectory(e.Label)

                SetCode(_sftp.LastFtpResponse)
            End If
            SetStatus("")
        Else
            Dim dlrslt As DialogResult = MessageBox.Show("Directory name cannot be blank!")
            e.CancelEdit = True
        End If

        treeDir.LabelEdit = False
    End Sub

    'Upload a file
    Private Sub btnUploadFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUploadFile.Click
        If openFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
        Dim fn As String = Path.GetFileName(openFileDialog.FileName)

        ' The existence check and the upload both use the bare file name, relative to the current
        ' remote directory.
        If Not _sftp.FileExists(fn) Then
            SetCommandGui(False)
            _sftp.UploadFileAsync(openFileDialog.FileName, fn)
        Else
            Dim dlrslt As DialogResult = MessageBox.Show("File already exists!")
        End If
    End Sub

    ''' <summary>
    ''' Upload a file (SFTP)
    ''' This functions mailformed. Not finished...
    ''' </summary>
    ''' <param name="DriveNumber"></param>
    ''' <param name="LocalPathFile"></param>
    ''' <param name="RemoteSFTPPathFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CaltaTor_SFTP_UploadFile_(ByVal DriveNumber As Integer, ByVal LocalPathFile As String, ByVal RemoteSFTPPathFile As String) As Boolean
        Dim remoteDirectory As String
        Dim RemoteFileName As String
        remoteDirectory = System.IO.Path.GetDirectoryName(RemoteSFTPPathFile)
        RemoteFileName = System.IO.Path.GetFileName(RemoteSFTPPathFile)

        remoteDirectory = System.IO.Path.Combine(GlobalVariables.SFTP_Root, remoteDirectory)
        Try

            _sftpCaltaTor(DriveNumber).CurrentDirectory = remoteDirectory

            If Not _sftpCaltaTor(DriveNumber).FileExists(RemoteFileName) Then
                RemoteFileName = System.IO.Path.Combine(GlobalVariables.SFTP_Root, RemoteSFTPPathFile)
                ' UploadFileUnique runs synchronously and is not guarded by _uploadInAction,
                ' unlike CaltaTor_SFTP_UploadFile.
                _sftpCaltaTor(DriveNumber).UploadFileUnique(LocalPathFile, RemoteFileName)
                Return True
            Else
                Code_Base.SystemLog("File already exists!", False)
                Return False
            End If


        Catch ex As Exception
            Code_Base.SystemLog(ex.Message & " 117", True)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Event number 1 for transfers
    ''' </summary>
    ''' <param name="DriveNumber">Storage number (1,2,3)</param>
    ''' <param name="LocalPathFile">           Local file (path\File)  may not exists</param>
    ''' <param name="RemoteSFTPPathFile">dummy file (SFTP) Example: mydomain\appname\sXXXXXX\xXXXX.yyy  ignored directory but remember the separator!</param>
    ''' <returns>A dummy file is created by this command. A SemaphoreEvent example:  mydomain\appname\s10000\sXXXXX_2014_08_02_17_22_01.flag</returns>
    ''' <remarks></remarks>
    Public Function CaltaTor_SFTP_UploadFile(ByVal DriveNumber As Integer, ByVal LocalPathFile As String, ByVal RemoteSFTPPathFile As String) As Boolean

        ' _uploadInAction is one flag for all three servers and for downloads too, so only one
        ' transfer can run at a time across every drive. A second call returns False at once and
        ' nothing is queued.
        If (_uploadInAction = True) Then
            Return False  ' <- happens when i a previous file is in upload. only one file per time is allowed. Create a buffer queue for more files
        End If

        _uploadInAction = True

        ' These shared transfer statistics are reset per transfer, so the rate shown by
        ' NiceTransferRateSFTP starts fresh.
        FileTransfer.kBperSec_avrg = 0
        FileTransfer.async_count = 0
        Dim remoteDirectory As String
        Dim RemoteFileName As String
        Dim uploadStarted As Boolean
        remoteDirectory = System.IO.Path.GetDirectoryName(RemoteSFTPPathFile)
        RemoteFileName = System.IO.Path.GetFileName(RemoteSFTPPathFile)

        remoteDirectory = System.IO.Path.Combine(GlobalVariables.SFTP_Root, remoteDirectory)
        Try

            _sftpCaltaTor(DriveNumber).CurrentDirectory = remoteDirectory

            ' The existence check uses the file name relative to the directory just set. The
            ' upload then passes the full path prefixed with SFTP_Root. Example: SFTP_Root "r" and
            ' "dom\s1\x.pdf" give directory "r\dom\s1", name "x.pdf" and upload target
            ' "r\dom\s1\x.pdf".
            If Not _sftpCaltaTor(DriveNumber).FileExists(RemoteFileName) Then
                RemoteFileName = System.IO.Path.Combine(GlobalVariables.SFTP_Root, RemoteSFTPPathFile)
                _sftpCaltaTor(DriveNumber).UploadFileAsync(LocalPathFile, RemoteFileName)

                uploadStarted = True
            Else
                Code_Base.SystemLog("File exists already: " & RemoteFileName, False)
                uploadStarted = False
                _uploadInAction = False
            End If


        Catch ex As Exception
            Code_Base.SystemLog(ex.Message & " 118", True)
            uploadStarted = False
            _uploadInAction = False
        End Try

        ' CaltaTor File Operation
        Do While (_sftpCaltaTor(DriveNumber).IsBusy)

            Thread.Sleep(100)

            If (FileTransfer.UploadPercentage <> FileTransfer.UploadPercentage_previous) Then  ' <- only show progress bar update if it's new

                Form_InformationPanelSmall.InfoMiniPanel("Server " & DriveNumber, FileTransfer.UploadPercentage & "%", False, False, True, False, False)
                Dim kbsec1Str As String = Code_FileOperations.NiceTransferRateSFTP()

                Select Case DriveNumber
                    Case 1
                        ' ProgressBar.Value throws ArgumentOutOfRangeException for values outside
                        ' the bar's Minimum..Maximum.
                        Form_InformationPanel.ProgressBar_Server1.Value = CInt(FileTransfer.UploadPercentage)
                        Form_InformationPanel.kbsec1.Text = kbsec1Str
                    Case 2
                        Form_InformationPanel.ProgressBar_Server2.Value = CInt(FileTransfer.UploadPercentage)
                        Form_InformationPanel.kbsec2.Text = kbsec1Str
                    Case 3
                        Form_InformationPanel.ProgressBar_Server3.Value = CInt(FileTransfer.UploadPercentage)
                        Form_InformationPanel.kbsec3.Text = kbsec1Str
                End Select

                ' The loop does not pump messages, so Update forces a repaint of the panel on each
                ' change.
                Form_InformationPanel.Update()      ' <- necessary for updating the GUI during FTP File udates
                FileTransfer.UploadPercentage_previous = FileTransfer.UploadPercentage

            End If

        Loop

        ' This runs after the loop even when no upload was started, so the stored percentage does
        ' not show whether the transfer happened.
        FileTransfer.UploadPercentage = 100
        _uploadInAction = False
        ' The return value reports whether the upload was started. It does not report whether it
        ' completed.
        Return uploadStarted
    End Function

    'Download a file
    Private Sub btnDownloadFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDownloadFile.Click
        If treeFiles.SelectedNode Is Nothing Then
            SetCommandGui(True)
            Dim dlrslt As DialogResult = MessageBox.Show("Please select a file to download!")
            Return
        End If

        saveFileDialog.FileName = treeFiles.SelectedNode.Text
        If saveFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
        _sftp.DownloadFileAsync(saveFileDialog.FileName, treeFiles.SelectedNode.Text)
    End Sub
    ''' <summary>
    ''' Faster download (bigger chunk) (SFTP)
    ''' </summary>
    ''' <param name="DriveNumber">Storage number (1,2,3)</param>
    ''' <param name="LocalPathFile">Local file (domain\fcm for ex.) (path\File)</param>
    ''' <param name="RemotePathFile">RemotePathFile (SFTP) example: mydomain\appname\sXXXXXX\xXXXX.yyy  ignored directory please</param>
    ''' <remarks></remarks>
    Public Sub CaltaTor_SFTP_DownloadFile_(ByVal DriveNumber As Integer, ByVal LocalPathFile As String, ByVal RemotePathFile As String)
        RemotePathFile = System.IO.Path.Combine(GlobalVariables.SFTP_Root, RemotePathFile)

        ' This download is synchronous and bypasses the _uploadInAction gate used by
        ' CaltaTor_SFTP_DownloadFile.
        _sftpCaltaTor(DriveNumber).DownloadFile(LocalPathFile, RemotePathFile)
    End Sub

    ''' <summary>
    ''' Download file
    ''' </summary>
    ''' <param name="DriveNumber"></param>
    ''' <param name="LocalPathFile"></param>
    ''' <param name="RemotePathFile"></param>
    ''' <remarks></remarks>
    Public Sub CaltaTor_SFTP_DownloadFile(ByVal DriveNumber As Integer, ByVal LocalPathFile As String, ByVal RemotePathFile As String)
        ' its thinkable that this fucntion collides with the upload... The rules are still very rigid for this version of CaltaTor
        If (_uploadInAction = True) Then
            Return
        End If


        _uploadInAction = True

        FileTransfer.kBperSec_avrg = 0
        FileTransfer.async_count = 0

        Dim Path As String
        Try
            RemotePathFile = System.IO.Path.Combine(GlobalVariables.SFTP_Root, RemotePathFile)
            Path = System.IO.Path.GetDirectoryName(LocalPathFile)

            ' The download starts only when the local target directory exists. Otherwise nothing
            ' is downloaded and nothing is logged.
            If System.IO.Directory.Exists(Path) Then
                _sftpCaltaTor(DriveNumber).DownloadFileAsync(LocalPathFile, RemotePathFile)
            Else
                Dim helper As Integer = 1
            End If

        Catch ex As Exception
            Code_Base.SystemLog(ex.Message & " 119", True)
            _uploadInAction = False
        End Try

        ' CaltaTor File Operation
        Do While (_sftpCaltaTor(DriveNumber).IsBusy)

            Thread.Sleep(100)

            If (FileTransfer.UploadPercentage <> FileTransfer.UploadPercentage_previous) Then  ' <- only show progress bar update if it's new

                Dim kbsec1Str As String = Code_FileOperations.NiceTransferRateSFTP()

                Select Case DriveNumber
                    Case 1
                        Form_InformationPanel.ProgressBar_Server1.Value = CInt(FileTransfer.UploadPercentage)
                        Form_InformationPanel.kbsec1.Text = kbsec1Str
                    Case 2
                        Form_InformationPanel.ProgressBar_Server2.Value = CInt(FileTransfer.UploadPercentage)
                        Form_InformationPanel.kbsec2.Text = kbsec1Str
                    Case 3
                        Form_InformationPanel.ProgressBar_Server3.Value = CInt(FileTransfer.UploadPercentage)
                        Form_InformationPanel.kbsec3.Text = kbsec1Str
                End Select

                Form_InformationPanel.Update()      ' <- necessary for updating the GUI during FTP File udates
                FileTransfer.UploadPercentage_previous = FileTransfer.UploadPercentage

            End If

        Loop

        FileTransfer.UploadPercentage = 100
        _uploadInAction = False
        FileTransfer.async_count = 0
    End Sub

    'Create a blank directory
    Private Sub btnCreateDirectory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreateDirectory.Click
        treeDir.LabelEdit = True
        ' Key and text are both "New Directory". The server directory is created in
        ' treeDir_AfterLabelEdit once the name is confirmed.
        Dim newNode As TreeNode = treeDir.Nodes.Add("New Directory", "New Directory")
        treeDir.SelectedNode = newNode
        newNode.BeginEdit()

    End Sub

    'Upload a directory including all files and sub-directories
    Private Sub btnUploadDir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUploadDir.Click

        If folderBrowser.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
        SetCommandGui(False)
        Dim di As New System.IO.DirectoryInfo(folderBrowser.SelectedPath)
        _sftp.UploadDirectoryAsync(folderBrowser.SelectedPath, di.Name)

    End Sub

    ''' <summary>
    ''' Functional: Create a blank directory(SFTP)
    ''' </summary>
    ''' <param name="PathV"></param>
    Public Sub CaltaTor_SFTP_DirectoryCreate(ByVal DriveNumber As Integer, ByVal PathV As String)
        Dim pathStr As String = PathV
        Dim singleDir As String
        Dim allDirs As New List(Of String)
        Dim BoolResult As Boolean

        If PathV = String.Empty Then Return

        allDirs.Clear()
        ' This splits the path into its segments from last to first. Example: "dom\proj\s1" gives
        ' "s1", "proj", "dom", and Reverse below yields dom, proj, s1. The loop ends when
        ' GetDirectoryName returns an empty string.
        Do
            singleDir = System.IO.Path.GetFileName(pathStr).ToString()
            allDirs.Add(singleDir)
            pathStr = System.IO.Path.GetDirectoryName(pathStr)

        Loop While pathStr <> String.Empty

        _sftpCaltaTor(DriveNumber).CurrentDirectory = GlobalVariables.SFTP_Root

        allDirs.Reverse()
        For Each singleDir In allDirs
            pathStr = singleDir.ToString()
            ' CurrentDirectory moves down when CreateDirectory returns True or the segment
            ' already exists.
            BoolResult = _sftpCaltaTor(DriveNumber).CreateDirectory(pathStr)
            If BoolResult OrElse _sftpCaltaTor(DriveNumber).DirectoryExists(pathStr) Then
                _sftpCaltaTor(DriveNumber).CurrentDirectory = _sftpCaltaTor(DriveNumber).CurrentDirectory + "/" + pathStr
            End If


        Next

    End Sub

    ''' <summary>
    ''' Functional: Create a blank directory(SFTP)
    ''' </summary>
    ''' <param name="PathV"></param>
    Public Sub CaltaTor_SFTP_DirectoryCreateMono(ByVal sftpCaltaTor_ctrl As SFTP, ByVal PathV As String)
        Dim pathStr As String = PathV
        Dim singleDir As String
        Dim allDirs As New List(Of String)
        Dim BoolResult As Boolean

        If PathV = String.Empty Then Return

        allDirs.Clear()
        Do
            singleDir = System.IO.Path.GetFileName(pathStr).ToString()
            allDirs.Add(singleDir)
            pathStr = System.IO.Path.GetDirectoryName(pathStr)

        Loop While pathStr <> String.Empty And pathStr <> "\"

        sftpCaltaTor_ctrl.CurrentDirectory = GlobalVariables.SFTP_Root

        allDirs.Reverse()
        For Each singleDir In allDirs
            pathStr = singleDir.ToString()

            ' The same rule as in CaltaTor_SFTP_DirectoryCreate applies: descend when
            ' CreateDirectory returns True or the segment already exists.
            BoolResult = sftpCaltaTor_ctrl.CreateDirectory(pathStr)
            If BoolResult OrElse sftpCaltaTor_ctrl.DirectoryExists(pathStr) Then
                sftpCaltaTor_ctrl.CurrentDirectory = sftpCaltaTor_ctrl.CurrentDirectory + "/" + pathStr
            End If


        Next

    End Sub

    'Download a directory including all files and sub-directories
    Private Sub btnDownloadDir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDownloadDir.Click
        If treeDir.SelectedNode Is Nothing Then
            SetCommandGui(True)
            Dim dlrslt As DialogResult = MessageBox.Show("Please select a directory to download!")
            Return
        End If

        If folderBrowser.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return

        SetCommandGui(False)
        _sftp.DownloadDirectoryAsync(folderBrowser.SelectedPath, treeDir.SelectedNode.Text)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        _sftp.Cancel()
    End Sub

    ''' <summary>
    ''' Cancel Event for CaltaTor SFTP transfers
    ''' (commercial term)
    ''' </summary>
    ''' <param name="DriveNumber">Storage Index</param>
    ''' <remarks></remarks>
    Public Sub CaltaTor_SFTP_CancelTransfer(ByVal DriveNumber As Integer)
        _sftpCaltaTor(DriveNumber).Cancel()
    End Sub

    Private Sub btnPrivateKeyFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrivateKeyFile.Click
        If openFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
        txtPrivateKeyFile.Text = openFileDialog.FileName
    End Sub

    ''' <summary>
    ''' File Exists (SFTP)
    ''' </summary>
    ''' <param name="DriveNumber"></param>
    ''' <param name="RemotePathFile">RemotePathFile (SFTP). Example if directories are ignored: mydomain\anyname\sXXXXXX\xxxx.yyy  or if the current directory is similar mydomain\anyname\ only sXXXXXX\xxxx.xyz</param>
    ''' <returns></returns>
    ''' <remarks>The Gui does not have such a function. It has to filter the directory. The function ignores the subdirectories</remarks>
    Public Function CaltaTor_SFTP_FileExists(ByVal DriveNumber As Integer, ByVal RemotePathFile As String) As Boolean
        Dim Remotepath As String
        Dim fn As String

        Remotepath = System.IO.Path.GetDirectoryName(RemotePathFile)
        fn = System.IO.Path.GetFileName(RemotePathFile)

        Remotepath = System.IO.Path.Combine(GlobalVariables.SFTP_Root, Remotepath)


        ' The directory change sits outside the Try, so errors there reach the caller. Errors from
        ' FileExists are logged and return False. Example: "dom\s1\x.pdf" checks "x.pdf" in
        ' SFTP_Root\dom\s1.
        If (Replace(Remotepath, "\", "/").ToLower() + "/") <> _sftpCaltaTor(DriveNumber).CurrentDirectory.ToLower() Then
            _sftpCaltaTor(DriveNumber).CurrentDirectory = Remotepath
        End If

        Try
            Return (_sftpCaltaTor(DriveNumber).FileExists(fn))
        Catch ex As Exception
            Code_Base.SystemLog(ex.Message & " 120 " + RemotePathFile, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Directory Exists (SFTP)
    ''' </summary>
    ''' <param name="RemotePath">RemoteDirectory  (ex. mydomain\anyname\sXXXXX\ --> Because it's ignoring SFTP's Default Directory)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CaltaTor_SFTP_DirectoryExists(ByVal DriveNumber As Integer, ByVal RemotePath As String) As Boolean

        Dim resultdata As Boolean
        ' The path keeps the backslashes produced by Path.Combine. Exceptions are not caught and
        ' reach the caller.
        RemotePath = System.IO.Path.Combine(GlobalVariables.SFTP_Root, RemotePath)
        resultdata = _sftpCaltaTor(DriveNumber).DirectoryExists(RemotePath)
        Return resultdata

    End Function

    ''' <summary>
    ''' Return the total number of files within a directory (SFTP)
    ''' </summary>
    ''' <param name="DriveNumber"></param>
    ''' <param name="RemotePath">RemoteDirectory  (ex. mydomain\anyname\sXXXXX\ --> Because it's ignoring SFTP's Default Directory)</param>
    ''' <param name="searchpattern">Search pattern ex. ".png"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CaltaTor_SFTP_DirectoryGetFiles_Count(ByVal DriveNumber As Integer, ByVal RemotePath As String, ByVal searchpattern As String) As Integer
        Dim Files() As String
        Dim TryAgainIamBusy As Boolean
        ' TryAgainIamBusy is not checked, so a busy listing, an empty directory and a failed
        ' listing all count as 0.
        Files = CaltaTor_SFTP_LoadFileList(DriveNumber, RemotePath, searchpattern, System.IO.SearchOption.AllDirectories, TryAgainIamBusy)


        If IsNothing(Files) Then
            Return 0
        Else
            Return Files.Length
        End If

    End Function

    ''' <summary>
    ''' File Copy (SFTP)
    ''' </summary>
    ''' <param name="DriveNumber"></param>
    ''' <param name="RemotePath"></param>
    ''' <remarks></remarks>
    Public Sub CaltaTor_SFTP_FileCopy(ByVal DriveNumber As Integer, ByVal RemotePath As String)
    End Sub

    ''' <summary>
    ''' File Move (SFTP)
    ''' </summary>
    ''' <param name="DriveNumber"></param>
    ''' <param name="OldRemotePath"></param>
    ''' <param name="NewRemotePath"></param>
    ''' <remarks></remarks>
    Public Sub CaltaTor_SFTP_FileMove(ByVal DriveNumber As Integer, ByVal OldRemotePath As String, ByVal NewRemotePath As String)
        ' The paths are passed on unchanged, without the SFTP_Root prefix that the other
        ' CaltaTor_SFTP_* methods add.
        _sftpCaltaTor(DriveNumber).MoveFile(OldRemotePath, NewRemotePath)
    End Sub

#End Region

End Class
End Namespace

' Stand-in for the NetSFtpLibrary (KellermanSoftware.NetSFtpLibrary): the work is handed to SSH.NET
' (Renci.SshNet.SftpClient). Only the members that CaltaTor calls are here.
'
' Paths (remote):
'   - "\" means "/"; a path is relative to CurrentDirectory unless it starts with "/" (or "\").
'   - "/" is the login home of the account (the directory the server puts the user in), as on a
'     chrooted account: "\CaltaTor_ROOT_x" is <home>/CaltaTor_ROOT_x. "" also means the login home.
'   - CurrentDirectory is kept on the client side. Its getter ends in "/" ("/", "/a/b/"); setting
'     it never fails and never touches the server, even for a directory that does not exist.
' Connection:
'   - Connect() throws on failure. Every remote operation connects on its own when the object is
'     not connected (some callers never call Connect). Dispose() drops the connection; the same
'     object can be configured and used again afterwards.
' Commands: CreateDirectory makes missing parents and is True when the directory exists afterwards;
'   DeleteDirectory removes the whole tree; uploads make missing parent directories; an upload
'   onto an existing file fails unless OverwriteFiles; MoveFile also accepts "/a/b" meant relative
'   to CurrentDirectory (see there).
' Local paths: on Unix a "\" in a local path is read as "/".

Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Renci.SshNet
Imports Renci.SshNet.Common

Namespace KellermanSoftware.NetSFtpLibrary

    ''' <summary>
    ''' SFTP client of the NetSFtpLibrary, carried out with SSH.NET.
    ''' </summary>
    Public Class SFTP
        Implements IDisposable

        Private ReadOnly _lock As New Object()
        Private _client As SftpClient
        Private _authMethods As New List(Of AuthenticationMethod)
        ' Real path of the login home on the server, without trailing "/" ("" when it is "/").
        Private _home As String = String.Empty
        ' Client-side working directory, relative to the login home: "/" or "/a/b" (no trailing "/").
        Private _cwd As String = "/"
        Private _busy As Integer
        Private _cancelRequested As Boolean
        Private _lastResponse As New FtpResponse()

#Region "Construction"

        Public Sub New()
        End Sub

        ''' <summary>The licence arguments are accepted and ignored.</summary>
        Public Sub New(ByVal licenseUser As String, ByVal licenseKey As String)
            Me.New()
        End Sub

#End Region

#Region "Settings"

        Public Property HostAddress As String = String.Empty
        Public Property UserName As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property Port As Integer = 22
        ''' <summary>Private key file for public key login ("" = password login only).</summary>
        Public Property SshKeyFile As String = String.Empty
        Public Property SshPassphrase As String = String.Empty
        ''' <summary>When False an upload to an existing remote file fails.</summary>
        Public Property OverwriteFiles As Boolean
        Public Property OverwriteReadOnlyFiles As Boolean

        ''' <summary>Accepted for compatibility; nothing is logged.</summary>
        Public Sub EnableLogging()
        End Sub

#End Region

#Region "State"

        Public ReadOnly Property IsConnected As Boolean
            Get
                Dim c As SftpClient = _client
                Return c IsNot Nothing AndAlso c.IsConnected
            End Get
        End Property

        ''' <summary>True while a transfer runs (set before an *Async method returns).</summary>
        Public ReadOnly Property IsBusy As Boolean
            Get
                Return Thread.VolatileRead(_busy) > 0
            End Get
        End Property

        Public Property CurrentFileBeingTransferred As String = String.Empty
        Public Property CurrentDirectoryBeingTransferred As String = String.Empty
        Public Property CurrentFileBeingTransferredDestination As String = String.Empty
        ''' <summary>Speed of the running (or last) transfer.</summary>
        Public Property KiloBytePerSecond As Double

        Public ReadOnly Property LastFtpResponse As FtpResponse
            Get
                Return _lastResponse
            End Get
        End Property

        ''' <summary>Per-file progress (sender is this SFTP object).</summary>
        Public Event FileProgressEvent As EventHandler(Of TransferProgressChangedEventArgs)
        ''' <summary>Progress of the whole operation (a single file or a directory tree).</summary>
        Public Event OverallProgressEvent As EventHandler(Of TransferProgressChangedEventArgs)

        Private Sub SetResponse(ByVal text As String)
            _lastResponse = New FtpResponse(text)
        End Sub

#End Region

#Region "Connection"

        ''' <summary>Opens the connection (a new session each time); throws when it fails.</summary>
        Public Sub Connect()
            SyncLock _lock
                OpenConnection()
                _cwd = "/"
            End SyncLock
        End Sub

        Public Sub Disconnect()
            SyncLock _lock
                Dim c As SftpClient = _client
                If c IsNot Nothing Then
                    Try
                        If c.IsConnected Then c.Disconnect()
                    Catch
                    End Try
                End If
                SetResponse("Disconnected")
            End SyncLock
        End Sub

        ''' <summary>
        ''' Drops the connection and its resources. The object stays usable: a later Connect() or
        ''' any remote operation opens a new connection with the current settings.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock _lock
                DropClient()
                _cwd = "/"
            End SyncLock
        End Sub

        ''' <summary>Connection probe: connects when needed and returns 0 (hours).</summary>
        Public Function CalcHourDifference() As Integer
            EnsureConnected()
            Return 0
        End Function

        Private Sub DropClient()
            Dim c As SftpClient = _client
            _client = Nothing
            If c IsNot Nothing Then
                Try
                    If c.IsConnected Then c.Disconnect()
                Catch
                End Try
                Try
                    c.Dispose()
                Catch
                End Try
            End If
            For Each m As AuthenticationMethod In _authMethods
                Dim d As IDisposable = TryCast(m, IDisposable)
                If d IsNot Nothing Then
                    Try
                        d.Dispose()
                    Catch
                    End Try
                End If
            Next
            _authMethods.Clear()
        End Sub

        ' Must be called with _lock held.
        Private Sub OpenConnection()
            DropClient()

            Dim host As String = If(HostAddress, String.Empty).Trim()
            If host.StartsWith("sftp://", StringComparison.OrdinalIgnoreCase) Then host = host.Substring(7)
            host = host.TrimEnd("/"c)
            If host.Length = 0 Then Throw New InvalidOperationException("SFTP: HostAddress is not set.")
            Dim user As String = If(UserName, String.Empty)
            Dim pass As String = If(Password, String.Empty)

            Dim methods As New List(Of AuthenticationMethod)
            If Not String.IsNullOrEmpty(SshKeyFile) Then
                Dim keyFile As PrivateKeyFile
                If String.IsNullOrEmpty(SshPassphrase) Then
                    keyFile = New PrivateKeyFile(LocalPath(SshKeyFile))
                Else
                    keyFile = New PrivateKeyFile(LocalPath(SshKeyFile), SshPassphrase)
                End If
                methods.Add(New PrivateKeyAuthenticationMethod(user, keyFile))
            End If
            methods.Add(New PasswordAuthenticationMethod(user, pass))
            Dim kbd As New KeyboardInteractiveAuthenticationMethod(user)
            AddHandler kbd.AuthenticationPrompt,
                Sub(sender As Object, e As AuthenticationPromptEventArgs)
                    For Each p As AuthenticationPrompt In e.Prompts
                        p.Response = pass
                    Next
                End Sub
            methods.Add(kbd)

            Dim info As New ConnectionInfo(host, If(Port > 0, Port, 22), user, methods.ToArray())
            info.Timeout = TimeSpan.FromSeconds(30)

            Dim c As New SftpClient(info)
            c.KeepAliveInterval = TimeSpan.FromSeconds(30)
            c.OperationTimeout = TimeSpan.FromMinutes(5)
            Try
                c.Connect()
            Catch ex As Exception
                SetResponse(ex.Message)
                Try
                    c.Dispose()
                Catch
                End Try
                For Each m As AuthenticationMethod In methods
                    Dim d As IDisposable = TryCast(m, IDisposable)
                    If d IsNot Nothing Then d.Dispose()
                Next
                Throw
            End Try

            _client = c
            _authMethods = methods
            Dim wd As String = c.WorkingDirectory
            If String.IsNullOrEmpty(wd) Then wd = "/"
            _home = wd.TrimEnd("/"c)
            SetResponse("OK Connected to " & host)
        End Sub

        ''' <summary>Returns a connected client, connecting first when needed (CurrentDirectory is kept).</summary>
        Private Function EnsureConnected() As SftpClient
            SyncLock _lock
                If _client Is Nothing OrElse Not _client.IsConnected Then
                    OpenConnection()
                End If
                Return _client
            End SyncLock
        End Function

#End Region

#Region "Paths"

        ''' <summary>Client-side working directory; the getter always ends in "/".</summary>
        Public Property CurrentDirectory As String
            Get
                Dim d As String = _cwd
                If d = "/" Then Return "/"
                Return d & "/"
            End Get
            Set(ByVal value As String)
                ' Never checked against the server: a missing directory is accepted.
                _cwd = ResolveVirtual(value)
            End Set
        End Property

        ' "\" -> "/", relative to CurrentDirectory, "" = login home; result "/" or "/a/b".
        Private Function ResolveVirtual(ByVal path As String) As String
            Dim p As String = If(path, String.Empty).Replace("\"c, "/"c)
            If p.Length = 0 Then Return "/"
            If p.StartsWith("/") Then Return Normalize(p)
            Return Normalize(_cwd & "/" & p)
        End Function

        Private Shared Function Normalize(ByVal p As String) As String
            Dim parts As New List(Of String)
            For Each seg As String In p.Split("/"c)
                If seg.Length = 0 OrElse seg = "." Then Continue For
                If seg = ".." Then
                    If parts.Count > 0 Then parts.RemoveAt(parts.Count - 1)
                    Continue For
                End If
                parts.Add(seg)
            Next
            Return "/" & String.Join("/", parts)
        End Function

        ' Virtual path -> path on the server (needs a connection for the home directory).
        Private Function ToReal(ByVal virtualPath As String) As String
            If virtualPath = "/" Then Return If(_home.Length = 0, "/", _home)
            Return _home & virtualPath
        End Function

        Private Function RemotePath(ByVal path As String) As String
            Return ToReal(ResolveVirtual(path))
        End Function

        Private Shared Function LocalPath(ByVal path As String) As String
            If path Is Nothing Then Return path
            If System.IO.Path.DirectorySeparatorChar = "/"c Then Return path.Replace("\"c, "/"c)
            Return path
        End Function

        Private Shared Function ParentOf(ByVal virtualPath As String) As String
            Dim i As Integer = virtualPath.LastIndexOf("/"c)
            If i <= 0 Then Return "/"
            Return virtualPath.Substring(0, i)
        End Function

        Private Shared Function NameOf_(ByVal virtualPath As String) As String
            Dim i As Integer = virtualPath.LastIndexOf("/"c)
            Return virtualPath.Substring(i + 1)
        End Function

#End Region

#Region "Queries"

        Private Function TryGetAttributes(ByVal c As SftpClient, ByVal realPath As String) As Renci.SshNet.Sftp.SftpFileAttributes
            Try
                Return c.GetAttributes(realPath)
            Catch ex As SftpPathNotFoundException
                Return Nothing
            Catch ex As SftpPermissionDeniedException
                Return Nothing
            End Try
        End Function

        Public Function FileExists(ByVal remoteFile As String) As Boolean
            Dim c As SftpClient = EnsureConnected()
            Dim a = TryGetAttributes(c, RemotePath(remoteFile))
            Return a IsNot Nothing AndAlso Not a.IsDirectory
        End Function

        Public Function DirectoryExists(ByVal remoteDirectory As String) As Boolean
            Dim c As SftpClient = EnsureConnected()
            Dim a = TryGetAttributes(c, RemotePath(remoteDirectory))
            Return a IsNot Nothing AndAlso a.IsDirectory
        End Function

        ''' <summary>Last write time (local time); throws when the file is missing.</summary>
        Public Function GetFileDate(ByVal remoteFile As String) As Date
            Dim c As SftpClient = EnsureConnected()
            Return c.GetAttributes(RemotePath(remoteFile)).LastWriteTime
        End Function

        ''' <summary>Size in bytes; throws when the file is missing.</summary>
        Public Function GetFileSize(ByVal remoteFile As String) As Long
            Dim c As SftpClient = EnsureConnected()
            Return c.GetAttributes(RemotePath(remoteFile)).Size
        End Function

        ''' <summary>All entries of CurrentDirectory except "." and "..".</summary>
        Public Function GetDirectoryListing() As List(Of FTPFileInfo)
            Return ListCurrent(Nothing, True)
        End Function

        ''' <summary>
        ''' Entries of CurrentDirectory whose name matches the pattern (* and ?, case-insensitive).
        ''' A pattern that does not start with "." skips names starting with "." ("*" hides them,
        ''' ".*" lists them); "." and ".." are never listed. includeDirectories = False lists
        ''' files only.
        ''' </summary>
        Public Function GetDirectoryListing(ByVal pattern As String, ByVal includeDirectories As Boolean) As List(Of FTPFileInfo)
            If String.IsNullOrEmpty(pattern) Then pattern = "*"
            Return ListCurrent(pattern, includeDirectories)
        End Function

        Private Function ListCurrent(ByVal pattern As String, ByVal includeDirectories As Boolean) As List(Of FTPFileInfo)
            Dim c As SftpClient = EnsureConnected()
            Dim result As New List(Of FTPFileInfo)
            Dim rx As Regex = Nothing
            Dim dotAllowed As Boolean = True
            If pattern IsNot Nothing Then
                If pattern = "*.*" Then pattern = "*"
                rx = GlobToRegex(pattern)
                dotAllowed = pattern.StartsWith(".")
            End If
            For Each f As Renci.SshNet.Sftp.SftpFile In c.ListDirectory(ToReal(_cwd))
                Dim name As String = f.Name
                If name = "." OrElse name = ".." Then Continue For
                If f.IsDirectory AndAlso Not includeDirectories Then Continue For
                If rx IsNot Nothing Then
                    If name.StartsWith(".") AndAlso Not dotAllowed Then Continue For
                    If Not rx.IsMatch(name) Then Continue For
                End If
                result.Add(New FTPFileInfo With {
                    .FileName = name,
                    .IsDirectory = f.IsDirectory,
                    .Modified = f.LastWriteTime,
                    .SizeInBytes = If(f.IsDirectory, 0L, f.Length)})
            Next
            SetResponse("OK " & result.Count & " entries")
            Return result
        End Function

        Private Shared Function GlobToRegex(ByVal pattern As String) As Regex
            Dim sb As New System.Text.StringBuilder("^")
            For Each ch As Char In pattern
                Select Case ch
                    Case "*"c : sb.Append(".*")
                    Case "?"c : sb.Append(".")
                    Case Else : sb.Append(Regex.Escape(ch.ToString()))
                End Select
            Next
            sb.Append("$")
            Return New Regex(sb.ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        End Function

#End Region

#Region "Directory and file commands"

        ''' <summary>
        ''' Creates the directory (and missing parents). True when it exists afterwards, also when
        ''' it existed before; False when it could not be made.
        ''' </summary>
        Public Function CreateDirectory(ByVal remoteDirectory As String) As Boolean
            Dim c As SftpClient = EnsureConnected()
            Dim target As String = ResolveVirtual(remoteDirectory)
            Try
                MakeDirectories(c, target)
            Catch ex As Exception
                SetResponse(ex.Message)
            End Try
            Dim a = TryGetAttributes(c, ToReal(target))
            Dim ok As Boolean = a IsNot Nothing AndAlso a.IsDirectory
            If ok Then SetResponse("OK Directory " & target)
            Return ok
        End Function

        Private Sub MakeDirectories(ByVal c As SftpClient, ByVal virtualPath As String)
            If virtualPath = "/" Then Return
            Dim a = TryGetAttributes(c, ToReal(virtualPath))
            If a IsNot Nothing Then Return
            MakeDirectories(c, ParentOf(virtualPath))
            c.CreateDirectory(ToReal(virtualPath))
        End Sub

        ''' <summary>
        ''' Deletes the directory with everything in it. True when it is gone afterwards (also when
        ''' it did not exist); False on failure.
        ''' </summary>
        Public Function DeleteDirectory(ByVal remoteDirectory As String) As Boolean
            Dim c As SftpClient = EnsureConnected()
            Dim target As String = ResolveVirtual(remoteDirectory)
            If target = "/" Then
                SetResponse("Refusing to delete the login home directory")
                Return False
            End If
            Try
                Dim a = TryGetAttributes(c, ToReal(target))
                If a IsNot Nothing Then
                    If Not a.IsDirectory Then
                        SetResponse("Not a directory: " & target)
                        Return False
                    End If
                    DeleteTree(c, ToReal(target))
                End If
                SetResponse("OK Directory deleted " & target)
                Return True
            Catch ex As Exception
                SetResponse(ex.Message)
                Return False
            End Try
        End Function

        Private Sub DeleteTree(ByVal c As SftpClient, ByVal realPath As String)
            For Each f As Renci.SshNet.Sftp.SftpFile In c.ListDirectory(realPath)
                If f.Name = "." OrElse f.Name = ".." Then Continue For
                If f.IsDirectory Then
                    DeleteTree(c, f.FullName)
                Else
                    c.DeleteFile(f.FullName)
                End If
            Next
            c.DeleteDirectory(realPath)
        End Sub

        ''' <summary>
        ''' Deletes a file. Throws when it exists and cannot be deleted; returns False (no error)
        ''' when there is no such file.
        ''' </summary>
        Public Function DeleteFile(ByVal remoteFile As String) As Boolean
            Dim c As SftpClient = EnsureConnected()
            Dim real As String = RemotePath(remoteFile)
            Dim a = TryGetAttributes(c, real)
            If a Is Nothing Then
                SetResponse("No such file: " & remoteFile)
                Return False
            End If
            If a.IsDirectory Then Throw New IOException("SFTP: " & remoteFile & " is a directory.")
            c.DeleteFile(real)
            SetResponse("OK File deleted " & remoteFile)
            Return True
        End Function

        ''' <summary>Renames or moves a file or directory. False when it failed.</summary>
        Public Function RenameFile(ByVal oldName As String, ByVal newName As String) As Boolean
            Dim c As SftpClient = EnsureConnected()
            Try
                c.RenameFile(RemotePath(oldName), RemotePath(newName))
                SetResponse("OK Renamed " & oldName & " to " & newName)
                Return True
            Catch ex As Exception When Not TypeOf ex Is SshConnectionException
                SetResponse(ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Moves a file or directory. As RenameFile, except that paths starting with "/" (or "\")
        ''' are taken relative to CurrentDirectory when the source is not found from the login
        ''' home but is found there (callers pass "/a/b.x" meaning CurrentDirectory + "a/b.x").
        ''' </summary>
        Public Function MoveFile(ByVal oldName As String, ByVal newName As String) As Boolean
            Dim c As SftpClient = EnsureConnected()
            Dim o As String = If(oldName, String.Empty).Replace("\"c, "/"c)
            Dim n As String = If(newName, String.Empty).Replace("\"c, "/"c)
            If o.StartsWith("/") AndAlso _cwd <> "/" AndAlso TryGetAttributes(c, RemotePath(o)) Is Nothing _
               AndAlso TryGetAttributes(c, RemotePath(o.TrimStart("/"c))) IsNot Nothing Then
                o = o.TrimStart("/"c)
                If n.StartsWith("/") Then n = n.TrimStart("/"c)
            End If
            Return RenameFile(o, n)
        End Function

#End Region

#Region "Transfers"

        ''' <summary>Per-transfer progress bookkeeping (SSH.NET reports from other threads, unordered).</summary>
        Private Class Progress
            Public Total As Long
            Public Done As Long
            Public LastPercent As Integer = -1
            Public Started As DateTime = DateTime.UtcNow
            Public Finished As Boolean
            ' Directory transfers: bytes of the files already finished and bytes of all files.
            Public OverallBase As Long
            Public OverallTotal As Long = -1
        End Class

        Private Sub Report(ByVal p As Progress, ByVal bytes As Long, ByVal final As Boolean)
            SyncLock p
                If p.Finished Then Return
                If bytes < p.Done Then Return
                p.Done = bytes
                If final Then p.Finished = True
                Dim percent As Integer
                If p.Total <= 0 Then
                    percent = If(final, 100, 0)
                Else
                    percent = CInt(Math.Min(100L, (bytes * 100L) \ p.Total))
                End If
                If percent = p.LastPercent AndAlso Not final Then Return
                p.LastPercent = percent
                Dim secs As Double = (DateTime.UtcNow - p.Started).TotalSeconds
                If secs > 0.001 Then KiloBytePerSecond = (bytes / 1024.0) / secs
                Dim e As New TransferProgressChangedEventArgs(percent, bytes, p.Total)
                ' SSH.NET may call back on pool threads, where an exception from a handler would
                ' end the process; handler errors are therefore dropped.
                Try
                    RaiseEvent FileProgressEvent(Me, e)
                Catch
                End Try
                Try
                    If p.OverallTotal < 0 Then
                        RaiseEvent OverallProgressEvent(Me, e)
                    Else
                        Dim all As Long = p.OverallBase + bytes
                        Dim allPercent As Integer = If(p.OverallTotal <= 0, 100, CInt(Math.Min(100L, (all * 100L) \ p.OverallTotal)))
                        RaiseEvent OverallProgressEvent(Me, New TransferProgressChangedEventArgs(allPercent, all, p.OverallTotal))
                    End If
                Catch
                End Try
            End SyncLock
        End Sub

        ' _busy counts running transfers (SSH.NET can run several on one session).
        Private Sub BeginBusy()
            If Interlocked.Increment(_busy) = 1 Then _cancelRequested = False
        End Sub

        Private Sub EndBusy()
            Interlocked.Decrement(_busy)
        End Sub

        Private Sub SetTransferNames(ByVal source As String, ByVal destination As String)
            CurrentFileBeingTransferred = System.IO.Path.GetFileName(source.Replace("\"c, "/"c))
            Dim dir As String = System.IO.Path.GetDirectoryName(source.Replace("\"c, "/"c))
            CurrentDirectoryBeingTransferred = If(dir, String.Empty)
            CurrentFileBeingTransferredDestination = destination
            KiloBytePerSecond = 0
        End Sub

        ' Creates the missing directories above an upload target (inside the login home only);
        ' errors are left to the upload itself.
        Private Sub EnsureParent(ByVal c As SftpClient, ByVal realRemote As String)
            Try
                Dim virtualPath As String
                If _home.Length = 0 Then
                    virtualPath = realRemote
                ElseIf realRemote.StartsWith(_home & "/", StringComparison.Ordinal) Then
                    virtualPath = realRemote.Substring(_home.Length)
                Else
                    Return
                End If
                MakeDirectories(c, ParentOf(Normalize(virtualPath)))
            Catch
            End Try
        End Sub

        ' Upload body; realRemote is resolved already.
        Private Sub DoUpload(ByVal c As SftpClient, ByVal local As String, ByVal realRemote As String, Optional ByVal overall As Progress = Nothing)
            EnsureParent(c, realRemote)
            Using fs As New FileStream(local, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                Dim p As New Progress With {.Total = fs.Length}
                If overall IsNot Nothing Then
                    p.OverallBase = overall.OverallBase
                    p.OverallTotal = overall.OverallTotal
                End If
                Report(p, 0, False)
                c.UploadFile(fs, realRemote, OverwriteFiles, Sub(n As ULong) Report(p, CLng(n), False))
                Report(p, p.Total, True)
            End Using
        End Sub

        ' Download body; the local file is written only once the remote file is known to exist.
        Private Sub DoDownload(ByVal c As SftpClient, ByVal local As String, ByVal realRemote As String, Optional ByVal overall As Progress = Nothing)
            Dim a = c.GetAttributes(realRemote)
            If a.IsDirectory Then Throw New IOException("SFTP: " & realRemote & " is a directory.")
            Dim p As New Progress With {.Total = a.Size}
            If overall IsNot Nothing Then
                p.OverallBase = overall.OverallBase
                p.OverallTotal = overall.OverallTotal
            End If
            Dim ok As Boolean = False
            Try
                Using fs As New FileStream(local, FileMode.Create, FileAccess.Write, FileShare.Read)
                    Report(p, 0, False)
                    c.DownloadFile(realRemote, fs, Sub(n As ULong) Report(p, CLng(n), False))
                End Using
                ok = True
            Finally
                If Not ok Then
                    Try
                        File.Delete(local)
                    Catch
                    End Try
                End If
            End Try
            Report(p, p.Total, True)
        End Sub

        ''' <summary>Uploads a local file (local path first). Throws on failure.</summary>
        Public Function UploadFile(ByVal localFile As String, ByVal remoteFile As String) As Boolean
            Dim local As String = LocalPath(localFile)
            Dim c As SftpClient = EnsureConnected()
            Dim real As String = RemotePath(remoteFile)
            BeginBusy()
            Try
                SetTransferNames(local, real)
                DoUpload(c, local, real)
                SetResponse("OK Uploaded " & remoteFile)
                Return True
            Catch ex As Exception
                SetResponse(ex.Message)
                Throw
            Finally
                EndBusy()
            End Try
        End Function

        ''' <summary>
        ''' Uploads under a free name: remoteFile itself, or "name (n).ext" when it exists.
        ''' Returns the name used (as given, with the new file name).
        ''' </summary>
        Public Function UploadFileUnique(ByVal localFile As String, ByVal remoteFile As String) As String
            Dim c As SftpClient = EnsureConnected()
            Dim target As String = ResolveVirtual(remoteFile)
            Dim dir As String = ParentOf(target)
            Dim name As String = NameOf_(target)
            Dim ext As String = System.IO.Path.GetExtension(name)
            Dim bare As String = System.IO.Path.GetFileNameWithoutExtension(name)
            Dim n As Integer = 1
            Dim candidate As String = target
            Do While TryGetAttributes(c, ToReal(candidate)) IsNot Nothing
                n += 1
                candidate = If(dir = "/", "", dir) & "/" & bare & " (" & n & ")" & ext
            Loop
            UploadFile(localFile, candidate)
            Return candidate
        End Function

        ''' <summary>Downloads a remote file to a local file (local path first), overwriting it. Throws on failure.</summary>
        Public Function DownloadFile(ByVal localFile As String, ByVal remoteFile As String) As Boolean
            Dim local As String = LocalPath(localFile)
            Dim c As SftpClient = EnsureConnected()
            Dim real As String = RemotePath(remoteFile)
            BeginBusy()
            Try
                SetTransferNames(real, local)
                DoDownload(c, local, real)
                SetResponse("OK Downloaded " & remoteFile)
                Return True
            Catch ex As Exception
                SetResponse(ex.Message)
                Throw
            Finally
                EndBusy()
            End Try
        End Function

        ''' <summary>
        ''' Appends to the remote file what the local file holds beyond the remote file's size
        ''' (uploads the whole file when there is no remote file). Synchronous.
        ''' </summary>
        Public Function ResumeUploadFile(ByVal localFile As String, ByVal remoteFile As String) As Boolean
            Dim local As String = LocalPath(localFile)
            Dim c As SftpClient = EnsureConnected()
            Dim real As String = RemotePath(remoteFile)
            BeginBusy()
            Try
                SetTransferNames(local, real)
                Dim a = TryGetAttributes(c, real)
                Dim offset As Long = If(a Is Nothing, 0L, a.Size)
                Using fs As New FileStream(local, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                    Dim p As New Progress With {.Total = fs.Length}
                    If offset > fs.Length Then
                        SetResponse("Remote file is larger than the local file; nothing resumed")
                        Return False
                    End If
                    fs.Seek(offset, SeekOrigin.Begin)
                    Report(p, offset, False)
                    If a Is Nothing Then EnsureParent(c, real)
                    Using rs As Stream = c.Open(real, FileMode.Append, FileAccess.Write)
                        If rs.CanSeek AndAlso rs.Position <> offset Then rs.Seek(offset, SeekOrigin.Begin)
                        Dim buffer(65535) As Byte
                        Dim done As Long = offset
                        Do
                            Dim n As Integer = fs.Read(buffer, 0, buffer.Length)
                            If n <= 0 Then Exit Do
                            rs.Write(buffer, 0, n)
                            done += n
                            Report(p, done, False)
                        Loop
                        rs.Flush()
                    End Using
                    Report(p, p.Total, True)
                End Using
                SetResponse("OK Resumed " & remoteFile & " from " & offset)
                Return True
            Catch ex As Exception
                SetResponse(ex.Message)
                Throw
            Finally
                EndBusy()
            End Try
        End Function

        ''' <summary>
        ''' Starts an upload on a background thread. IsBusy is True when this returns and turns
        ''' False after the last progress event. Errors before the start (no connection, no local
        ''' file, busy) are thrown here; later ones end up in LastFtpResponse.
        ''' </summary>
        Public Sub UploadFileAsync(ByVal localFile As String, ByVal remoteFile As String)
            Dim local As String = LocalPath(localFile)
            BeginBusy()
            Try
                If Not File.Exists(local) Then Throw New FileNotFoundException("SFTP: local file not found.", local)
                Dim c As SftpClient = EnsureConnected()
                Dim real As String = RemotePath(remoteFile)
                SetTransferNames(local, real)
                StartWorker(Sub()
                                DoUpload(c, local, real)
                                SetResponse("OK Uploaded " & remoteFile)
                            End Sub)
            Catch
                EndBusy()
                Throw
            End Try
        End Sub

        ''' <summary>Starts a download on a background thread (see UploadFileAsync).</summary>
        Public Sub DownloadFileAsync(ByVal localFile As String, ByVal remoteFile As String)
            Dim local As String = LocalPath(localFile)
            BeginBusy()
            Try
                Dim c As SftpClient = EnsureConnected()
                Dim real As String = RemotePath(remoteFile)
                SetTransferNames(real, local)
                StartWorker(Sub()
                                DoDownload(c, local, real)
                                SetResponse("OK Downloaded " & remoteFile)
                            End Sub)
            Catch
                EndBusy()
                Throw
            End Try
        End Sub

        ''' <summary>Uploads a local directory tree into remoteDirectory on a background thread.</summary>
        Public Sub UploadDirectoryAsync(ByVal localDirectory As String, ByVal remoteDirectory As String)
            Dim localDir As String = LocalPath(localDirectory)
            BeginBusy()
            Try
                If Not Directory.Exists(localDir) Then Throw New DirectoryNotFoundException("SFTP: local directory not found: " & localDir)
                Dim c As SftpClient = EnsureConnected()
                Dim target As String = ResolveVirtual(remoteDirectory)
                StartWorker(Sub()
                                Dim files As String() = Directory.GetFiles(localDir, "*", SearchOption.AllDirectories)
                                Dim overall As New Progress With {.OverallTotal = 0}
                                For Each f As String In files
                                    overall.OverallTotal += New FileInfo(f).Length
                                Next
                                MakeDirectories(c, target)
                                For Each d As String In Directory.GetDirectories(localDir, "*", SearchOption.AllDirectories)
                                    MakeDirectories(c, Normalize(target & "/" & RelativeLocal(localDir, d)))
                                Next
                                For Each f As String In files
                                    If _cancelRequested Then Exit For
                                    Dim dest As String = Normalize(target & "/" & RelativeLocal(localDir, f))
                                    SetTransferNames(f, ToReal(dest))
                                    DoUpload(c, f, ToReal(dest), overall)
                                    overall.OverallBase += New FileInfo(f).Length
                                Next
                                SetResponse("OK Uploaded directory " & remoteDirectory)
                            End Sub)
            Catch
                EndBusy()
                Throw
            End Try
        End Sub

        ''' <summary>Downloads the remote directory tree into localDirectory on a background thread.</summary>
        Public Sub DownloadDirectoryAsync(ByVal localDirectory As String, ByVal remoteDirectory As String)
            Dim localDir As String = LocalPath(localDirectory)
            BeginBusy()
            Try
                Dim c As SftpClient = EnsureConnected()
                Dim source As String = ToReal(ResolveVirtual(remoteDirectory))
                StartWorker(Sub()
                                Dim files As New List(Of KeyValuePair(Of String, Long))
                                CollectRemote(c, source, "", files)
                                Dim overall As New Progress With {.OverallTotal = 0}
                                For Each kv In files
                                    overall.OverallTotal += kv.Value
                                Next
                                Directory.CreateDirectory(localDir)
                                For Each kv In files
                                    If _cancelRequested Then Exit For
                                    Dim dest As String = System.IO.Path.Combine(localDir, kv.Key.Replace("/"c, System.IO.Path.DirectorySeparatorChar))
                                    Directory.CreateDirectory(System.IO.Path.GetDirectoryName(dest))
                                    Dim src As String = source.TrimEnd("/"c) & "/" & kv.Key
                                    SetTransferNames(src, dest)
                                    DoDownload(c, dest, src, overall)
                                    overall.OverallBase += kv.Value
                                Next
                                SetResponse("OK Downloaded directory " & remoteDirectory)
                            End Sub)
            Catch
                EndBusy()
                Throw
            End Try
        End Sub

        Private Sub CollectRemote(ByVal c As SftpClient, ByVal realDir As String, ByVal rel As String, ByVal files As List(Of KeyValuePair(Of String, Long)))
            For Each f As Renci.SshNet.Sftp.SftpFile In c.ListDirectory(If(rel.Length = 0, realDir, realDir.TrimEnd("/"c) & "/" & rel))
                If f.Name = "." OrElse f.Name = ".." Then Continue For
                Dim r As String = If(rel.Length = 0, f.Name, rel & "/" & f.Name)
                If f.IsDirectory Then
                    CollectRemote(c, realDir, r, files)
                ElseIf f.IsRegularFile Then
                    files.Add(New KeyValuePair(Of String, Long)(r, f.Length))
                End If
            Next
        End Sub

        Private Shared Function RelativeLocal(ByVal root As String, ByVal full As String) As String
            Dim r As String = full.Substring(root.TrimEnd(System.IO.Path.DirectorySeparatorChar).Length)
            Return r.TrimStart(System.IO.Path.DirectorySeparatorChar).Replace(System.IO.Path.DirectorySeparatorChar, "/"c)
        End Function

        Private Sub StartWorker(ByVal work As Action)
            Dim t As New Thread(
                Sub()
                    Try
                        work()
                    Catch ex As Exception
                        SetResponse(If(_cancelRequested, "Transfer cancelled", ex.Message))
                    Finally
                        EndBusy()
                    End Try
                End Sub)
            t.IsBackground = True
            t.Name = "SFTP transfer"
            t.Start()
        End Sub

        ''' <summary>Stops a running transfer by dropping the connection (the next call reconnects).</summary>
        Public Sub Cancel()
            If Not IsBusy Then Return
            _cancelRequested = True
            Dim c As SftpClient = _client
            If c IsNot Nothing Then
                Try
                    c.Disconnect()
                Catch
                End Try
            End If
        End Sub

#End Region

    End Class

End Namespace

''' <summary>
''' Uploads a local file's bytes as a row of a per-workspace MySQL table on a new thread, and can
''' write a stored blob back to disk. Thread_UploadToMySQL copies the file to a second name in the
''' same directory, takes address, user, password and port for the chosen server slot from the
''' SQLSrv_ helpers, and passes them to a SyncMySQL whose UploadFile runs on the thread. UploadFile
''' reads and then deletes that copy. In one transaction it deletes any row with the same storage
''' number and path hash and inserts the new row. The key comes from T_SQL_md5_notformatted, and the
''' stored path text goes through the two T_SqlReadyFileName helpers.
''' </summary>
Module Code_SyncMySQL

    ''' <summary>
    ''' Turns backslashes into forward slashes, so "dir\a.txt" becomes "dir/a.txt"; empty or
    ''' whitespace-only input gives "".
    ''' </summary>
    Private Function T_SqlReadyFileName_Replace(ByVal F As String) As String
        If Trim(F) = "" Then
            Return ""
        End If
        F = Replace(F, "\", "/")
        If IsNothing(F) Then Return ""
        Return F
    End Function


    ''' <summary>
    ''' Builds the text stored in file_pathname. Example: "C:\d\it's#1.txt" becomes
    ''' "C:/d/it's#1.txt", then "C:/d/it\'s#1.txt", then "C/d/it\'s#1.txt", and ends as
    ''' "C/d/it\'s_1.txt".
    ''' </summary>
    Private Function T_SqlReadyFileName_ReplaceAndEscape(ByVal F As String) As String
        If Trim(F) = "" Then
            Return ""
        End If

        F = Replace(F, "\", "/")


        ' This runs after the slash step, so the backslash added before each quote stays in the
        ' result.
        F = Replace(F, "'", "\'")
        F = Replace(F, ":", "")
        F = Replace(F, "*", "")
        F = Replace(F, "?", "")
        F = Replace(F, """", "")
        F = Replace(F, ">", "")
        F = Replace(F, "<", "")
        F = Replace(F, "|", "")
        F = Replace(F, "#", "_")

        If IsNothing(F) Then Return ""
        Return F
    End Function


    ''' <summary>
    ''' Slots 1 and 2 read their own port; any other number, including 0 or a negative one, reads
    ''' slot 3. Integer.Parse throws if the stored text is not a whole number.
    ''' </summary>
    Private Function SQLSrv_Port(ByVal servernumber As Integer, ByVal WorkspaceID As Integer) As Integer
        Select Case servernumber
            Case 1
                Return Integer.Parse(WS_sftp_Port1(WorkspaceID))
            Case 2
                Return Integer.Parse(WS_sftp_Port2(WorkspaceID))
            Case Else
                Return Integer.Parse(WS_sftp_Port3(WorkspaceID))

        End Select
    End Function

    ''' <summary>
    ''' Uses the same slot rule as SQLSrv_Port, so all four settings always come from one slot.
    ''' </summary>
    Private Function SQLSrv_Adress(ByVal servernumber As Integer, ByVal WorkspaceID As Integer) As String
        Select Case servernumber
            Case 1
                Return WS_sftp_Adress1(WorkspaceID)
            Case 2
                Return WS_sftp_Adress2(WorkspaceID)
            Case Else
                Return WS_sftp_Adress3(WorkspaceID)
        End Select
    End Function

    Private Function SQLSrv_UserName(ByVal servernumber As Integer, ByVal WorkspaceID As Integer) As String
        Select Case servernumber
            Case 1
                Return WS_sftp_UserName1(WorkspaceID)
            Case 2
                Return WS_sftp_UserName2(WorkspaceID)
            Case Else
                Return WS_sftp_UserName3(WorkspaceID)
        End Select
    End Function

    Private Function SQLSrv_Password(ByVal servernumber As Integer, ByVal WorkspaceID As Integer) As String
        Select Case servernumber
            Case 1
                Return WS_sftp_Password1(WorkspaceID)
            Case 2
                Return WS_sftp_Password2(WorkspaceID)
            Case Else
                Return WS_sftp_Password3(WorkspaceID)
        End Select
    End Function

    ''' <summary>
    ''' Copies the file to a second path in the same directory and starts a thread that uploads
    ''' that copy rather than the original and deletes it once read. This sub returns as soon as
    ''' the thread starts and gives no upload result.
    ''' </summary>
    Public Sub Thread_UploadToMySQL(ByVal ServerNr As Integer, ByVal WorkspaceID As String, ByVal AbsoluteLocalPathFile As String, ByVal remotePathFile As String)
        Dim StorageType As FileSystemCommandType
        Dim FileSize As Integer
        Dim LocalDirectory As String = System.IO.Path.GetDirectoryName(AbsoluteLocalPathFile)
        Dim Myfilename_physical As String = RandomFileNameFunctionFast(LocalDirectory)
        Dim fileNamePhysicalExisting As Boolean
        Dim fileName As String = System.IO.Path.GetFileName(AbsoluteLocalPathFile)
        ' The thread reads and deletes only this copy, so the original can change while the upload
        ' runs. File.Copy without overwrite throws if the target already exists, and then no
        ' thread is started.
        System.IO.File.Copy(AbsoluteLocalPathFile, Myfilename_physical)
        'AbsoluteLocalPathFile_physical
        Dim ntstr As String = remotePathFile
        StorageType = GetStorageTypeAndNicePath(ntstr, FileSize, Workspace_Current_Index)

        Dim ISrv As Integer = ServerNr

        ' ServerNr becomes StorageNr, so the slot number also fills the servernr column and goes
        ' into the hash. The string WorkspaceID is converted to the constructor's Integer, which
        ' throws on non-numeric text.
        Dim sub1 As New SyncMySQL(AbsoluteLocalPathFile,
                                  Myfilename_physical,
                                  ntstr,
                                  WS_CaltaTor_FragmentDirectory1(WorkspaceID),
                                  WorkspaceID,
                                  SQLSrv_Adress(ISrv, WorkspaceID),
                                  SQLSrv_UserName(ISrv, WorkspaceID),
                                  SQLSrv_Password(ISrv, WorkspaceID),
                                  SQLSrv_Port(ISrv, WorkspaceID),
                                  ISrv)
        ' A new Thread is a foreground thread by default, so the process keeps running until the
        ' upload finishes.
        Dim oThread1 As New System.Threading.Thread(AddressOf sub1.UploadFile)
        oThread1.Start()
    End Sub

    ''' <summary>
    ''' Holds one file's paths and connection settings. Only the constructor sets them, and
    ''' UploadFile then reads them on its own thread.
    ''' </summary>
    Public Class SyncMySQL
        Dim AbsoluteLocalPathFile As String
        Dim AbsoluteLocalPathFile_physical As String
        Dim remotePathFile As String
        Dim SQLSrv_Adress As String
        Dim SQLSrv_Password As String
        Dim SQLSrv_Port As Integer
        Dim SQLSrv_UserName As String
        Dim _FragmentDirectory As String
        Dim _WorkspaceID As String
        ''' <summary>
        ''' Stored as text, but the hash call converts it back to an Integer, and it is also written
        ''' into the delete statement.
        ''' </summary>
        Dim _StorageNr As String

#Region "Write"


        Public Sub New(ByVal AbsoluteLocalPathFile As String,
                       ByVal AbsoluteLocalPathFile_physical As String,
                       ByVal remotePathFile As String,
                       ByVal FragmentDirectory As String,
                       ByVal WorkspaceID As Integer,
                       ByVal SQLSrv_Adress As String,
                       ByVal SQLSrv_UserName As String,
                       ByVal SQLSrv_Password As String,
                       ByVal SQLSrv_Port As String,
                       ByVal StorageNr As Integer)

            Me.AbsoluteLocalPathFile = AbsoluteLocalPathFile
            Me.AbsoluteLocalPathFile_physical = AbsoluteLocalPathFile_physical
            Me.SQLSrv_Adress = SQLSrv_Adress
            Me.SQLSrv_Password = SQLSrv_Password
            Me.SQLSrv_Port = SQLSrv_Port
            Me.SQLSrv_UserName = SQLSrv_UserName
            Me._FragmentDirectory = FragmentDirectory
            Me._WorkspaceID = WorkspaceID
            Me._StorageNr = StorageNr
            Me.remotePathFile = remotePathFile
        End Sub

        ''' <summary>
        ''' Works in stages: read and delete the copy, connect, delete the old row, insert the new
        ''' one. isrvx records the current stage for the log message.
        ''' </summary>
        Public Sub UploadFile()

            Dim isrvx As Integer

            Dim liRetCode As Integer
            Dim con As New MySql.Data.MySqlClient.MySqlConnection
            Dim cmd = New MySql.Data.MySqlClient.MySqlCommand

            Dim fileName As String
            Dim filecontent() As Byte
            Dim filesize As Long
            Dim filepathnameShort As String
            Dim filepath As String
            Dim filepathmd5 As String
            Dim reader As MySql.Data.MySqlClient.MySqlDataReader


            Dim tstr = remotePathFile
            ' A remote path containing "*" or "%" returns before the copy is read, so that copy
            ' stays on disk.
            If InStr(tstr, "*") > 0 Or InStr(tstr, "%") > 0 Then
                Exit Sub
            End If

            Try
                Using stream = New IO.FileStream(AbsoluteLocalPathFile_physical, IO.FileMode.Open, IO.FileAccess.Read)
                    ' The buffer holds the whole file; for a zero-length file the bounds 0 To -1
                    ' give an empty array.
                    ReDim filecontent(0 To stream.Length - 1)
                    Using reader2 As New IO.BinaryReader(stream)
                        reader2.Read(filecontent, 0, stream.Length)
                        filesize = stream.Length
                    End Using
                End Using

            Catch ex As Exception
                liRetCode = 1
                ' Exit Sub still runs the Finally, so the copy is removed and nothing reaches the
                ' database.
                Exit Sub
            Finally
                ' Runs whether the read worked or not, because the bytes are already in memory
                ' when it succeeds.
                FileNuke(AbsoluteLocalPathFile_physical, 2)
            End Try

            Try

                isrvx = 1
                Dim conStr = "server=" & SQLSrv_Adress & ";uid=" & SQLSrv_UserName & ";pwd=" & SQLSrv_Password & ";database='workspaces' ; port = " & SQLSrv_Port & ";"
                conStr = conStr & " UseCompression=True; Pooling=True;      "
                con.ConnectionString = conStr
                ' A failure here or in BeginTransaction is logged as stage 1.
                con.Open()


                cmd.Connection = con
                ' The delete and the insert form one transaction: a failed insert keeps the
                ' earlier copy, because closing the connection rolls the delete back.
                cmd.Transaction = con.BeginTransaction()

                isrvx = 2
                ' The file name and directory are split from the raw remote path and normalised
                ' afterwards, so "dir\sub\a.txt" gives "dir/sub" and "a.txt".
                fileName = System.IO.Path.GetFileName(tstr)
                filepath = System.IO.Path.GetDirectoryName(tstr)
                ' The key uses the raw path, which is fine because T_SQL_md5_formatted normalises
                ' slashes itself: "a\b" and "a/b" give the same key for the same storage number.
                filepathmd5 = T_SQL_md5_notformatted(_StorageNr.ToString, tstr)
                filepathnameShort = T_SqlReadyFileName_ReplaceAndEscape(tstr)

                filepath = T_SqlReadyFileName_Replace(filepath)
                fileName = T_SqlReadyFileName_Replace(fileName)

                Dim SQL As String
                ' Deleting first leaves at most one row per storage number and path key after
                ' a successful insert.
                SQL = "delete from workspaces." & WS_SFTP_Root(_WorkspaceID) & " where servernr =" & _StorageNr
                SQL = SQL & " AND ihelp_filepathnamesrvnr = '" & filepathmd5 & "'"
                cmd.CommandText = SQL
                ' The reader must be closed before the insert, because MySqlConnection allows only
                ' one open reader at a time.
                reader = cmd.ExecuteReader()
                reader.Close()


                isrvx = 3
                SQL = "Insert into workspaces." & WS_SFTP_Root(_WorkspaceID) & " (workspaceid, file_name, file_path,file_pathname,file_size_Byte,file_content, servernr, ihelp_filepathnamesrvnr) VALUES (@workspaceid, @filename, @filepath,@filepathname,@filesize,@filecontent,@servernr, @ihelp_filepathnameservernr)"
                cmd.CommandText = SQL
                ' Parameters are added only after the delete has run, so only the insert uses
                ' them.
                cmd.Parameters.AddWithValue("@workspaceid", WS_ID(_WorkspaceID))
                cmd.Parameters.AddWithValue("@filename", fileName)
                cmd.Parameters.AddWithValue("@filepath", filepath)
                cmd.Parameters.AddWithValue("@filepathname", filepathnameShort)
                cmd.Parameters.AddWithValue("@filesize", filesize)
                cmd.Parameters.AddWithValue("@filecontent", filecontent)
                cmd.Parameters.AddWithValue("@servernr", _StorageNr)
                cmd.Parameters.AddWithValue("@ihelp_filepathnameservernr", filepathmd5)
                cmd.ExecuteNonQuery()
                ' The commit is reached only if the insert succeeds; any exception jumps to Catch
                ' without committing.
                cmd.Transaction.Commit()

            Catch ex As Exception
                ' Stage 2 covers naming and the delete, and stage 3 covers the insert and commit.
                ' A failed insert logs "... upload stage 3".
                liRetCode = isrvx
                SystemLog(ex.Message & " upload stage " & liRetCode, True)

            Finally
                cmd.Dispose()
                con.Close()
            End Try


        End Sub
        ''' <summary>
        ''' Returns the key used in ihelp_filepathnamesrvnr: BitConverter's "AB-CD-..." form (47
        ''' characters) becomes 32 hex characters without dashes.
        ''' </summary>
        Public Shared Function T_SQL_md5_notformatted(ByVal StorageNr As Integer, ByVal remotePathFile As String) As String
            Dim md5 As String = T_SQL_md5_formatted(StorageNr, remotePathFile)
            md5 = Replace(md5, "-", String.Empty)
            Return md5
        End Function

        Public Shared Function T_SQL_md5_formatted(ByVal StorageNr As Integer, ByVal remotePathFile As String) As String
            Dim thash As String
            Dim hashedvalue As String = ""
            Dim ti As String = ""

            ' The storage number text is put directly in front of the path: 2 and "x\y" give
            ' "2x/y" before hashing.
            ti = ((StorageNr.ToString) & remotePathFile)
            ti = Replace(ti, "\", "/")

            Try
                Dim objMD5 As New System.Security.Cryptography.MD5CryptoServiceProvider
                objMD5.ComputeHash(System.Text.Encoding.Default.GetBytes((ti)))
                thash = BitConverter.ToString(objMD5.Hash)
                hashedvalue = thash.ToUpper
                Return hashedvalue

            Catch ex As Exception
                ' On any exception the key is an empty string.
                Return String.Empty
            End Try
        End Function

#End Region

#Region "Read"
        ''' <summary>
        ''' Selects filecontent from files in database caltator_files where filepathname equals the
        ''' local path. It writes the first matching row's bytes to that same path and swallows any
        ''' error.
        ''' </summary>
        Public Sub TDownloadFile_outoforder()
            Dim CMD As MySql.Data.MySqlClient.MySqlCommand
            Dim con As MySql.Data.MySqlClient.MySqlConnection
            Dim fln As String
            Dim reader As MySql.Data.MySqlClient.MySqlDataReader
            Dim rowid As Integer = 0

            con = New MySql.Data.MySqlClient.MySqlConnection

            Dim conStr = "server=" & SQLSrv_Adress & ";uid=" & SQLSrv_UserName & ";pwd=" & SQLSrv_Password & ";database='caltator_files'; port = " & SQLSrv_Port & ";"
            con.ConnectionString = conStr

            cmd = New MySql.Data.MySqlClient.MySqlCommand
            reader = Nothing
            Try
                fln = AbsoluteLocalPathFile

                con.Open()

                cmd.CommandText = ("SELECT filecontent FROM files WHERE filepathname='" & AbsoluteLocalPathFile & "'")


                cmd.Connection = con

                reader = cmd.ExecuteReader()
                If reader.Read Then
                    ' GetBytes with a Nothing buffer returns the field's length, which sizes the
                    ' array. Ordinal 0 is the only column selected, and an empty blob gives an
                    ' empty array.
                    Dim filecontent(0 To reader.GetBytes(rowid, 0, Nothing, 0, Integer.MaxValue) - 1) As Byte
                    reader.GetBytes(rowid, 0, filecontent, 0, filecontent.Length)

                    Dim stream2 As IO.FileStream
                    ' FileMode.Create replaces any existing file at that path.
                    stream2 = New IO.FileStream(fln, IO.FileMode.Create, IO.FileAccess.Write)
                    stream2.Write(filecontent, 0, filecontent.Length)
                    stream2.Close()
                End If
                reader.Close()


            Catch ex As Exception
                Dim liRetCode As Integer = 1
            Finally
                con.Close()
            End Try
        End Sub

#End Region


        Structure RemoteFileStructure
            Dim relPathFile As String
        End Structure
    End Class

End Module

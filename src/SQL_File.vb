Module SQL_File

#Region "Helper"
    ''' <summary>
    ''' Turns the user wildcard * into the SQL LIKE wildcard %, so "*.txt" becomes "%.txt"; every
    ''' other character passes through unchanged. Callers must run this before
    ''' SQL_SqlReadyFileName_ReplaceAndEscape, because that helper strips every * and the wildcard
    ''' would be lost.
    ''' </summary>
    Private Function SQL_SqlReadySearch_Replace(F As String) As String
        F = Replace(F, "*", "%")
        Return F
    End Function

    ''' <summary>
    ''' Gate used by most public methods: the path must still contain a non-blank character after
    ''' all forward and back slashes are removed, and the drive number must be 1, 2 or 3, matching
    ''' the three server slots in SQL_Handler_getConnection. Example: "\" or "/ /" gives False,
    ''' while "a/b" with drive 2 gives True. F is passed by value, so the slash removal only affects
    ''' this test, not the caller's path.
    ''' </summary>
    Private Function SQL_PlausibilityCheck(F As String, drivenumber As Integer)
        If (F.Length > 0) Then
            F = Replace(F, "/", "")
            F = Replace(F, "\", "")
        End If
        If Trim(F) = String.Empty Or F.Length = 0 Then
            Return False
        End If
        If drivenumber <= 0 Or drivenumber > 3 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Normalizes a path for storage and lookup: backslashes become forward slashes and : * ? "
    ''' &gt; &lt; | are removed. Example: "C:\docs\a?.txt" becomes "C/docs/a.txt". Blank or
    ''' whitespace-only input returns the empty string, and so does Nothing, because Trim of Nothing
    ''' is empty; later string operations therefore never receive Nothing.
    ''' </summary>
    Private Function SQL_SqlReadyFileName_ReplaceOnly(F As String) As String
        If Trim(F) = "" Then
            Return ""
        End If
        F = Replace(F, "\", "/")
        F = Replace(F, ":", "")
        F = Replace(F, "*", "")
        F = Replace(F, "?", "")
        F = Replace(F, Chr(34), "") '"
        F = Replace(F, ">", "")
        F = Replace(F, "<", "")
        F = Replace(F, "|", "")
        If IsNothing(F) Then Return ""
        Return F
    End Function

    ''' <summary>
    ''' Adds the removal of # to SQL_SqlReadyFileName_ReplaceOnly. Any * has already been removed by
    ''' the inner call, so wildcards must reach this helper as %, which it keeps.
    ''' </summary>
    Private Function SQL_SqlReadyFileName_ReplaceAndEscape(F As String) As String
        If Trim(F) = "" Then
            Return ""
        End If
        F = SQL_SqlReadyFileName_ReplaceOnly(F)
        F = Replace(F, "#", "")
        F = Replace(F, "*", "%")
        If IsNothing(F) Then Return ""
        Return F
    End Function

    ''' <summary>
    ''' Wraps a named string parameter for the query helpers. Nothing becomes the empty string, so
    ''' the parameter always carries a string value.
    ''' </summary>
    Private Function SQL_Parameter(name As String, value As String) As MySql.Data.MySqlClient.MySqlParameter
        If IsNothing(value) Then value = String.Empty
        Return New MySql.Data.MySqlClient.MySqlParameter(name, value)
    End Function
#End Region 'Helper

#Region "File_Exists"

    ''' <summary>
    ''' Reports whether a row for the file exists on the drive by matching ihelp_filepathnamesrvnr
    ''' against both hash forms of the raw path. errorflag starts True and is cleared only after the
    ''' count was read, so callers can tell "not found" (False with errorflag False) from a failed
    ''' check (False with errorflag True). A path or drive rejected by SQL_PlausibilityCheck also
    ''' returns with errorflag True. Both upload methods rely on this to refuse writing when
    ''' existence is unknown.
    ''' </summary>
    Public Function FileAccessController_SQL_FileExists(DriveNumber As Integer, PathFile As String, WorkspaceIndex As Integer, ByRef errorflag As Boolean) As Boolean
        Dim readCount As Integer
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim rd As MySql.Data.MySqlClient.MySqlDataReader = Nothing

        errorflag = True
        ' Both hashes are taken from PathFile as given, before any normalization, and both are
        ' matched, so a row stored under either form is found. The upload and create methods store
        ' the unformatted form of the raw path.
        Dim hash_formatted As String = Code_SyncMySQL.SyncMySQL.T_SQL_md5_formatted(DriveNumber, PathFile)
        Dim hash_notformatted As String = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(DriveNumber, PathFile)

        If SQL_PlausibilityCheck(PathFile, DriveNumber) = False Then Return False

        PathFile = SQL_SqlReadyFileName_ReplaceAndEscape(PathFile)

        Dim root = WS_SFTP_Root(WorkspaceIndex)

        Dim res As Boolean
        Dim SQLcmd As String = "select count(id) from " & root & " where servernr =" & DriveNumber & " AND (ihelp_filepathnamesrvnr = '" & hash_formatted & "' OR  ihelp_filepathnamesrvnr = '" & hash_notformatted & "')"
        res = SQL_Handler_query(SQLcmd, DriveNumber, WorkspaceIndex, rd, conn)
        If res = True Then
            Try
                ' count(id) yields a single row; any value above zero means the file exists.
                Do While rd.Read()
                    readCount = rd.Item(0)
                Loop
                If readCount = 0 Then
                    res = False
                Else
                    res = True
                End If
                errorflag = False
            Catch ex As Exception
                errorflag = True
            Finally
                ' The reader and the connection are closed on success and on failure, because
                ' SQL_Handler_query leaves both open for this caller.
                rd.Close()
                conn.Close()
            End Try
        Else
            errorflag = True
            ' When the query failed no reader exists, so only the connection is closed; it may
            ' still be open after a failed execute.
            conn.Close()
        End If
        Return res
    End Function

#End Region 'File_Exists

#Region "Directory_Exists"

    ''' <summary>
    ''' A folder counts as existing when at least one row on the drive has a file_pathname below it
    ''' at any depth, found through DirectoryGetFiles_Count with pattern "%", i.e. LIKE 'path/%'.
    ''' Example: "docs" exists if "docs/a.txt" or "docs/sub/b.txt" is stored. A count of 0, or -1
    ''' from a failed read, gives False. A folder held only by its own row from DirectoryCreate has
    ''' nothing below it; FileExists finds such a row, and DirectoryCreate checks both.
    ''' </summary>
    Public Function FileAccessController_SQL_DirectoryExists(DriveNumber As Integer, Path_ As String, WorkspaceIndex As Integer) As Boolean
        If SQL_PlausibilityCheck(Path_, DriveNumber) = False Then Return False
        Path_ = SQL_SqlReadyFileName_ReplaceOnly(Path_)
        Dim e As Long
        Dim res As Boolean
        Dim root = WS_SFTP_Root(WorkspaceIndex)
        e = FileAccessController_SQL_DirectoryGetFiles_Count(DriveNumber, Path_, "%", IO.SearchOption.TopDirectoryOnly, WorkspaceIndex)
        If e > 0 Then
            res = True
        Else
            res = False
        End If
        Return res
    End Function

    ''' <summary>
    ''' Counts rows on the drive matching a path and a pattern. A non-empty pattern gives
    ''' file_pathname LIKE 'path/pattern', so "*" (turned into %) counts every entry at any depth
    ''' below path. An empty pattern counts exact file_pathname matches instead. The result is 0
    ''' when the connection or the query cannot start, and -1 when reading the result throws.
    ''' </summary>
    Public Function FileAccessController_SQL_DirectoryGetFiles_Count(DriveNumber As Integer, Path_ As String, SearchPattern As String, SearchOption As IO.SearchOption, WorkspaceIndex As Integer) As Long
        Dim readCount As Long
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim rd As MySql.Data.MySqlClient.MySqlDataReader = Nothing

        Path_ = SQL_SqlReadyFileName_ReplaceAndEscape(Path_)

        ' Order matters: * is converted to % first, because ReplaceAndEscape would delete it.
        ' Example: "*.log" becomes "%.log" and stays "%.log".
        SearchPattern = SQL_SqlReadyFileName_ReplaceAndEscape(SQL_SqlReadySearch_Replace(SearchPattern))

        ' Underscore is a single-character wildcard in LIKE, and escaping it with the default
        ' backslash escape keeps it literal. Example: "my_dir" becomes "my\_dir", so "myXdir/a" no
        ' longer matches.
        Path_ = Replace(Path_, "_", "\_")

        Dim root = WS_SFTP_Root(WorkspaceIndex)

        Dim res As Boolean
        Dim SQLcmd As String
        Dim pathname_value As String
        If SearchPattern = String.Empty Then
            SQLcmd = "select count(id) from " & root & " where file_pathname = @pathname"
            ' An = comparison does not interpret escapes, so the underscore escaping from above is
            ' undone for the exact match.
            pathname_value = Replace(Path_, "\_", "_")
        Else
            SQLcmd = "select count(id) from " & root & " where file_pathname like @pathname"
            pathname_value = Path_ & "/" & SearchPattern
        End If
        SQLcmd &= " AND servernr =" & DriveNumber
        res = SQL_Handler_query(SQLcmd, DriveNumber, WorkspaceIndex, rd, conn, SQL_Parameter("@pathname", pathname_value))
        Try
            If res = True Then
                Do While rd.Read()
                    readCount = rd.Item(0)
                Loop
                If readCount = 0 Then
                    res = False
                Else
                    res = True
                End If
            End If
        Catch ex As Exception
            ' -1 marks a read failure; DirectoryExists treats it like 0.
            readCount = -1
        Finally
            If IsNothing(rd) = False Then
                rd.Close()
            End If
            conn.Close()
        End Try
        Return readCount
    End Function

#End Region 'Directory_Exists

#Region "Directory_Create"
    ''' <summary>
    ''' Creates a folder entry as a single row in which file_pathname is the folder path, file_path
    ''' its parent, file_name empty, file_size_Byte 0 and file_content one zero byte. It returns
    ''' True without inserting when DirectoryExists or FileExists already finds the path, so
    ''' repeated calls add no second row. Each of those checks opens its own connection before this
    ''' method opens the one used for the insert.
    ''' </summary>
    Public Function FileAccessController_SQL_DirectoryCreate(DriveNumber As Integer, PathFile As String, WorkspaceIndex As Integer) As Boolean
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim command As New MySql.Data.MySqlClient.MySqlCommand
        ' Left at its default of 0, which is stored as the folder's size.
        Dim filelen As Long

        If SQL_PlausibilityCheck(PathFile, DriveNumber) = False Then Return False

        Dim exists_error As Boolean
        ' OrElse skips the FileExists query when DirectoryExists already returned True.
        If FileAccessController_SQL_DirectoryExists(DriveNumber, PathFile, WorkspaceIndex) = True OrElse FileAccessController_SQL_FileExists(DriveNumber, PathFile, WorkspaceIndex, exists_error) = True Then

            Return True

        End If

        Dim conn_ret As Boolean
        conn_ret = SQL_Handler_getConnection(DriveNumber, WorkspaceIndex, conn)
        If conn_ret = False Then
            Return False
        End If

        Try
            Dim query As String
            command.Connection = conn
            query = "Insert into workspaces." & WS_SFTP_Root(WorkspaceIndex) & " (workspaceid, file_name, file_path,file_pathname,file_size_Byte,file_content, servernr, ihelp_filepathnamesrvnr) VALUES (@workspaceid, @filename, @filepath,@filepathname,@filesize,@filecontent,@servernr,@ihelp_filepathnamesrvnr)"
            command.CommandText = query

            ' GetDirectoryName returns Nothing for a root or empty path, and that is replaced by
            ' "" so the parameter is a string. ReplaceOnly later turns any backslashes it returns
            ' into forward slashes. Example: "a/b/c" gives "a\b", which is stored as "a/b".
            Dim dirnamepathfile As String = IO.Path.GetDirectoryName(PathFile)
            If IsNothing(dirnamepathfile) Then
                dirnamepathfile = String.Empty
            End If
            Dim filename As String = String.Empty
            ' The hash is taken from the raw path before ReplaceOnly, the same way FileExists and
            ' FileDelete compute theirs, so both of them later find this row.
            Dim hash_notformatted As String = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(DriveNumber, PathFile)
            PathFile = SQL_SqlReadyFileName_ReplaceOnly(PathFile)
            dirnamepathfile = SQL_SqlReadyFileName_ReplaceOnly(dirnamepathfile)
            Dim filecontent() As Byte = {0}

            command.Parameters.AddWithValue("@workspaceid", WS_ID(WorkspaceIndex))
            command.Parameters.AddWithValue("@filename", filename)
            command.Parameters.AddWithValue("@filepath", dirnamepathfile)
            command.Parameters.AddWithValue("@filepathname", PathFile)
            command.Parameters.AddWithValue("@filesize", filelen)
            command.Parameters.AddWithValue("@filecontent", filecontent)
            command.Parameters.AddWithValue("@servernr", DriveNumber)
            command.Parameters.AddWithValue("@ihelp_filepathnamesrvnr", hash_notformatted)
            command.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Dim i As Integer = 1
            Return False
        Finally
            command.Dispose()
            conn.Close()
        End Try

    End Function

#End Region 'Directory_Create

#Region "FileDelete"
    ''' <summary>
    ''' Removes each row on the drive whose hash matches either form computed from the raw path.
    ''' Rows for entries below a folder are left alone; DirectoryDelete removes those. Returns True
    ''' whenever the DELETE ran, including when no row matched.
    ''' </summary>
    Public Function FileAccessController_SQL_FileDelete(DriveNumber As Integer, PathFile As String, WorkspaceIndex As Integer) As Boolean
        Dim rd As MySql.Data.MySqlClient.MySqlDataReader = Nothing
        If SQL_PlausibilityCheck(PathFile, DriveNumber) = False Then Return False
        Dim hash_formatted As String = Code_SyncMySQL.SyncMySQL.T_SQL_md5_formatted(DriveNumber, PathFile)
        Dim hash_notformatted As String = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(DriveNumber, PathFile)

        PathFile = SQL_SqlReadyFileName_ReplaceAndEscape(PathFile)

        Dim root = WS_SFTP_Root(WorkspaceIndex)

        Dim res As Boolean
        Dim SQLcmd As String = "delete from " & root & " where servernr =" & DriveNumber & " AND (ihelp_filepathnamesrvnr = '" & hash_formatted & "' OR ihelp_filepathnamesrvnr = '" & hash_notformatted & "')"
        res = SQL_Handler_non_query(SQLcmd, DriveNumber, WorkspaceIndex)
        Return res
    End Function

#End Region 'FileDelete

#Region "DirectoryRename"
    ''' <summary>
    ''' Renames a folder in one UPDATE by rewriting the paths and hashes of its own row and of every
    ''' row inside it. Both paths must pass SQL_PlausibilityCheck, and both go through
    ''' ReplaceAndEscape, so # and : * ? " &lt; &gt; | are removed before matching. Returns True
    ''' when the statement ran, however many rows changed.
    ''' </summary>
    Public Function FileAccessController_SQL_DirectoryRename(DriveNumber As Integer, OldPathFile As String, NewPathFile As String, WorkspaceIndex As Integer) As Boolean
        Dim oldpath_trimed As String
        Dim newpath_trimed As String

        If SQL_PlausibilityCheck(OldPathFile, DriveNumber) = False Then Return False
        If SQL_PlausibilityCheck(NewPathFile, DriveNumber) = False Then Return False

        'container
        Dim o As String = SQL_SqlReadyFileName_ReplaceAndEscape(OldPathFile)
        newpath_trimed = SQL_SqlReadyFileName_ReplaceAndEscape(NewPathFile)

        oldpath_trimed = SQL_SqlReadyFileName_ReplaceAndEscape(OldPathFile)
        newpath_trimed = SQL_SqlReadyFileName_ReplaceAndEscape(NewPathFile)
        ' newparent is the directory part of the new path, with backslashes from GetDirectoryName
        ' turned back into forward slashes. Example: new path "a/c" gives "a", which becomes the
        ' file_path of the renamed folder's own row.
        Dim newparent_trimed As String = SQL_SqlReadyFileName_ReplaceOnly(IO.Path.GetDirectoryName(newpath_trimed))

        Dim root = WS_SFTP_Root(WorkspaceIndex)

        Dim res As Boolean

        ' Replaces the leading old path in every row in or below the old folder. Example: old
        ' "a/b", new "a/c" turns file_path "a/b/x" into "a/c" + "/x" = "a/c/x". TRIM(LEADING ...)
        ' strips repeated leading copies of @oldpath, not only the first. The folder's own row
        ' gets the parent of the new path as file_path.
        Dim SQLcmd As String = "update " & root & " set "
        SQLcmd &= " file_path = IF(file_pathname = @oldpath, @newparent, CONCAT(@newpath,  TRIM(LEADING @oldpath FROM file_path) )) , "
        SQLcmd &= " file_pathname = CONCAT(@newpath,  TRIM(LEADING @oldpath FROM file_pathname) ), "
        ' MySQL evaluates single-table UPDATE assignments left to right. The IF in file_path
        ' therefore still sees the old file_pathname, while this md5 already uses the new one.
        ' Reordering these three assignments would break both.
        SQLcmd &= " ihelp_filepathnamesrvnr = upper(md5(concat(servernr,file_pathname) )) "
        ' The first condition covers rows below the folder at any depth, the second its direct
        ' entries and the third the folder's own row. Appending "/%" keeps a sibling such as
        ' "a/bc" out when "a/b" is renamed.
        SQLcmd &= " where (file_path like @oldpathlike OR file_path = @oldpath OR file_pathname = @oldpath)"
        SQLcmd &= " and servernr=" & DriveNumber

        res = SQL_Handler_non_query(SQLcmd, DriveNumber, WorkspaceIndex,
                                    SQL_Parameter("@newpath", newpath_trimed),
                                    SQL_Parameter("@newparent", newparent_trimed),
                                    SQL_Parameter("@oldpath", oldpath_trimed),
                                    SQL_Parameter("@oldpathlike", oldpath_trimed & "/%"))
        Return res
    End Function
#End Region 'DirectoryRename

#Region "DirectoryMove"
    ''' <summary>
    ''' Moves a folder under a new parent by replacing the old folder's parent prefix with
    ''' NewPathFile in file_path and file_pathname of every row whose file_path is the folder or
    ''' lies below it. The hash is recomputed in SQL as in DirectoryRename. NewPathFile is the
    ''' destination parent, not the full new folder path: moving "a/b" to "c" turns "a/b/x.txt" into
    ''' "c" + "/b/x.txt" = "c/b/x.txt". An empty NewPathFile means the root. Returns True whenever
    ''' the UPDATE ran.
    ''' </summary>
    Public Function FileAccessController_SQL_DirectoryMove(DriveNumber As Integer, OldPathFile As String, NewPathFile As String, WorkspaceIndex As Integer) As Boolean
        Dim FileOrFoldername As String
        Dim Newpath_trimed As String
        Dim Oldpath_trimed As String
        Dim oldpath_notrimed As String

        If SQL_PlausibilityCheck(OldPathFile, DriveNumber) = False Then Return False
        oldpath_notrimed = SQL_SqlReadyFileName_ReplaceOnly(OldPathFile)
        Newpath_trimed = SQL_SqlReadyFileName_ReplaceOnly(NewPathFile)
        FileOrFoldername = New IO.DirectoryInfo(oldpath_notrimed).Name
        ' GetDirectoryName gives the old parent, e.g. "a" for "a/b", and that is the prefix
        ' TRIM(LEADING ...) removes.
        Oldpath_trimed = IO.Path.GetDirectoryName(oldpath_notrimed)

        FileOrFoldername = SQL_SqlReadyFileName_ReplaceOnly(FileOrFoldername)
        Oldpath_trimed = SQL_SqlReadyFileName_ReplaceOnly(Oldpath_trimed)

        Dim root = WS_SFTP_Root(WorkspaceIndex)

        Dim res As Boolean
        ' When moving to the root, the separator has to be removed together with the prefix. The
        ' old parent "a/" is stripped from "a/b/x", leaving "b/x", and CONCAT with "" stores
        ' "b/x".
        If Trim(Newpath_trimed) = String.Empty Then
            Oldpath_trimed &= "/"
        End If
        ' When moving from the root, the old parent is empty and nothing is stripped, so the
        ' separator goes onto the new path instead. "b/x" under the new parent "c" becomes "c/" +
        ' "b/x" = "c/b/x".
        If Trim(Oldpath_trimed) = String.Empty Then
            Newpath_trimed &= "/"
        End If

        Dim SQLcmd As String = "update " & root & " set "
        SQLcmd &= " file_path = CONCAT(@newpath,  TRIM(LEADING @oldpath FROM file_path) ) , "
        SQLcmd &= " file_pathname = CONCAT(@newpath,  TRIM(LEADING @oldpath FROM file_pathname) ), "
        ' As in DirectoryRename, left-to-right evaluation makes this md5 use the already updated
        ' file_pathname.
        SQLcmd &= " ihelp_filepathnamesrvnr = upper(md5(concat(servernr,file_pathname) )) "
        ' Selects rows by file_path against the full old folder path: direct entries (= "a/b") and
        ' anything deeper (LIKE "a/b/%").
        SQLcmd &= " where (file_path like @oldfulllike OR file_path = @oldfull)"
        SQLcmd &= " and servernr=" & DriveNumber

        res = SQL_Handler_non_query(SQLcmd, DriveNumber, WorkspaceIndex,
                                    SQL_Parameter("@newpath", Newpath_trimed),
                                    SQL_Parameter("@oldpath", Oldpath_trimed),
                                    SQL_Parameter("@oldfull", oldpath_notrimed),
                                    SQL_Parameter("@oldfulllike", oldpath_notrimed & "/%"))
        Return res
    End Function
#End Region 'DirectoryMove

#Region "DirectoryDelete"
    ''' <summary>
    ''' Deletes rows on the drive by their file_path. With recursive it removes rows directly in the
    ''' folder and at any depth below it; without recursive it removes only rows directly in it.
    ''' Rows are matched by file_path alone, so a row whose file_pathname equals PathFile, and whose
    ''' file_path is therefore the parent, falls outside both conditions. Returns True whenever the
    ''' DELETE ran.
    ''' </summary>
    Public Function FileAccessController_SQL_DirectoryDelete(DriveNumber As Integer, PathFile As String, recursive As Boolean, WorkspaceIndex As Integer) As Boolean
        Dim rd As MySql.Data.MySqlClient.MySqlDataReader = Nothing

        If SQL_PlausibilityCheck(PathFile, DriveNumber) = False Then Return False

        PathFile = SQL_SqlReadyFileName_ReplaceOnly(PathFile)

        Dim root = WS_SFTP_Root(WorkspaceIndex)

        Dim res As Boolean
        Dim SQLcmd As String


        If recursive Then
            SQLcmd = "delete from " & root & " where (file_path like @pathlike OR file_path = @path)"
        Else
            SQLcmd = "delete from " & root & " where file_path = @path"
        End If
        SQLcmd &= " and servernr=" & DriveNumber
        res = SQL_Handler_non_query(SQLcmd, DriveNumber, WorkspaceIndex,
                                    SQL_Parameter("@path", PathFile),
                                    SQL_Parameter("@pathlike", PathFile & "/%"))
        Return res
    End Function
#End Region 'DirectoryDelete

#Region "DirectoryGetFiles"
    ''' <summary>
    ''' Lists stored file_pathname values, relative and with forward slashes, that match the pattern
    ''' and folder on the drive. One of three pattern shapes and one of two folder filters are
    ''' combined into one SELECT. The array is empty, never Nothing, when nothing matches and when
    ''' the query fails.
    ''' </summary>
    Public Function FileAccessController_SQL_DirectoryGetFiles(DriveNumber As Integer, relPath As String, SearchPattern As String, SearchOption As System.IO.SearchOption, WorkspaceIndex As Integer) As String()
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim ResultList As New List(Of String)
        Dim Result() As String = Nothing
        Dim Path_trimed As String 'for fileexist, path = forbidden chars replaced

        Dim rd As MySql.Data.MySqlClient.MySqlDataReader = Nothing

        ResultList.Clear()

        Path_trimed = SQL_SqlReadyFileName_ReplaceAndEscape(relPath)

        SearchPattern = SQL_SqlReadySearch_Replace(SearchPattern)

        Dim root = WS_SFTP_Root(WorkspaceIndex)

        Dim res As Boolean
        Dim SQLcmd As String
        Dim pathname_value As String
        Dim path_value As String
        ' Example: relPath "docs", pattern "*.txt" and TopDirectoryOnly give file_pathname LIKE
        ' "docs/%.txt" AND file_path = "docs". With an empty pattern the path itself must equal a
        ' stored file_pathname, so only rows for that exact path come back.
        If SearchPattern = String.Empty Then
            SQLcmd = "select file_pathname from " & root & " where file_pathname = @pathname"
            pathname_value = Path_trimed
        ElseIf Path_trimed = String.Empty Then
            SQLcmd = "select file_pathname from " & root & " where file_pathname like @pathname"
            pathname_value = Path_trimed & SearchPattern
        Else
            SQLcmd = "select file_pathname from " & root & " where file_pathname like @pathname"
            pathname_value = Path_trimed & "/" & SearchPattern
        End If
        ' AllDirectories accepts the folder itself and every deeper folder, and at the root "%"
        ' matches every file_path. TopDirectoryOnly requires file_path to equal the folder, with
        ' "" standing for the root.
        If SearchOption = SearchOption.AllDirectories Then
            SQLcmd &= " AND (file_path like @path OR file_path = @pathexact)"
            If Path_trimed = String.Empty Then
                path_value = Path_trimed & "%" 'if path is empty and searchoption : all sql expression file_path like'%' 
            Else
                path_value = Path_trimed & "/%"
            End If
        Else
            SQLcmd &= " AND file_path = @path"
            path_value = Path_trimed
        End If
        SQLcmd &= " AND servernr =" & DriveNumber

        res = SQL_Handler_query(SQLcmd, DriveNumber, WorkspaceIndex, rd, conn,
                                SQL_Parameter("@pathname", pathname_value),
                                SQL_Parameter("@path", path_value),
                                SQL_Parameter("@pathexact", Path_trimed))
        Try
            If res = True Then
                Do While rd.Read()
                    ResultList.Add(rd.Item("file_pathname"))
                Loop
            End If
        Catch ex As Exception
            res = False
        Finally
            If IsNothing(rd) = False Then
                rd.Close()
            End If
            conn.Close()
        End Try
        ' This runs even after a failure, so rows read before an exception are still returned.
        Result = ResultList.ToArray
        Return Result
    End Function

    ''' <summary>
    ''' Returns full local folder paths built from the stored relative file_path values and the
    ''' drive's CaltaTorDirectory. The result is Nothing when the query fails and an empty array when
    ''' no rows match.
    ''' </summary>
    Public Function FileAccessController_SQL_DirectoryGetDirectories(DriveNumber As Integer, PathFile As String, SearchPattern As String, SearchOption As System.IO.SearchOption, ByRef ErrorSet As Boolean, WorkspaceIndex As Integer) As String()

        Dim conn As New MySql.Data.MySqlClient.MySqlConnection

        Dim ResultList As New List(Of String)
        Dim Result() As String = Nothing
        Dim Path_trimed As String
        Dim Path_keystring As String = ""
        Dim formattedstring As String
        Dim rdpath As String
        Dim rdpath_part_startindex As Long
        Dim rdpath_part_nextslash As Long

        Dim rd As MySql.Data.MySqlClient.MySqlDataReader = Nothing

        ResultList.Clear()
        Path_trimed = SQL_SqlReadyFileName_ReplaceAndEscape(PathFile)

        Dim root = WS_SFTP_Root(WorkspaceIndex)
        SearchPattern = SQL_SqlReadySearch_Replace(SearchPattern)
        Dim res As Boolean
        Dim SQLcmd As String
        Dim path_value As String
        ' Without a pattern only the folder itself is queried, and its file_path comes back if any
        ' row lies directly in it. With a pattern the folder gets exactly one trailing slash:
        ' "docs" with "*" gives LIKE "docs/%", which matches the file_path of every folder below
        ' docs at any depth. At the root the pattern is used alone.
        If SearchPattern = String.Empty Then
            SQLcmd = "select distinct(file_path) from " & root & " where file_path = @path"
            path_value = Path_trimed
        Else
            If Path_trimed <> String.Empty Then
                If Right(Path_trimed, 1) <> "/" Then
                    Path_keystring = Path_trimed & "/"
                Else
                    Path_keystring = Path_trimed
                End If
            End If
            If Path_keystring = String.Empty Then
                SQLcmd = "select distinct(file_path) from " & root & " where file_path like @path"
                path_value = SearchPattern
            Else
                SQLcmd = "select distinct(file_path) from " & root & " where file_path like @path"
                path_value = Path_keystring & SearchPattern
            End If
        End If

        SQLcmd &= " AND servernr =" & DriveNumber
        res = SQL_Handler_query(SQLcmd, DriveNumber, WorkspaceIndex, rd, conn, SQL_Parameter("@path", path_value))
        Try
            If res = True Then
                Do While rd.Read()
                    rdpath = Trim(rd.Item("file_path")) 'alle Pfade
                    ' With TopDirectoryOnly each file_path is cut back to the first segment after
                    ' the searched folder, so deep paths collapse into their top-level subfolder.
                    ' The Contains check below then drops the repeats.
                    If SearchOption = SearchOption.TopDirectoryOnly Then
                        rdpath_part_startindex = InStr(1, rdpath, Path_trimed)
                        ' Example: folder "a" and file_path "a/b/c": InStr gives 1, start = 1 + 1
                        ' + 1 = 3, the next slash is at 4, and Left(..., 3) leaves "a/b". At the
                        ' root InStr of "" returns 1 and start becomes 2, so "b/c" becomes "b". A
                        ' path without a further slash, such as "a/b", stays whole because the
                        ' slash search returns 0.
                        rdpath_part_startindex = rdpath_part_startindex + Path_trimed.Length + 1 'suchindex +suchbereich + den letzten Slash
                        rdpath_part_nextslash = InStr(rdpath_part_startindex, rdpath, "/", CompareMethod.Text) 'nächster slash
                        If rdpath_part_nextslash >= rdpath_part_startindex Then
                            rdpath = Left(rdpath, rdpath_part_nextslash - 1)
                        End If
                    End If
                    rdpath = Replace(rdpath, "/", "\")

                    ' Turns the relative path into a local one: "a/b" becomes "\a\b" and is
                    ' combined with the drive's directory variable. A drive outside 1..3 blanks
                    ' both parts before SmartPathCombine.
                    If rdpath <> String.Empty Then
                        rdpath = "\" & rdpath
                        Select Case DriveNumber
                            Case 1
                                formattedstring = CaltaTorDirectory1
                            Case 2
                                formattedstring = CaltaTorDirectory2
                            Case 3
                                formattedstring = CaltaTorDirectory3
                            Case Else
                                formattedstring = ""
                                rdpath = ""
                        End Select

                        rdpath = SmartPathCombine(formattedstring, rdpath)
                        ' String equality here is ordinal, so paths differing only in case are
                        ' both kept.
                        If Not ResultList.Contains(rdpath) Then
                            ResultList.Add(rdpath)
                        End If
                    End If
                Loop
                ' An exception while reading skips this assignment, so rows collected before it
                ' are discarded and Nothing is returned.
                Result = ResultList.ToArray
            End If
        Catch ex As Exception
            res = False
        Finally
            If IsNothing(rd) = False Then
                rd.Close()
            End If
            conn.Close()
        End Try

        Return Result
    End Function
#End Region 'DirectoryGetFiles

#Region "FileMove"
    Public Function FileAccessController_SQL_FileMove(DriveNumber As Integer, OldPathFile As String, NewPathFile As String, WorkspaceIndex As Integer) As Boolean
        ' A file move is the same single-row update as a rename, because FileRename writes the
        ' destination's directory part into file_path.
        Dim ret As Boolean = FileAccessController_SQL_FileRename(DriveNumber, OldPathFile, NewPathFile, WorkspaceIndex)
        Return ret
    End Function
#End Region 'FileMove

#Region "FileWrite"
    ''' <summary>
    ''' Writes a text file by uploading it with overwrite enabled. Both paths are checked here and
    ''' again inside FileUpload.
    ''' </summary>
    Function FileAccessController_SQL_TextFileWrite(DriveNumber As Integer, LocalPathFile As String, RemotePathFile As String, WorkspaceIndex As Integer) As Boolean
        If SQL_PlausibilityCheck(LocalPathFile, DriveNumber) = False Then Return False
        If SQL_PlausibilityCheck(RemotePathFile, DriveNumber) = False Then Return False
        Dim ret As Boolean = FileAccessController_SQL_FileUpload(DriveNumber, LocalPathFile, RemotePathFile, WorkspaceIndex, True)
        Return ret
    End Function

    ''' <summary>
    ''' Sends one chunk over the caller's open connection and leaves that connection open. Chunk 1
    ''' inserts the complete row with the size and content of that chunk. Later chunks find the row
    ''' by servernr and the unformatted hash of RemotePathFile, append to file_content with CONCAT
    ''' and add the chunk length to file_size_byte. Chunks must therefore arrive in order for the
    ''' same RemotePathFile, and chunk 1 must have succeeded. FileLen carries the chunk's byte
    ''' count, not the file's. Returns True, or False on any exception.
    ''' </summary>
    Private Function SQL_FileUpload_Chunk(DriveNumber As Integer, LocalPathFile As String, RemotePathFile As String, WorkspaceIndex As Integer, overwrite_ifexist As Boolean, FileLen As Long, Chunk_nr As Integer, filebuffer() As Byte, ByRef KBytePerSec As Double, ByRef conn As MySql.Data.MySqlClient.MySqlConnection)
        Dim command As New MySql.Data.MySqlClient.MySqlCommand
        Dim filename As String
        Dim dirnamepathfile As String
        Dim hash_notformatted As String
        Dim watch As New Stopwatch

        Try
            Dim Chunk_size As Long
            Dim elapsed_time As Long
            Dim query As String
            Dim stopwatchReadfileSQL As Stopwatch
            Try
                command.Connection = conn

                dirnamepathfile = IO.Path.GetDirectoryName(RemotePathFile)
                If IsNothing(dirnamepathfile) Then
                    dirnamepathfile = String.Empty
                End If
                filename = IO.Path.GetFileName(RemotePathFile)
                ' Same hash as FileExists and the later chunks compute, taken from the raw path
                ' before normalization.
                hash_notformatted = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(DriveNumber, RemotePathFile)

                RemotePathFile = SQL_SqlReadyFileName_ReplaceOnly(RemotePathFile)
                dirnamepathfile = SQL_SqlReadyFileName_ReplaceOnly(dirnamepathfile)
                filename = SQL_SqlReadyFileName_ReplaceOnly(filename)

                Chunk_size = FileLen

                stopwatchReadfileSQL = Stopwatch.StartNew()

                If Chunk_nr = 1 Then
                    query = "Insert into workspaces." & WS_SFTP_Root(WorkspaceIndex) & " (workspaceid, file_name, file_path,file_pathname,file_size_Byte,file_content, servernr, ihelp_filepathnamesrvnr) VALUES (@workspaceid, @filename, @filepath,@filepathname,@filesize,@filecontent,@servernr,@ihelp_filepathnamesrvnr)"
                    command.CommandText = query

                    command.Parameters.AddWithValue("@workspaceid", WS_ID(WorkspaceIndex))
                    command.Parameters.AddWithValue("@filename", filename)
                    command.Parameters.AddWithValue("@filepath", dirnamepathfile)
                    command.Parameters.AddWithValue("@filepathname", RemotePathFile)
                    command.Parameters.AddWithValue("@filesize", FileLen)
                    command.Parameters.AddWithValue("@filecontent", filebuffer)
                    command.Parameters.AddWithValue("@servernr", DriveNumber)
                    command.Parameters.AddWithValue("@ihelp_filepathnamesrvnr", hash_notformatted)
                    command.ExecuteNonQuery()
                    SQL_FileUpload_Chunk = True
                Else
                    ' The WHERE uses the hash value chunk 1 inserted, so the append lands on that
                    ' row. If no row has that hash, the UPDATE changes nothing and still counts as
                    ' success.
                    query = "update workspaces." & WS_SFTP_Root(WorkspaceIndex) & " set file_content = CONCAT(file_content, @filecontent ), file_size_byte = file_size_byte + @chunk_size where servernr = " & DriveNumber & " and ihelp_filepathnamesrvnr = '" & hash_notformatted & "'"
                    command.CommandText = query
                    command.Parameters.AddWithValue("@filecontent", filebuffer)
                    command.Parameters.AddWithValue("@chunk_size", FileLen)
                    command.ExecuteNonQuery()
                    SQL_FileUpload_Chunk = True
                End If

                stopwatchReadfileSQL.Stop()
                ' elapsed_time holds whole milliseconds, and the speed below divides it by 1024.
                ' Example: 262144 bytes in 256 ms gives 262144 / 0.25 / 1024 = 1024. At 0 ms the
                ' Double division yields infinity instead of throwing.
                elapsed_time = stopwatchReadfileSQL.Elapsed.TotalMilliseconds

                'Calculating KBytePerSec
                KBytePerSec = (((Chunk_size * 1) / (elapsed_time / 1024)) / 1024)

            Catch ex As Exception
                SQL_FileUpload_Chunk = False
            End Try

        Finally
            command.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Uploads a local file as one row in chunks of 262144 bytes over a single connection,
    ''' reporting speed and progress to the information panel after each chunk. An existing row
    ''' blocks the upload unless overwrite_ifexist is set, in which case that row is deleted first.
    ''' Any error from the existence check aborts. A zero-length file never enters the loop, so the
    ''' method returns True without writing a row. A failed or interrupted transfer returns False
    ''' and removes what was written.
    ''' </summary>
    Public Function FileAccessController_SQL_FileUpload(DriveNumber As Integer, LocalPathFile As String, RemotePathFile As String, WorkspaceIndex As Integer, overwrite_ifexist As Boolean) As Boolean
        Dim file_exists As Boolean
        Dim errorflag As Boolean
        Dim readedbytes As Long
        Dim nr_chunk As Integer
        Dim maxbuffer As Long = 262144 ' 256 KB / kilobyte = 1024 ;  256 KB = 262 144 bytes
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim starttransfer As Boolean
        Dim bufferdata() As Byte
        Dim buffersize As Long
        Dim KBytePerSec As Double
        Dim FileLen As Long
        Dim readfilebuffer As Long
        Dim counter As Long
        Dim Progresspercentage As Double

        If SQL_PlausibilityCheck(LocalPathFile, DriveNumber) = False Then Return False
        If SQL_PlausibilityCheck(RemotePathFile, DriveNumber) = False Then Return False

        file_exists = FileAccessController_SQL_FileExists(DriveNumber, RemotePathFile, WorkspaceIndex, errorflag)
        If file_exists = True Then
            If errorflag = True Then
                Return False
            End If
            If overwrite_ifexist = True Then
                FileAccessController_SQL_FileDelete(DriveNumber, RemotePathFile, WorkspaceIndex)
            Else
                Return False
            End If
        End If
        If errorflag = True Then
            Return False
        End If

        Dim conn_ret As Boolean
        conn_ret = SQL_Handler_getConnection(DriveNumber, WorkspaceIndex, conn)
        If conn_ret = False Then
            Return False
        End If

        Try
            Using FileStreamer As New System.IO.FileStream(LocalPathFile, IO.FileMode.Open, IO.FileAccess.Read)
                buffersize = maxbuffer - 1
                ' ReDim takes the upper bound, so maxbuffer - 1 gives exactly maxbuffer bytes.
                ReDim bufferdata(buffersize)
                Using binreader As New IO.BinaryReader(FileStreamer)

                    nr_chunk = 0
                    starttransfer = True
                    counter = 0
                    FileLen = FileStreamer.Length
                    readfilebuffer = 0
                    ' The loop ends at end of file, or as soon as a chunk fails or the user
                    ' interrupts.
                    Do While FileStreamer.Position < FileStreamer.Length And starttransfer = True
                        readedbytes = binreader.Read(bufferdata, 0, maxbuffer)
                        ' Shrinks the buffer to the bytes actually read so the last chunk sends no
                        ' leftover bytes. A 600000-byte file goes out as 262144, 262144 and 75712
                        ' bytes.
                        If readedbytes < maxbuffer Then
                            ReDim Preserve bufferdata(readedbytes - 1)
                        End If
                        'write chunk to sql, rets starttransfer
                        counter = counter + readedbytes

                        readfilebuffer = readfilebuffer + readedbytes
                        ' Counting starts at 1 before the call, so the first chunk takes the
                        ' INSERT path in SQL_FileUpload_Chunk.
                        nr_chunk += 1
                        starttransfer = SQL_FileUpload_Chunk(DriveNumber, LocalPathFile, RemotePathFile, WorkspaceIndex, overwrite_ifexist, readedbytes, nr_chunk, bufferdata, KBytePerSec, conn)

                        'calculating Progresspercentage, update view
                        Progresspercentage = ((counter / FileLen) * 100)
                        ' Example: after the first chunk of a 600000-byte file, 262144 / 600000 *
                        ' 100 is about 43.7 percent.
                        Form_InformationPanel.UpdateBigPanelServer(KBytePerSec, Progresspercentage, DriveNumber)
                        Application.DoEvents() 'if deactivated,claimed CPU from other threads or whole form
                        ' The flag is checked once per chunk, so a stop request takes effect after
                        ' the current chunk has been written.
                        If GlobalInterrupt = True Then
                            starttransfer = False
                        End If
                    Loop
                    binreader.Dispose()
                    binreader.Close()
                End Using
                FileStreamer.Close()
            End Using

        Catch ex As Exception
            starttransfer = False
            Return False
        Finally
            ' Finally also runs after the Return False in the Catch, so the connection is closed
            ' and the partial row removed on every exit path.
            conn.Close()
            ' A failed or interrupted upload removes the partly written row again.
            If starttransfer = False And nr_chunk > 0 Then
                FileAccessController_SQL_FileDelete(DriveNumber, RemotePathFile, WorkspaceIndex)
            End If
        End Try
        ' True only when the loop ran to the end without a failed chunk or an interrupt, or never
        ' ran for an empty file.
        Return starttransfer

    End Function

    ''' <summary>
    ''' Single-insert variant: reads the whole local file into memory and writes it with one INSERT,
    ''' so the file must fit into one byte array. Existence handling matches FileUpload: an error
    ''' aborts, and an existing row is deleted only when overwrite_ifexist is set. A local read
    ''' failure returns before any connection is opened.
    ''' </summary>
    Public Function FileAccessController_SQL_FileUploadSmallFiles(DriveNumber As Integer, LocalPathFile As String, RemotePathFile As String, WorkspaceIndex As Integer, overwrite_ifexist As Boolean) As Boolean
        Dim file_exists As Boolean
        Dim errorflag As Boolean
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim command As New MySql.Data.MySqlClient.MySqlCommand
        Dim filename As String
        Dim dirnamepathfile As String
        Dim hash_notformatted As String
        Dim filecontent() As Byte
        Dim filelen As Long

        If SQL_PlausibilityCheck(LocalPathFile, DriveNumber) = False Then Return False
        If SQL_PlausibilityCheck(RemotePathFile, DriveNumber) = False Then Return False

        file_exists = FileAccessController_SQL_FileExists(DriveNumber, RemotePathFile, WorkspaceIndex, errorflag)
        If file_exists = True Then
            If errorflag = True Then
                Return False
            End If
            If overwrite_ifexist = True Then
                FileAccessController_SQL_FileDelete(DriveNumber, RemotePathFile, WorkspaceIndex)
            Else
                Return False
            End If
        End If
        If errorflag = True Then
            Return False
        End If

        'read file from disk
        Try
            Using myfilestream As New IO.FileStream(LocalPathFile, IO.FileMode.Open, IO.FileAccess.Read)
                ' ReDim with Length - 1 gives Length bytes; an empty file yields an empty array
                ' and a row of size zero.
                ReDim filecontent(myfilestream.Length - 1)
                Using binreadstream As New IO.BinaryReader(myfilestream)
                    binreadstream.Read(filecontent, 0, myfilestream.Length)
                    filelen = myfilestream.Length
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try


        Dim conn_ret As Boolean
        conn_ret = SQL_Handler_getConnection(DriveNumber, WorkspaceIndex, conn)
        If conn_ret = False Then
            Return False
        End If

        Try
            command.Connection = conn

            ' Same path splitting and hashing as SQL_FileUpload_Chunk, so rows from either upload
            ' method are found the same way.
            dirnamepathfile = IO.Path.GetDirectoryName(RemotePathFile)
            If IsNothing(dirnamepathfile) Then
                dirnamepathfile = String.Empty
            End If
            filename = IO.Path.GetFileName(RemotePathFile)
            hash_notformatted = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(DriveNumber, RemotePathFile)

            RemotePathFile = SQL_SqlReadyFileName_ReplaceOnly(RemotePathFile)
            dirnamepathfile = SQL_SqlReadyFileName_ReplaceOnly(dirnamepathfile)
            filename = SQL_SqlReadyFileName_ReplaceOnly(filename)
            Dim query As String
            query = "Insert into workspaces." & WS_SFTP_Root(WorkspaceIndex) & " (workspaceid, file_name, file_path,file_pathname,file_size_Byte,file_content, servernr, ihelp_filepathnamesrvnr) VALUES (@workspaceid, @filename, @filepath,@filepathname,@filesize,@filecontent,@servernr,@ihelp_filepathnamesrvnr)"
            command.CommandText = query

            command.Parameters.AddWithValue("@workspaceid", WS_ID(WorkspaceIndex))
            command.Parameters.AddWithValue("@filename", filename)
            command.Parameters.AddWithValue("@filepath", dirnamepathfile)
            command.Parameters.AddWithValue("@filepathname", RemotePathFile)
            command.Parameters.AddWithValue("@filesize", filelen)
            command.Parameters.AddWithValue("@filecontent", filecontent)
            command.Parameters.AddWithValue("@servernr", DriveNumber)
            command.Parameters.AddWithValue("@ihelp_filepathnamesrvnr", hash_notformatted)

            command.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            Dim i As Integer = 1
            Return False
        Finally
            command.Dispose()
            conn.Close()
        End Try
    End Function

    'obselete
    Function _outoforder_FileAccessController_SQL_FileWrite(DriveNumber As Integer, LocalPathFile As String, RemotePathFile As String, WorkspaceIndex As Integer) As Boolean
        ' Returns False without touching the database.
        Return False
    End Function

    ''' <summary>
    ''' Appends to a local file directly through System.IO; no SQL is run.
    ''' </summary>
    Public Sub _outoforder_FileAccessController_SQL_TextFileAppend(PathFile As String, Text As String)
        System.IO.File.AppendAllText(PathFile, Text)
    End Sub

#End Region 'FileWrite

#Region "FileReader"
    Function _outoforder_FileAccessController_SQL_TextFileReader(DriveNumber As Integer, LocalPathFile As String, RemoteSFTPPathFile As String, WorkspaceIndex As Integer) As Boolean
        ' Returns False without touching the database.
        Return False
    End Function

    Function _outoforder_FileAccessController_SQL_FileReader(DriveNumber As Integer, PathFile As String, WorkspaceIndex As Integer) As Boolean
        ' Returns False without touching the database.
        Return False
    End Function
#End Region 'FileReader

#Region "FileDownload"
    ''' <summary>
    ''' Writes the stored bytes of one row to LocalPathFile, creating or overwriting it; the row
    ''' must match file_pathname and one of the two hash forms. The returned string is "True" after
    ''' a successful query, even when no row matched and no file was written. It is "False" when a
    ''' path check or the connection fails, and "-1" when the query or the local write throws.
    ''' </summary>
    Public Function FileAccessController_SQL_FileDownload(DriveNumber As Integer, LocalPathFile As String,
                                                 RemoteRelPathFile As String, WorkspaceIndex As Integer) As String
        Dim command As New MySql.Data.MySqlClient.MySqlCommand
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim filename As String
        Dim rdbuffer As MySql.Data.MySqlClient.MySqlDataReader = Nothing
        Dim filebuffer() As Byte
        Dim ret_str As String = String.Empty
        Dim index As Integer = 0
        Dim hash_formatted As String
        Dim hash_notformatted As String

        If SQL_PlausibilityCheck(LocalPathFile, DriveNumber) = False Then Return False
        If SQL_PlausibilityCheck(RemoteRelPathFile, DriveNumber) = False Then Return False


        hash_formatted = Code_SyncMySQL.SyncMySQL.T_SQL_md5_formatted(DriveNumber, RemoteRelPathFile)
        hash_notformatted = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(DriveNumber, RemoteRelPathFile)
        RemoteRelPathFile = SQL_SqlReadyFileName_ReplaceOnly(RemoteRelPathFile)

        'create connection to sqlserver
        ret_str = SQL_Handler_getConnection(DriveNumber, WorkspaceIndex, conn)
        ' The Boolean from the connection was stored as the string "True" or "False", and
        ' comparing it with False converts it back.
        If ret_str = False Then
            Return False
        End If

        Try
            filename = LocalPathFile
            Dim query As String
            query = "SELECT file_content FROM " & WS_SFTP_Root(WorkspaceIndex) & " WHERE file_pathname=@pathname and servernr = " & DriveNumber & " AND (ihelp_filepathnamesrvnr ='" & hash_formatted & "' OR ihelp_filepathnamesrvnr ='" & hash_notformatted & "')"
            command.CommandText = query
            command.Parameters.Add(SQL_Parameter("@pathname", RemoteRelPathFile))
            command.Connection = conn
            rdbuffer = command.ExecuteReader()

            If (rdbuffer.Read()) Then

                ' GetBytes with a Nothing buffer returns the column's total length, which sizes
                ' the array exactly; the second call copies the bytes. Example: 5 stored bytes
                ' give filebuffer(4), five elements.
                ReDim filebuffer(rdbuffer.GetBytes(index, 0, Nothing, 0, Int32.MaxValue) - 1)
                rdbuffer.GetBytes(index, 0, filebuffer, 0, filebuffer.Length)
                Using mywritestream As New IO.FileStream(filename, IO.FileMode.Create, IO.FileAccess.Write)
                    mywritestream.Write(filebuffer, 0, filebuffer.Length)
                End Using
            End If
            rdbuffer.Close()
        Catch ex As Exception
            ret_str = "-1"
        Finally
            conn.Close()
        End Try
        Return ret_str
    End Function
#End Region 'FileDownload

#Region "FileCopyMoveRename"
    ''' <summary>
    ''' Renames a single file row. The row must match the normalized source file_pathname and one of
    ''' the source hash forms, and its name, folder, full path and hash are replaced with values
    ''' from the destination. Hashes come from the raw paths before normalization, while
    ''' SQL_PlausibilityCheck runs only on the normalized paths, so a path such as "**" that ends up
    ''' empty is rejected. True means the UPDATE ran, even if no row matched.
    ''' </summary>
    Public Function FileAccessController_SQL_FileRename(drivenumber As Integer, SourcePathFile As String, DestinationPathFile As String, WorkspaceIndex As Integer) As Boolean
        Dim dir_path As String
        Dim file_name As String
        Dim hash_notformatted As String
        Dim hash_formatted As String
        Dim hash_notformatted_old As String
        Dim rdbuffer As MySql.Data.MySqlClient.MySqlDataReader = Nothing

        hash_notformatted = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(drivenumber, DestinationPathFile)
        hash_formatted = Code_SyncMySQL.SyncMySQL.T_SQL_md5_formatted(drivenumber, SourcePathFile)
        hash_notformatted_old = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(drivenumber, SourcePathFile)


        file_name = IO.Path.GetFileName(DestinationPathFile)
        ' GetDirectoryName may return backslashes or Nothing, and ReplaceOnly turns these into
        ' forward slashes or "". Example: "a/b/c.txt" gives file_name "c.txt" and file_path "a/b".
        dir_path = IO.Path.GetDirectoryName(DestinationPathFile)
        file_name = SQL_SqlReadyFileName_ReplaceOnly(file_name)
        dir_path = SQL_SqlReadyFileName_ReplaceOnly(dir_path)
        DestinationPathFile = SQL_SqlReadyFileName_ReplaceOnly(DestinationPathFile)
        SourcePathFile = SQL_SqlReadyFileName_ReplaceOnly(SourcePathFile)

        If SQL_PlausibilityCheck(DestinationPathFile, drivenumber) = False Then Return False
        If SQL_PlausibilityCheck(SourcePathFile, drivenumber) = False Then Return False

        Dim res As Boolean
        Dim root = WS_SFTP_Root(WorkspaceIndex)
        Dim SQLcmd As String = "update " & root
        SQLcmd &= " set file_name =@filename, "
        SQLcmd &= " file_path = @filepath, "
        SQLcmd &= " file_pathname =@newpathname, "
        SQLcmd &= " ihelp_filepathnamesrvnr ='" & hash_notformatted & "' "
        SQLcmd &= " where file_pathname = @oldpathname and servernr =" & drivenumber
        SQLcmd &= " AND (ihelp_filepathnamesrvnr= '" & hash_formatted & "' OR ihelp_filepathnamesrvnr= '" & hash_notformatted_old & "')"
        res = SQL_Handler_non_query(SQLcmd, drivenumber, WorkspaceIndex,
                                    SQL_Parameter("@filename", file_name),
                                    SQL_Parameter("@filepath", dir_path),
                                    SQL_Parameter("@newpathname", DestinationPathFile),
                                    SQL_Parameter("@oldpathname", SourcePathFile))
        Return res
    End Function

    ''' <summary>
    ''' Copies a file with INSERT ... SELECT. Each source row on the drive that matches one of the
    ''' source hash forms is duplicated with the destination name, folder, full path and hash.
    ''' workspaceid, size and content are copied on the server without passing through the client.
    ''' Unlike FileRename, the source file_pathname is not compared. When no row matches, nothing is
    ''' inserted and the method still returns True.
    ''' </summary>
    Public Function fileAccessController_SQL_Filecopy(drivenumber As Integer, SourcePathFile As String, DestinationPathFile As String, WorkspaceIndex As Integer) As Boolean
        Dim dir_path As String
        Dim file_name As String
        Dim hash_notformatted As String
        Dim hash_formatted As String
        Dim hash_notformatted_old As String
        Dim rdbuffer As MySql.Data.MySqlClient.MySqlDataReader = Nothing


        hash_notformatted = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(drivenumber, DestinationPathFile)
        hash_formatted = Code_SyncMySQL.SyncMySQL.T_SQL_md5_formatted(drivenumber, SourcePathFile)
        hash_notformatted_old = Code_SyncMySQL.SyncMySQL.T_SQL_md5_notformatted(drivenumber, SourcePathFile)

        file_name = IO.Path.GetFileName(DestinationPathFile)
        dir_path = IO.Path.GetDirectoryName(DestinationPathFile)
        file_name = SQL_SqlReadyFileName_ReplaceOnly(file_name)
        dir_path = SQL_SqlReadyFileName_ReplaceOnly(dir_path)
        DestinationPathFile = SQL_SqlReadyFileName_ReplaceOnly(DestinationPathFile)
        SourcePathFile = SQL_SqlReadyFileName_ReplaceOnly(SourcePathFile)

        If SQL_PlausibilityCheck(DestinationPathFile, drivenumber) = False Then Return False
        If SQL_PlausibilityCheck(SourcePathFile, drivenumber) = False Then Return False

        Dim res As Boolean
        Dim root = WS_SFTP_Root(WorkspaceIndex)
        Dim SQLcmd As String = "insert into " & root & " (workspaceid, servernr, file_size_byte, file_content, "
        SQLcmd &= "file_name, file_path, file_pathname, ihelp_filepathnamesrvnr ) "
        SQLcmd &= " select workspaceid, servernr, file_size_byte, file_content, "
        SQLcmd &= "@filename, "
        SQLcmd &= "@filepath, "
        SQLcmd &= "@newpathname, "
        SQLcmd &= "'" & hash_notformatted & "'"
        SQLcmd &= " from " & root
        SQLcmd &= " where servernr =" & drivenumber
        SQLcmd &= " AND (ihelp_filepathnamesrvnr= '" & hash_formatted & "' OR ihelp_filepathnamesrvnr= '" & hash_notformatted_old & "')"
        res = SQL_Handler_non_query(SQLcmd, drivenumber, WorkspaceIndex,
                                    SQL_Parameter("@filename", file_name),
                                    SQL_Parameter("@filepath", dir_path),
                                    SQL_Parameter("@newpathname", DestinationPathFile))
        Return res
    End Function

    'obsolete
    Function _outoforder_FileAccessController_SQL_FileMove(DriveNumber As Integer, SourcePathFile As String, DestinationPathFile As String, WorkspaceIndex As Integer) As Boolean
        ' Returns False without touching the database.
        Return False
    End Function
#End Region 'FileCopyMoveRename

#Region "FileSetInfo"
    Public Sub _outoforder_FileAccessController_SQL_FileSetTimes(PathFile As String, CreationTime As Date, LastWriteTime As Date, LastAccessTime As Date)
        ' Sets the three timestamps on a local file only; no SQL is run.
        System.IO.File.SetCreationTime(PathFile, CreationTime)
        System.IO.File.SetLastWriteTime(PathFile, LastWriteTime)
        System.IO.File.SetLastAccessTime(PathFile, LastAccessTime)
    End Sub
    Public Sub _outoforder_FileAccessController_SQL_FileSetAttributes_Hidden(PathFile As String)
        ' ORs Hidden into the existing attributes so the other flags are kept.
        System.IO.File.SetAttributes(PathFile, System.IO.File.GetAttributes(PathFile) Or IO.FileAttributes.Hidden)
    End Sub
    Public Function _outoforderFileAccessController_SQL_FileGetAttributes_Hidden(PathFile As String) As Boolean
        ' Reads the attribute from the local file system.
        If (System.IO.File.GetAttributes(PathFile) And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function _outoforder_FileAccessController_SQL_DirectoryGetAttributes_Hidden(PathFile As String) As Boolean
        Dim dirinfo As IO.DirectoryInfo
        ' Same Hidden test for a local folder.
        dirinfo = New IO.DirectoryInfo(PathFile)
        If (dirinfo.Attributes And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden Then
            Return True
        Else
            Return False
        End If

    End Function
#End Region 'FileSetInfo

#Region "FileConcat"
    Public Function _outoforder_FileAccessController_SQL_FileConcat(sourceFile As String, appendFile As String) As Boolean
        ' Returns False without touching the database.
        Return False
    End Function
#End Region 'FileConcat

#Region "PingServer"

    ''' <summary>
    ''' Tries to open a connection to each of the three drive servers of the workspace while the
    ''' main form shows the wait cursor. count_good receives how many succeeded (0 to 3), and the
    ''' result is True only when all three did.
    ''' </summary>
    Public Function SQL_PingAllServers(Workspace_Index As Integer, ByRef count_good As Integer) As Boolean
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim ErrorMsg As String = String.Empty
        Dim servercount As Integer = 0
        Form_CaltaTor.Cursor = Cursors.WaitCursor
        ' ErrorMsg receives the Boolean result as the string "True" or "False", and If converts it
        ' back to Boolean.
        ErrorMsg = SQL_PingOneServer(1, Workspace_Index)
        If ErrorMsg Then
            servercount = servercount + 1
        End If
        ErrorMsg = SQL_PingOneServer(2, Workspace_Index)
        If ErrorMsg Then
            servercount = servercount + 1
        End If
        ErrorMsg = SQL_PingOneServer(3, Workspace_Index)
        If ErrorMsg Then
            servercount = servercount + 1
        End If

        count_good = servercount
        Form_CaltaTor.Cursor = Cursors.Arrow
        If servercount = 3 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SQL_PingOneServer(servernr As Integer, Workspace_Index As Integer) As Boolean
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim conn_ret As Boolean = False
        ' Success only means a connection could be opened. It is closed right away, and any error
        ' from Close is ignored.
        conn_ret = SQL_Handler_getConnection(servernr, Workspace_Index, conn)
        Try
            conn.Close()
        Catch ex As Exception

        End Try
        Return conn_ret
    End Function
#End Region

#Region "SQL_Handler"

    ''' <summary>
    ''' opens the connection to a server of a workspace
    ''' </summary>
    ''' <returns>True if the connection is open</returns>
    Private Function SQL_Handler_getConnection(servernr As Integer, workspace_index As Integer, ByRef conn As MySql.Data.MySqlClient.MySqlConnection) As Boolean
        Dim x As New MySql.Data.MySqlClient.MySqlCommand
        Dim connstring As String
        Dim database As String
        Dim server As String
        Dim username As String
        Dim password As String
        Dim port As String
        Dim conn_ret As Boolean = False

        ' The database name is fixed, and the insert statements in this module qualify their table
        ' with the same name.
        database = "workspaces"

        ' Chooses the address, user, password and port of drive 1, 2 or 3 from the workspace's
        ' arrays. Any other number returns False and leaves conn unopened.
        Select Case servernr
            Case 1
                server = WS_sftp_Adress1(workspace_index)
                username = WS_sftp_UserName1(workspace_index)
                password = WS_sftp_Password1(workspace_index)
                port = WS_sftp_Port1(workspace_index)
            Case 2
                server = WS_sftp_Adress2(workspace_index)
                username = WS_sftp_UserName2(workspace_index)
                password = WS_sftp_Password2(workspace_index)
                port = WS_sftp_Port2(workspace_index)
            Case 3
                server = WS_sftp_Adress3(workspace_index)
                username = WS_sftp_UserName3(workspace_index)
                password = WS_sftp_Password3(workspace_index)
                port = WS_sftp_Port3(workspace_index)
            Case Else
                Return False
        End Select


        connstring = "server=" & server & ";" & "uid=" & username & ";" & "pwd=" & password & ";" &
         "database=" & database & "; port=" & port & ";"
        ' With pooling on, a caller's Close returns the connection to the pool rather than ending
        ' it, so the many short-lived connections here reuse sessions.
        connstring &= " UseCompression=True; Pooling=True;      "
        conn.ConnectionString = connstring
        Try
            ' Open failures are caught; the caller only sees False and must not run commands on
            ' conn then.
            conn.Open()
            conn_ret = True
        Catch ex As Exception
            conn_ret = False
        End Try

        Return conn_ret

    End Function
#End Region '"SQL_Handler"

#Region "SQL_Wrapper"
    ''' <summary>
    ''' Runs one statement on its own connection and closes it in every case. True means the
    ''' statement executed, whatever the number of affected rows. Exceptions are caught and reported
    ''' as False, so callers cannot tell a failed connection from a failed statement.
    ''' </summary>
    Private Function SQL_Handler_non_query(SQLcmd As String, servernr As Integer, workspace_index As Integer, ParamArray parameters() As MySql.Data.MySqlClient.MySqlParameter) As Boolean
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim command As New MySql.Data.MySqlClient.MySqlCommand
        Dim conn_ret As Boolean = False

        conn_ret = SQL_Handler_getConnection(servernr, workspace_index, conn)
        If conn_ret = False Then
            Return False
        End If

        Try
            Dim e As Integer
            command.Connection = conn
            command.CommandText = SQLcmd
            command.Parameters.AddRange(parameters)
            e = command.ExecuteNonQuery()
            conn_ret = True
        Catch ex As Exception
            Dim WhatError As String = ex.Message
            conn_ret = False
        Finally
            conn.Close()
        End Try
        Return conn_ret
    End Function
    ''' <summary>
    ''' Opens conn through the caller's reference and returns an open reader in rd_. The caller owns
    ''' both and must close them, as every caller here does. On False the reader stays Nothing;
    ''' after a failed execute the connection is still open and the caller closes it.
    ''' </summary>
    Private Function SQL_Handler_query(SQLcmd As String, servernr As Integer, workspace_index As Integer, ByRef rd_ As MySql.Data.MySqlClient.MySqlDataReader, ByRef conn As MySql.Data.MySqlClient.MySqlConnection, ParamArray parameters() As MySql.Data.MySqlClient.MySqlParameter) As Boolean

        Dim command As New MySql.Data.MySqlClient.MySqlCommand
        Dim conn_ret As Boolean = False

        conn_ret = SQL_Handler_getConnection(servernr, workspace_index, conn)
        If conn_ret = False Then
            Return False
        End If

        Try
            command.CommandText = SQLcmd
            command.Parameters.AddRange(parameters)
            command.Connection = conn
            rd_ = command.ExecuteReader()
            conn_ret = True

        Catch ex As Exception
            Dim whaterror As String = ex.Message
            conn_ret = False
        End Try

        Return conn_ret
    End Function
#End Region 'SQL_Wrapper
End Module

''' <summary>
''' Handles events from the main form's two FileSystemWatcher components and runs a periodic health
''' check of the storage connections. Watcher 1's handler turns a changed file's directory into a
''' path relative to the base directory and stores it, with the time, in two FileWatcherCache
''' entries. Watcher 2's handler stamps the directory entry when the changed path is an existing
''' directory. Both handlers and both start routines return at once when the workspace uses SFTP,
''' and each start routine enables events only if the watched directory exists.
''' </summary>
Module Code_filewatcher

	'-------------------------------------------------------------------------
	' GET FILE, FILL LIST OF CHECKED OUT FILES
	'-------------------------------------------------------------------------

	Public Sub fsw1_handler(ByVal PathFile As String, ByVal changetype As String)

		If (Workspace.Workspace_ActiveFilesystemType = _
		FileSystemCommandType.SFTP) Then Exit Sub

		Dim B_IsError As Boolean = False

		Dim path As String = System.IO.Path.GetDirectoryName(PathFile)
		'- remove basis

		path = Replace(path, GlobalVariables.CaltaTorDirectory1, String.Empty)

		If path <> String.Empty Then
			If path.Chars(0) = "\" Then
				path = path.Remove(0, 1)
			End If
		End If

		FileWatcherCache.GetFiles.lastCheck_UTC = Now()
		FileWatcherCache.GetFiles.Parameter1 = path

		FileWatcherCache.FillListOfCheckedOutFiles.lastCheck_UTC = Now()
		FileWatcherCache.FillListOfCheckedOutFiles.Parameter1 = path


		' Both cache entries get the same path and time, but only GetFiles is flagged through
		' Action.
		FileWatcherCache.GetFiles.Action = True

		Form_CaltaTor.ShowFSW1TriggerEventsLabel.Text = _
		FileWatcherCache.GetFiles.Action & " " & _
		FileWatcherCache.GetFiles.Parameter1 & _
		FileWatcherCache.FillListOfCheckedOutFiles.lastCheck_UTC
	End Sub

	Public Sub FileWatcher1SetDirectory(ByVal WatchThisDirectory As String)


	End Sub
	Public Sub FileWatcher1Start_()


		If (Workspace.Workspace_ActiveFilesystemType = _
		FileSystemCommandType.SFTP) Then Exit Sub

		'--If DISK
		If FileAccessController_DirectoryExists( _
		Form_CaltaTor.FileSystemWatcher1.Path, _
		Workspace.Workspace_Current_Index _
		) = True Then
			Form_CaltaTor.FileSystemWatcher1.EnableRaisingEvents = True
		End If

	End Sub
	''' <summary>
	''' There is no SFTP check here, so events are always switched off.
	''' </summary>
	Public Sub FileWatcher1Stop_()

		Form_CaltaTor.FileSystemWatcher1.EnableRaisingEvents = False

	End Sub

	Public Sub FileWatcher2SetDirectory(ByVal WatchThisDirectory As String)


	End Sub
	Public Sub FileWatcher2Start_()


		If (Workspace.Workspace_ActiveFilesystemType = _
		FileSystemCommandType.SFTP) Then Exit Sub

		If FileAccessController_DirectoryExists( _
		Form_CaltaTor.FileSystemWatcher2.Path, _
		Workspace.Workspace_Current_Index _
		) = True Then
			Form_CaltaTor.FileSystemWatcher2.EnableRaisingEvents = True
		End If

	End Sub
	Public Sub FileWatcher2Stop_()

		Form_CaltaTor.FileSystemWatcher2.EnableRaisingEvents = False

	End Sub

	Public Sub fsw2_handler(ByVal PathFile As String, ByVal changetype As String)


		If (Workspace.Workspace_ActiveFilesystemType = _
		FileSystemCommandType.SFTP) Then Exit Sub

		' Only an existing directory stamps GetDirectory and clears its Action; the label is
		' refreshed either way.
		If FileAccessController_DirectoryExists(PathFile, Workspace.Workspace_Current_Index) = True Then

			FileWatcherCache.GetDirectory.lastCheck_UTC = Now()
			FileWatcherCache.GetDirectory.Action = False

		End If
		Form_CaltaTor.ShowFSW2TriggerEventsLabel.Text = _
		FileWatcherCache.GetDirectory.Action & " " & _
		FileWatcherCache.GetDirectory.lastCheck_UTC

	End Sub

	Public Sub FSW1_Action()
		Dim s As String = Nothing

	End Sub

	Public Sub FSW2_Action()

	End Sub

	Public Sub CheckHealthAndScreenUpdate()

		' Exits when access status equals the "nothing" value or when no workspace is selected
		' (index 0 or below).
		If GlobalVariables.CPW_AllowAccess_Status = GlobalVariables.CPW_AllowAccess_Nothing Then Exit Sub

		If Workspace.Workspace_Current_Index <= 0 Then Exit Sub

		Dim isReady As Boolean
		Dim Event_ As Integer

		If (Workspace.Workspace_ActiveFilesystemType = _
			FileSystemCommandType.SFTP) Then
			Dim i As Integer = 0

			isReady = False

			' Each connected SFTP client gets status image 3 and each disconnected one image 5; i
			' counts connections, and the workspace is ready only when all three clients are
			' connected.
			If Demo._sftpCaltaTor(1).IsConnected Then
				Form_InformationPanelSmall.Status_PictureBox1.Image = Form_CaltaTor.ImageList_Status.Images(3)
				i += 1
			Else
				Form_InformationPanelSmall.Status_PictureBox1.Image = Form_CaltaTor.ImageList_Status.Images(5)
			End If
			If Demo._sftpCaltaTor(2).IsConnected Then
				Form_InformationPanelSmall.Status_PictureBox2.Image = Form_CaltaTor.ImageList_Status.Images(3)
				i += 1
			Else
				Form_InformationPanelSmall.Status_PictureBox2.Image = Form_CaltaTor.ImageList_Status.Images(5)
			End If
			If Demo._sftpCaltaTor(3).IsConnected Then
				Form_InformationPanelSmall.Status_PictureBox3.Image = Form_CaltaTor.ImageList_Status.Images(3)
				i += 1
			Else
				Form_InformationPanelSmall.Status_PictureBox3.Image = Form_CaltaTor.ImageList_Status.Images(5)
			End If

			If i = 3 Then
				isReady = True
			Else
				isReady = False
			End If

		Else

			''--- Get status
			isReady = AllDrivesReady_FastVersion()

		End If
		' Only a not-ready state changes the bullets, turning all of them red.
		If isReady = False Then
			'--- Screen must be green if access is granted should not be green
			SetCaltaTorDriveStatistics_allBullets(CaltaTor_Color_Bullet_Code.red)
		End If

		Event_ = 0

		If GlobalVariables.LastKeyHitDateTime IsNot Nothing Then
			' Seconds since the last key press, rounded by CInt, so 12.6 seconds gives 13.
			Event_ = CInt((Now() - Convert.ToDateTime(GlobalVariables.LastKeyHitDateTime)).TotalSeconds)
		End If

		If Event_ > 10 Then

		End If

	End Sub
End Module

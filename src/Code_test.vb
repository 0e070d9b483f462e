''' <summary>
''' Drives a scripted run of workspace, directory and file steps, each a private Boolean function
''' that Start_test calls in the order set by its numeric prefix. The workspace step assigns the
''' shared setup values a dialog would hold and then calls Workspace_add_Button. The directory
''' import step calls AddFolder_Entry with fixed arguments. The other steps follow the same numbered
''' pattern.
''' </summary>
Module Code_test
    ''' <summary>
    ''' Runs the steps in a fixed order. Each result overwrites Bokay, so a failing step does
    ''' not stop the later ones and only the last result remains.
    ''' </summary>
    Private Sub Start_test()
        Dim Bokay As Boolean

        ' Creating the workspace comes first in the sequence, ahead of the directory steps and
        ' then the file steps.
        Bokay = _10_Workspace_create()
        Bokay = _20_Directory_import()
        Bokay = _30_Directory_rename()
        Bokay = _40_Directory_droptodesktop()
        Bokay = _50_Directory_move()
        Bokay = _60_Directory_delete()
        Bokay = _70_file_import()
        Bokay = _80_file_rename()
        Bokay = _90_file_droptodesktop()
        Bokay = _100_file_copypaste()
        Bokay = _110_file_duplicate()
        Bokay = _120_file_delete()

    End Sub


    ''' <summary>
    ''' Fills the shared setup values the workspace dialog would set when OK is pressed, then
    ''' creates the workspace through the same call the dialog button uses.
    ''' </summary>
    Private Function _10_Workspace_create() As Boolean
        Dim Bokay As Boolean
        Dim TypeOfStorage As StorageTabTypeSelectionValues

        ' Clears values left by an earlier setup so they cannot mix into this one.
        Clear_TemporaryWorkspaceVariables()
        '------------------------------------------------------------------------------------------------------------------------------------

        ButtonPressed = WorkspaceSetupActions.OK
        ' No key files are supplied, so the two password fields are the only credential values set
        ' for this run.
        ListOfKeyFiles = Nothing
        ' Both password fields get the same value, as a matching entry and confirmation pair
        ' would.
        Password1 = "A"
        Password2 = "A"
        NameOfWorkspace = "Test"
        StorageFolderSimpleSetup = "C:\Users\testuser\Desktop\temp"
        CaltaTorStorageLicense = ""
        ' Storagetype is a shared setting, while the storage selection passed to the add call
        ' below is a separate local value.
        Storagetype = WorkspaceSetupStorageType.myOwnStorage

        ' The tab selection is chosen here and handed over as an argument instead of being read
        ' from shared state.
        TypeOfStorage = StorageTabTypeSelectionValues.WindowsShare
        ' The add call's Boolean result goes straight back to Start_test without further checks.
        Bokay = Workspace_add_Button(TypeOfStorage, CaltaTorStorageLicense)
        Return Bokay
    End Function

    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _20_Directory_import() As Boolean
        Dim Bokay1 As Boolean

        ' Three fixed arguments are passed to the folder entry routine, and its Boolean result is
        ' returned unchanged.
        Bokay1 = Code_FileOperations.AddFolder_Entry(True, Nothing, False)
        Return Bokay1
    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _30_Directory_rename() As Boolean
        Dim bokay2 As Boolean

    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _40_Directory_droptodesktop() As Boolean
        Dim bokay As Boolean

    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _50_Directory_move() As Boolean
        Dim bokay As Boolean
    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _60_Directory_delete() As Boolean
        Dim bokay As Boolean

    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _70_file_import() As Boolean
        Dim bokay As Boolean
    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _80_file_rename() As Boolean
        Dim Bokay As Boolean

    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _90_file_droptodesktop() As Boolean
        Dim Bokay As Boolean

    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _100_file_copypaste() As Boolean
        Dim bokay As Boolean

    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _110_file_duplicate() As Boolean
        Dim bokay As Boolean

    End Function
    '------------------------------------------------------------------------------------------------------------------------------------
    Private Function _120_file_delete() As Boolean
        Dim bokay As Boolean

    End Function

End Module

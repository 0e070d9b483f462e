''' <summary>
''' A Windows Forms form whose buttons each run one file operation (check-out, check-in, add,
''' remove) between two Form_InformationPanelSmall.InfoMiniPanel calls. The first call passes a
''' title before the operation runs. The second call passes True as its fourth argument once the
''' operation returns. Exiting runs the workspace preparation check, then a Yes/No prompt, then
''' exits the current workspace and calls CaltaTor_End. Clicking the search box fills its
''' autocomplete list from ConsolidatedFileList, and pressing Enter adds the typed text to it. Both
''' consistency handlers clear GlobalVariables.Consistency_Autorepair before opening the check
''' dialog.
''' </summary>
Public Class Form_CaltaTor_Win7BAK


    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs)
        ' The two panel calls differ only in the status text and the fourth argument: the call
        ' before the check-out has an empty status and False, and the call after has "done" and
        ' True.
        Form_InformationPanelSmall.InfoMiniPanel("File Check-Out", "", True, False, False, True, True)
        Dim strRelPathFilename As String = GetActiveRelativePathFile()
        ' The variable stays at its default 0 unless CheckOutDocument writes it back through its
        ' last parameter, and this handler never reads it afterwards.
        Dim lngCheckOutID As Int32 'Erstellen der benötigten Variablen
        CheckOutDocument(strRelPathFilename, False, String.Empty, True, lngCheckOutID)
        Form_InformationPanelSmall.InfoMiniPanel("File Check-Out", "done", True, True, False, True, True)
    End Sub

    Private Sub Exit_Click(sender As System.Object, e As System.EventArgs) Handles Exit_Button6.Click
        ' If Workspace_Exit_AskAndPrepare returns False, the handler ends without showing the
        ' prompt or exiting anything.
        If Workspace_Exit_AskAndPrepare(True) Then
            ' Button2 makes No the default, so pressing Enter in the dialog does not exit.
            If MessageBox.Show("Would you like to exit CaltaTor?", "Exit CaltaTor",
                           MessageBoxButtons.YesNo,
                           MessageBoxIcon.Question,
                           MessageBoxDefaultButton.Button2) = DialogResult.Yes Then


                ' This runs only after the preparation check passes and the user answers Yes. The
                ' current workspace is exited before CaltaTor_End is called.
                Workspace_Exit_DoIt(Workspace.Workspace_Current_Index)

                CaltaTor_End()

            End If
        End If
    End Sub


    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Form_InformationPanelSmall.InfoMiniPanel("File Check-Out", "", True, False, False, True, True)
        Dim strRelPathFilename As String = GetActiveRelativePathFile()
        Dim lngCheckOutID As Int32 'Erstellen der benötigten Variablen
        CheckOutDocument(strRelPathFilename, False, String.Empty, True, lngCheckOutID)
        Form_InformationPanelSmall.InfoMiniPanel("File Check-Out", "done", True, True, False, True, True)
    End Sub

    Private Sub Button_AddFilesToCaltaTor_Click(sender As System.Object, e As System.EventArgs) Handles Button_AddFilesToCaltaTor.Click
        Form_InformationPanelSmall.InfoMiniPanel("Upload Files", "", True, False, False, True, True)
        ' Nothing is passed as the second argument, so AddFilesToCaltaTor_Entry receives no preset
        ' value for it.
        AddFilesToCaltaTor_Entry(True, Nothing, False)
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True)
    End Sub

    Private Sub Button_CheckInFile_Click(sender As System.Object, e As System.EventArgs) Handles Button_CheckInFile.Click
        Form_InformationPanelSmall.InfoMiniPanel("File Check-In", "...", True, False, False, True, True)
        CheckInDocument()
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True)
    End Sub

    Private Sub AddFolderButton_Click(sender As System.Object, e As System.EventArgs) Handles AddFolderButton.Click

    End Sub

    Private Sub Button_RemoveFilesFromCaltaTor_Click(sender As System.Object, e As System.EventArgs) Handles Button_RemoveFilesFromCaltaTor.Click
        Form_InformationPanelSmall.InfoMiniPanel("Remove File", "", True, False, False, True, True)
        ' String.Empty is passed as the second argument, so RemoveFilesFromCaltaTor receives no
        ' preset path here.
        RemoveFilesFromCaltaTor(True, String.Empty, False)
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True)
    End Sub

    Private Sub Button_removefolder_Click(sender As System.Object, e As System.EventArgs) Handles Button_removefolder.Click

    End Sub

    Private Sub AddFolder_Click(sender As System.Object, e As System.EventArgs)
        AddFolder_Entry(True, Nothing, False)
    End Sub

    Private Sub DriveStatusGlobalWarning_PictureBox_Click(sender As System.Object, e As System.EventArgs)
        ' The flag is set before the modal ShowDialog call, so the check opens with autorepair
        ' off. ShowDialog blocks until that form closes.
        GlobalVariables.Consistency_Autorepair = False
        Form_Consistency_Check.ShowDialog()
    End Sub

    Private Sub ErrorWarning_Click(sender As System.Object, e As System.EventArgs)
        GlobalVariables.Consistency_Autorepair = False
        Form_Consistency_Check.ShowDialog()
    End Sub

    Private Sub Search_TextBox_Click(sender As System.Object, e As System.EventArgs) Handles Search_TextBox.Click
        Dim allList As String()
        ' The pattern is built as "*" followed by the metadata extension, which matches every name
        ' ending in that extension.
        allList = ConsolidatedFileList(2,
                                       True,
                                       String.Empty,
                                       False,
                                       "*" & GlobalVariables.FileExtension_Metadata_A,
                                       False)
        With Me.Search_TextBox

            .AutoCompleteMode = AutoCompleteMode.SuggestAppend
            .AutoCompleteSource = AutoCompleteSource.CustomSource
            ' AddRange appends to the existing collection without clearing it, so each click adds
            ' the whole list again.
            .AutoCompleteCustomSource.AddRange(allList)
        End With
    End Sub


    Private Sub Search_TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Search_TextBox.KeyDown
        If e.KeyCode = Keys.Enter Then

            ' Enter appends whatever text is in the box, including empty or already-listed text,
            ' so it becomes a later suggestion.
            Search_TextBox.AutoCompleteCustomSource.Add(Search_TextBox.Text)
        ElseIf e.KeyCode = Keys.Delete Then

        End If

    End Sub


    Private Sub CaltaTor_LinkLabel_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("http://www.product.example")
    End Sub

    Private Sub Search_TextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles Search_TextBox.TextChanged

    End Sub
End Class

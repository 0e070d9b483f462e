Public Class Form_FileHistory
    ' Klasse: Form_FileHistory
    ' Beschreibung:
    ' Dient zur Anzeige von Übersichtsinformationen einer Datei
    '
    ' Properties und Methoden:
    ' * Sub Restore_Version_ToolStripMenuItem_Click:
    ' Restore Click, stellt aus der Datenbank (table: historyfile) die ausgewählte Version wieder her.
    ' * Sub ListView_Versions_MouseDown

    ' Restore Click
    ' Stellt aus der Datenbank (table: historyfile) die ausgewählte Version wieder her.
    Private Sub Restore_Version_ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Restore_Version_ToolStripMenuItem.Click
        Dim workpath, oldfilename As String
        ' Entry 0 of WS_history_contentfiles is checked against the active document's path below,
        ' so list row n reads entry n+1. For example, the first row reads entry 1.
        If ListView_Versions.FocusedItem Is Nothing Then Exit Sub
        Dim WS_FocusedItemIndex As Integer = ListView_Versions.FocusedItem.Index + 1   ' OldIndex von History Tab
        workpath = WS_history_contentfiles(WS_FocusedItemIndex)

        Dim docchanged As Boolean
        ' The row index is taken before checkout so the same row in LstFiles can be selected again
        ' afterwards.
        Dim LstFiles_focused_index As Integer = Form_CaltaTor.LstFiles.FocusedItem.Index 'LstFiles
        oldfilename = Code_Base.GetActiveFilename
        Dim abspath As String = Code_Base.GetActiveRelativePathFile

        ' Wenn Dokument selbst focusiert, oder Dateiname gefunden
        If abspath = WS_history_contentfiles(0) Then
            Dim newversion As Integer
            docchanged = Code_Base.CheckOutDocument(abspath, True, workpath, False, newversion)
            ' Check-in and logging run only when the checkout reports a change.
            If docchanged Then
                ' The row is selected again before check-in, since CheckInDocument is given no
                ' file argument.
                Form_CaltaTor.LstFiles.Items(LstFiles_focused_index).Selected = True
                If Code_Base.CheckInDocument Then
                    LogFileAddEntry_main("Restoring Version to #" & newversion, 1, oldfilename, Workspace_Current_Index)
                Else
                    LogFileAddEntry_main("Restoring Version to #" & newversion & " failed", 1, oldfilename, Workspace_Current_Index)
                End If
            End If
            ' The row is selected and the list focused whether or not a version was restored.
            Form_CaltaTor.LstFiles.Items(LstFiles_focused_index).Selected = True
            Form_CaltaTor.LstFiles.Select()
        Else
            ' Datei nicht mehr gefunden.
            Dim error1 As Integer = 1
        End If


        Me.Close()
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, True, True)



    End Sub

    ' Rechtsklick auf die Versionsliste
    Private Sub ListView_Versions_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView_Versions.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.ContextMenuStrip_versions.Show(Control.MousePosition)
        End If
    End Sub

    ' Cancel
    ' Entfernt das Formular
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub
End Class

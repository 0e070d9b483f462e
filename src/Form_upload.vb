''' <summary>
''' Dialog that collects a link expiry time in hours and a title, then closes itself and passes both
''' to OffloadFilestoWWW_Action. The offload runs only when the trimmed title is non-empty;
''' otherwise a message box asks for one and the dialog stays open.
''' </summary>
Public Class Form_upload
    'Cancel click
    Private Sub Button_cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_cancel.Click
        Me.Close()
    End Sub

    'Start Offload
    Private Sub Button_upload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_upload.Click
        ' Linkablaufdauer (in Stunden) prüfen
        Dim choosenTime As Integer
        ' Radio buttons map to hours: 1, 12, 24, or one week as 168 (7 × 24); with none checked,
        ' 24 is used.
        If RadioButton_1h.Checked = True Then
            choosenTime = 1
        ElseIf RadioButton_12h.Checked = True Then
            choosenTime = 12
        ElseIf RadioButton_24h.Checked = True Then
            choosenTime = 24
        ElseIf RadioButton_1week.Checked = True Then
            choosenTime = 168
        Else
            choosenTime = 24
        End If

        ' Titel prüfen
        Dim linkTitle As String
        linkTitle = TextBox_LinkTitle.Text
        ' A title of only spaces trims to empty and is rejected like a blank one.
        If Trim(linkTitle) = String.Empty Then
            MsgBox("Please enter a title for this upload.", MsgBoxStyle.Information, "CaltaTor - Offloading")
        Else
            ' Reset controls
            TextBox_LinkTitle.Text = ""

            ' Offload ausführen, Dialog schließen
            Me.Hide()
            Me.Close()
            ' Forces the main form to repaint at once, before the offload call runs on this same
            ' thread.
            Form_CaltaTor.Refresh()
            Form_CaltaTor.Update()
            OffloadFilestoWWW_Action(choosenTime, linkTitle)
        End If
    End Sub
End Class

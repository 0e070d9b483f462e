''' <summary>
''' Runs a consistency check over the meta file and all content files as soon as the form loads,
''' then refreshes the drive statistics. Repair reruns the same check with the shared
''' Consistency_Autorepair flag set, while Close and Abort set the shared GlobalInterrupt flag and
''' clear the small info panel.
''' </summary>
Public Class Form_Consistency_Check

    Private Sub Form_Consistency_Check_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = GlobalVariables.CaltaTorFormHeaderAnalyze
        ConsistencyCheckFiles.Items.Clear()
        ' Shows the form before the check starts, so it is visible while the check runs inside the
        ' Load handler.
        Me.Show()
        Dim checkFlag As Boolean
        Call ConsistencyCheck(True, False, checkFlag, ConsistencyCheckAction.MetaFileAndAllContentFiles, False)
        Call GetSetCaltaTorDriveStatistics(True, True)
    End Sub

    Private Sub Close_form_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_form_Button.Click
        GlobalInterrupt = True
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)
        Close()
    End Sub

    Private Sub Repair_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Repair_Button.Click
        ConsistencyCheckFiles.Items.Clear()
        ' Set before the rerun so the check runs with autorepair on; this form never resets it.
        Consistency_Autorepair = True
        Dim checkFlag As Boolean
        Call ConsistencyCheck(True, False, checkFlag, ConsistencyCheckAction.MetaFileAndAllContentFiles, False)
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)
    End Sub

    Private Sub Abort_button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Abort_button.Click
        GlobalInterrupt = True
        Form_InformationPanelSmall.InfoMiniPanel("", "", True, True, False, False, False)
    End Sub
End Class

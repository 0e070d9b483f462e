Public Class Form_InformationPanel

    Private Sub Form_InformationPanel_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Unlocks the tab locked in Load, whichever way the form closes.
        Form_CaltaTor.SuperTabControl1.Enabled = True

    End Sub

    Private Sub Form_InformationPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        'Den Haupt-Tab sperren, der User soll damit warten bis alles fertig ist
        Form_CaltaTor.SuperTabControl1.Enabled = False

        'FormTitel eintragen, in unserem Fall ist das immer das CaltaTorFormHeaderInformationPanel
        Me.Text = GlobalVariables.CaltaTorFormHeaderInformationPanel

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        'Wenn der Cancel Button entdeckt wird dann lassen wir alles stoppen

        GlobalVariables.GlobalInterrupt = True
        OffloadToServer.UploadFinished = True
        OffloadToServer.UploadCancel = True

    End Sub

    Public Sub UpdateBigPanelServer(ByVal kBsec As Double, ByVal ValueProz As Double, ByVal ServerNr As Integer)

        Dim TransferRate As String = Code_FileOperations.NiceTransferRate(kBsec)

        ' Server numbers other than 1 to 3 change nothing.
        Select Case ServerNr

            Case 1
                ' Value must stay within 0 to 100 or the ProgressBar throws; CInt rounds halves to
                ' even, so 99.5 shows 100.
                Me.ProgressBar_Server1.Value = CInt(ValueProz)
                Me.kbsec1.Text = TransferRate

            Case 2
                Me.ProgressBar_Server2.Value = CInt(ValueProz)
                Me.kbsec2.Text = TransferRate

            Case 3
                Me.ProgressBar_Server3.Value = CInt(ValueProz)
                Me.kbsec3.Text = TransferRate
        End Select


        ' Forces a repaint now instead of waiting for the message loop.
        Me.Update()

    End Sub

End Class

' Stand-in for the NetSFtpLibrary (KellermanSoftware.NetSFtpLibrary): the work is handed to SSH.NET
' (Renci.SshNet). This file holds the text of the last operation's outcome (SFTP.LastFtpResponse).

Namespace KellermanSoftware.NetSFtpLibrary

    ''' <summary>
    ''' Outcome of the last SFTP operation: "OK ..." after success, the error message after a failure.
    ''' </summary>
    Public Class FtpResponse

        Public Property Text As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            Me.Text = If(text, String.Empty)
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

End Namespace

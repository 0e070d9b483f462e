' Stand-in for the NetSFtpLibrary (KellermanSoftware.NetSFtpLibrary): the work is handed to SSH.NET
' (Renci.SshNet). This file holds the event arguments of SFTP's transfer events.

Namespace KellermanSoftware.NetSFtpLibrary

    ''' <summary>
    ''' Progress of a transfer: ProgressPercentage 0..100, bytes done and bytes in all.
    ''' </summary>
    Public Class TransferProgressChangedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal progressPercentage As Integer, ByVal bytesTransferred As Long, ByVal totalBytesToTransfer As Long)
            Me.ProgressPercentage = progressPercentage
            Me.BytesTransferred = bytesTransferred
            Me.TotalBytesToTransfer = totalBytesToTransfer
        End Sub

        Public ReadOnly Property ProgressPercentage As Integer
        Public ReadOnly Property BytesTransferred As Long
        Public ReadOnly Property TotalBytesToTransfer As Long

    End Class

    ''' <summary>
    ''' End of a transfer: Cancelled, or Error when it failed (Nothing on success).
    ''' </summary>
    Public Class TransferCompletedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal cancelled As Boolean, ByVal [error] As Exception)
            Me.Cancelled = cancelled
            Me.Error = [error]
        End Sub

        Public ReadOnly Property Cancelled As Boolean
        Public ReadOnly Property [Error] As Exception

    End Class

End Namespace

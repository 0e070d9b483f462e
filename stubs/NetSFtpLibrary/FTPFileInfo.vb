' Stand-in for the NetSFtpLibrary (KellermanSoftware.NetSFtpLibrary): the work is handed to SSH.NET
' (Renci.SshNet). This file holds the directory listing entry that SFTP.GetDirectoryListing returns.

Namespace KellermanSoftware.NetSFtpLibrary

    ''' <summary>
    ''' One entry of a remote directory listing. FileName is the bare name (no path) and can be
    ''' changed by the caller; Modified is local time; SizeInBytes is 0 for directories.
    ''' </summary>
    Public Class FTPFileInfo

        Public Property FileName As String = String.Empty
        Public Property IsDirectory As Boolean
        Public Property Modified As Date
        Public Property SizeInBytes As Long

        Public Overrides Function ToString() As String
            Return FileName
        End Function

    End Class

End Namespace

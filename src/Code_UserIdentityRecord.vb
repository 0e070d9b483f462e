''' <summary>
''' Keeps process-wide shared values for the local user: license flag, machine identifiers, user
''' name, when the user record was last read (starting far in the past) and two reread intervals in
''' minutes.
''' </summary>
Public Class UserLocalData
    Public Shared LicenseVerified As Boolean = False
    Public Shared ThisComputerMACCPU As String
    Public Shared ThisComputerMAC As String
    Public Shared Username As String
    Public Shared UserRecordLastRead As DateTime = CDate("01.01.1899")
    Public Const UserDirectory As String = ".CaltaTor.User"
    Public Const UserRecordReadMinutesFast As Integer = 1 'Speedup if possibly user records changed.
    Public Const UserRecordReadMinutesSlow As Integer = 5
    Public Shared ShowWaitingForActivationPicture As Boolean = False


    Public Shared LastLogWrite As DateTime
End Class

Public Class UserIdentityRecord
    Public Shared LocalUser As UserIdentityRecord_Structure
    Public Shared UserRightsFormActions As UserRightsFormActionsEnum = 0


End Class

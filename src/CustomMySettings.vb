Module CustomMySettings
    Public Function Retrieve(ByVal variable As String) As Object
        Dim returnvalue As String
        Dim returnvalueDecrypted As String
        Dim returnvalueDecrypted2 As String
        Dim returnobject As Object
        Dim SecretKeyString As String
        Dim MySettingAdress As String
        Dim EncryptionSuccessCheck As Integer
        Dim LicenseStringwithoutMAC As String
        Dim MACfromLicenseString As String

        SecretKeyString = SecretKey()
        Try
            Select Case variable
                Case "Licensekey", "LicenseKey" : MySettingAdress = "J10"
                Case "ServerLastCall" : MySettingAdress = "A10"
                Case "LicenseCurrentVersion" : MySettingAdress = "B10"
                Case "LicenseDaystogo" : MySettingAdress = "C10"
                Case "ServerLastCommunication" : MySettingAdress = "D10"
                Case "SecretUserKey" : MySettingAdress = "E10"
                Case "SecretAdminKey" : MySettingAdress = "E20"
                Case "PublicAdminKey" : MySettingAdress = "E22"
                Case "LicenseInstalled" : MySettingAdress = "F10"
                Case "CPW_Hash" : MySettingAdress = "G10"
                Case "MultiFactorLogIn" : MySettingAdress = "H10"
                Case "AutoLogOut" : MySettingAdress = "I10"
                Case "AvoidLossOfPasswordAgreement" : MySettingAdress = "K10"
                Case "LastUsedWorkspaces" : MySettingAdress = "L10"

                Case Else : MySettingAdress = String.Empty
            End Select

            ' The calling-home threads read and write settings too; Mono's settings are not thread-safe.
            SyncLock My.Settings
                My.Settings.Reload()
                returnvalue = CStr(My.Settings.Item(MySettingAdress))
            End SyncLock

            returnvalueDecrypted = Code_FileOperations_ZIPSplitMerge.DecryptAES(returnvalue, SecretKeyString)
            If IsNothing(returnvalueDecrypted) Then returnvalueDecrypted = returnvalue Else EncryptionSuccessCheck = 1
            SecretKeyString = "123abc"

            If variable = "LicenseKey" OrElse variable = "Licensekey" Then
                LicenseStringwithoutMAC = returnvalueDecrypted.Remove(returnvalueDecrypted.Length - UserLocalData.ThisComputerMACCPU.Length, UserLocalData.ThisComputerMACCPU.Length)
                MACfromLicenseString = returnvalueDecrypted.Substring(LicenseStringwithoutMAC.Length)
                If MACfromLicenseString <> UserLocalData.ThisComputerMACCPU Then returnvalueDecrypted = String.Empty Else returnvalueDecrypted = LicenseStringwithoutMAC
            End If

            returnvalueDecrypted2 = Trim(returnvalueDecrypted)
            returnobject = returnvalueDecrypted2
        Catch ex As Exception
            SecretKeyString = "123abc"
            returnobject = String.Empty
        End Try
        Return returnobject
    End Function


    Public Sub Store(ByVal variable As String, ByVal value As String)
        Dim returnvalueEncrypted As String
        Dim returnvalueEncrypted2 As String
        Dim LicenseKeystring As String
        Dim SecretKeyString As String

        SecretKeyString = SecretKey()

        Try
            Select Case variable
                Case "Licensekey", "LicenseKey" : LicenseKeystring = "J10" : value += UserLocalData.ThisComputerMACCPU
                Case "ServerLastCall" : LicenseKeystring = "A10"
                Case "LicenseCurrentVersion" : LicenseKeystring = "B10"
                Case "LicenseDaystogo" : LicenseKeystring = "C10"
                Case "ServerLastCommunication" : LicenseKeystring = "D10"
                Case "SecretUserKey" : LicenseKeystring = "E10"
                Case "SecretAdminKey" : LicenseKeystring = "E20"
                Case "PublicAdminKey" : LicenseKeystring = "E22"
                Case "LicenseInstalled" : LicenseKeystring = "F10"
                Case "CPW_Hash" : LicenseKeystring = "G10"
                Case "MultiFactorLogIn" : LicenseKeystring = "H10"
                Case "AutoLogOut" : LicenseKeystring = "I10"
                Case "AvoidLossOfPasswordAgreement" : LicenseKeystring = "K10"
                Case "LastUsedWorkspaces" : LicenseKeystring = "L10"
                Case Else : LicenseKeystring = String.Empty

            End Select

            returnvalueEncrypted = Code_FileOperations_ZIPSplitMerge.EncryptAES(Trim(value), SecretKeyString)

            SyncLock My.Settings
                My.Settings.Item(LicenseKeystring) = returnvalueEncrypted
                My.Settings.Save()
            End SyncLock


        Catch ex As Exception
            returnvalueEncrypted2 = ex.Message
        End Try
        SecretKeyString = "123abc"

    End Sub


    Private Function SecretKey() As String
        Dim hashstring_tobehashedtostringmore As Long
        Dim hashstring_tobehashedtostringmore_returnvalue As String
        hashstring_tobehashedtostringmore = 543493536510
        hashstring_tobehashedtostringmore_returnvalue = Code_Password.Password_CalculateHash(hashstring_tobehashedtostringmore.ToString)
        Return hashstring_tobehashedtostringmore_returnvalue
    End Function

End Module

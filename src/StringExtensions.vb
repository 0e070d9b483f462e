Module StringExtensions

    ''' <summary>
    ''' Encrypts a string using the CaltaTor algorithm.
    ''' *** 26 Aug 2012 - While not ideal, it's highly unlikely that we'll see change anytime soon to "Code_Password.Filename_GenerateHash"
    ''' </summary>
    Public Function STREncrypt(ByVal aString As String) As String
        ' Left keeps at most the first 16 characters, so a shorter hash comes back whole and any
        ' longer one is cut.
        STREncrypt = Left(Code_Password.Filename_GenerateHash(aString), 16)
    End Function

    ''' <summary>
    ''' Decrypts a string using the CaltaTor algorithm.
    ''' </summary>
    Public Function STRDecrypt(ByVal aString As String) As String
        ' WE ARE NO LONGER ABLE TO DECRYPT THE VALUES OR REVERSE THE HASH ALGORITHM SO FAKE THIS VALUE AND JUST SEND THE STRING.
        STRDecrypt = aString
    End Function

End Module

Module modCryptography

    Dim bInitialRun As Boolean
    Dim abKey(31) As Byte
    Dim abIV(15) As Byte

    Public Function GetDatabasePassword(ByVal strPassword As String) As String

        Dim strOriginalString As String

        If strPassword = "" Then Exit Function

        'attempt to decrypt the old licence key
        strOriginalString = ReturnLicenceDetails(strPassword)

        GetDatabasePassword = strOriginalString

    End Function

    Public Function GetLicencePeriod(ByVal strLicenceKey As String) As Integer

        Dim strOriginalString As String
        Dim strLicencePeriod As String

        If strLicenceKey = "" Then Exit Function

        'attempt to decrypt the old licence key
        strOriginalString = ReturnLicenceDetails(strLicenceKey)

        If Len(strOriginalString) = 15 Then
            strLicencePeriod = CInt(Val(Left(strOriginalString, 4)))
            GetLicencePeriod = CInt(strLicencePeriod)
        End If

    End Function

    Public Function aGetLicenceCompany(ByVal strLicenceKey As String) As String

        Dim strOriginalString As String
        Dim strLicenceCustomer As String

        If strLicenceKey = "" Then Exit Function

        'attempt to decrypt the old licence key
        strOriginalString = ReturnLicenceDetails(strLicenceKey)

        If Len(strOriginalString) = 15 Then
            strLicenceCustomer = Mid(strOriginalString, 5, 3)   'field value = 3
            strLicenceCustomer = Trim(strLicenceCustomer)
            aGetLicenceCompany = strLicenceCustomer
        End If

    End Function

    Public Function GetLicenceStart(ByVal strLicenceKey As String) As Date

        Dim strLicenceDateValue As String
        Dim strOriginalString As String
        Dim strDateCentury As String
        Dim datLicenceStart As Date

        If strLicenceKey = "" Then Exit Function

        'attempt to decrypt the old licence key
        strOriginalString = ReturnLicenceDetails(strLicenceKey)

        If Len(strOriginalString) = 15 Then
            'Extract the year, month, day and build a date string in the format
            'yyyy/mm/dd
            strLicenceDateValue = Mid(strOriginalString, 8, 2) & "/" & Mid(strOriginalString, 10, 2) & "/" & Mid(strOriginalString, 12, 2)

            'determine the first 2 digits of the year, used to cast to 4 couplets
            'e.g 20 or 19
            strDateCentury = Left(Today.Year.ToString, 2)

            strLicenceDateValue = strDateCentury & strLicenceDateValue

            If IsDate(strLicenceDateValue) Then
                datLicenceStart = CDate(strLicenceDateValue)
            End If

            GetLicenceStart = datLicenceStart
        End If

    End Function

    Public Function GetLicenceVersion(ByVal strLicenceKey As String) As String

        Dim strOriginalString As String
        Dim strLicenceVersion As String

        If strLicenceKey = "" Then Exit Function

        'attempt to decrypt the old licence key
        strOriginalString = ReturnLicenceDetails(strLicenceKey)

        If Len(strOriginalString) = 15 Then
            strLicenceVersion = Mid(strOriginalString, 14, 2)   'field value = 2
            strLicenceVersion = Trim(strLicenceVersion)
            GetLicenceVersion = strLicenceVersion
        End If

    End Function

    Private Function ReturnLicenceDetails(ByVal strEncryptionText As String) As String

        On Error GoTo ReturnLicenceDetailsFallover

        Dim abInput() As Byte
        Dim abOutput() As Byte
        Dim objAlgorithm As New System.Security.Cryptography.RijndaelManaged
        Dim csEncryptedStream As Security.Cryptography.CryptoStream
        Dim csDecryptedStream As Security.Cryptography.CryptoStream
        Dim msCipherText As New System.IO.MemoryStream
        Dim msPlainText As New System.IO.MemoryStream

        'restore the base64 padding
        strEncryptionText = strEncryptionText & "=="

        objAlgorithm.Key = abKey
        objAlgorithm.IV = abIV

        'prepare a memory stream to accept decrypted data
        csDecryptedStream = New Security.Cryptography.CryptoStream(msPlainText, objAlgorithm.CreateDecryptor, Security.Cryptography.CryptoStreamMode.Write)

        'prepare the input stream and give it the necessary algorithms to decrypt
        csEncryptedStream = New Security.Cryptography.CryptoStream(csDecryptedStream, New Security.Cryptography.FromBase64Transform, Security.Cryptography.CryptoStreamMode.Write)

        'transfer the input string to a byte array for decrypting
        abInput = System.Text.Encoding.UTF8.GetBytes(strEncryptionText)

        'write the byte array to the crypto stream and decrypt
        csEncryptedStream.Write(abInput, 0, abInput.Length)
        csEncryptedStream.Close()

        'return the decrypted data from the memory stream
        abOutput = msPlainText.ToArray

        ReturnLicenceDetails = System.Text.Encoding.UTF8.GetString(abOutput)

        Exit Function


ReturnLicenceDetailsFallover:

        ReturnLicenceDetails = ""

    End Function

    Private Sub GetCryptographyKey()

        'key accepts 32 bytes of unvarying data
        abKey(0) = CByte((0))
        abKey(1) = CByte((0))
        abKey(2) = CByte((0))
        abKey(3) = CByte((0))
        abKey(4) = CByte((0))
        abKey(5) = CByte((0))
        abKey(6) = CByte((0))
        abKey(7) = CByte((0))
        abKey(8) = CByte((0))
        abKey(9) = CByte((0))
        abKey(10) = CByte((0))
        abKey(11) = CByte((0))
        abKey(12) = CByte((0))
        abKey(13) = CByte((0))
        abKey(14) = CByte((0))
        abKey(15) = CByte((0))
        abKey(16) = CByte((0))
        abKey(17) = CByte((0))
        abKey(18) = CByte((0))
        abKey(19) = CByte((0))
        abKey(20) = CByte((0))
        abKey(21) = CByte((0))
        abKey(22) = CByte((0))
        abKey(23) = CByte((0))
        abKey(24) = CByte((0))
        abKey(25) = CByte((0))
        abKey(26) = CByte((0))
        abKey(27) = CByte((0))
        abKey(28) = CByte((0))
        abKey(29) = CByte((0))
        abKey(30) = CByte((0))
        abKey(31) = CByte((0))

        'IV accepts 16 bytes of unvarying data
        abIV(0) = CByte((0))
        abIV(1) = CByte((0))
        abIV(2) = CByte((0))
        abIV(3) = CByte((0))
        abIV(4) = CByte((0))
        abIV(5) = CByte((0))
        abIV(6) = CByte((0))
        abIV(7) = CByte((0))
        abIV(8) = CByte((0))
        abIV(9) = CByte((0))
        abIV(10) = CByte((0))
        abIV(11) = CByte((0))
        abIV(12) = CByte((0))
        abIV(13) = CByte((0))
        abIV(14) = CByte((0))
        abIV(15) = CByte((0))

    End Sub

End Module

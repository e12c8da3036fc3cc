Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text
''' <summary>
''' Decrypts licence keys and a stored database password with Rijndael using the module's key and
''' IV, then cuts fixed character fields out of the decrypted text. Every public getter passes its
''' input through ReturnLicenceDetails; the licence getters accept only a 15-character result and
''' read fields by position, choosing between two layouts by whether the first character is "M".
''' GetCryptographyKey fills abKey and abIV, so it must run before any decryption uses them. Empty
''' input or a failed decryption gives the getter's default (Nothing or 0), or an empty string from
''' GetDatabasePassword.
''' </summary>
Module modCryptography

  Private bInitialRun As Boolean
  ''' <summary>
  ''' abKey(31) holds 32 bytes, a 256-bit key; abIV(15) holds 16 bytes, one 128-bit block.
  ''' </summary>
  Private abKey(31) As Byte
  Private abIV(15) As Byte

  ''' <summary>
  ''' Returns the whole decrypted text with no length check; empty input returns Nothing.
  ''' </summary>
  Public Function GetDatabasePassword(ByVal strPassword As String) As String

    Dim strPasswordDetails As String

    If strPassword = "" Then
      Exit Function
    End If

    strPasswordDetails = ReturnLicenceDetails(strPassword)

    Return strPasswordDetails

  End Function

  Public Function GetLicencePeriod(ByVal strLicenceKey As String) As Integer

    Dim strPeriod As String
    Dim strLicenceDetails As String

    If strLicenceKey = "" Then
      Exit Function
    End If

    strLicenceDetails = ReturnLicenceDetails(strLicenceKey)
    ' Any decrypted length other than 15 returns 0.
    If Len(strLicenceDetails) <> 15 Then
      Exit Function
    End If

    ' Val reads only leading digits, so "0012" gives 12 and non-numeric text gives 0.
    If Left(strLicenceDetails, 1) = "M" Then
      strPeriod = CInt(Val(Mid$(strLicenceDetails, 3, 4)))
    Else
      strPeriod = CInt(Val(Left(strLicenceDetails, 4)))
    End If

    Return CType(strPeriod, Integer)

  End Function

  Public Function GetLicenceCompany(ByVal strLicenceKey As String) As String

    Dim strCompany As String
    Dim strLicenceDetails As String

    If strLicenceKey = "" Then
      Exit Function
    End If

    strLicenceDetails = ReturnLicenceDetails(strLicenceKey)
    If Len(strLicenceDetails) <> 15 Then
      Exit Function
    End If

    ' Company is characters 6–7 in the "M" layout and 5–7 otherwise, with spaces trimmed.
    If Left(strLicenceDetails, 1) = "M" Then
      strCompany = Mid$(strLicenceDetails, 6, 2)
      strCompany = Trim$(strCompany)
    Else
      strCompany = Mid$(strLicenceDetails, 5, 3)
      strCompany = Trim$(strCompany)
    End If

    Return strCompany

  End Function

  Public Function GetLicenceStart(ByVal strLicenceKey As String) As String

    Dim strDate As String
    Dim strLicenceDetails As String

    If strLicenceKey = "" Then
      Exit Function
    End If

    strLicenceDetails = ReturnLicenceDetails(strLicenceKey)
    If Len(strLicenceDetails) = 15 Then
      ' Characters 7–12 "123456" become "12/34/56", then "2012/34/56"; the literal "XX/XX/XX" is
      ' returned without the prefix.
      strDate = Mid$(strLicenceDetails, 7, 2) & "/" & Mid$(strLicenceDetails, 9, 2) & "/" & Mid$(strLicenceDetails, 11, 2)
      If strDate <> "XX/XX/XX" Then
        strDate = "20" & strDate
      End If
      Return strDate
    End If

  End Function

  Public Function GetLicenceVersion(ByVal strLicenceKey As String) As String

    Dim strVersion As String
    Dim strLicenceDetails As String

    If strLicenceKey = "" Then
      Exit Function
    End If

    strLicenceDetails = ReturnLicenceDetails(strLicenceKey)
    If Len(strLicenceDetails) <> 15 Then
      Exit Function
    End If

    ' Version is the first two characters ("M" plus one) in the "M" layout, otherwise characters
    ' 14–15.
    If Left(strLicenceDetails, 1) = "M" Then
      strVersion = Left$(strLicenceDetails, 2)
    Else
      strVersion = Mid$(strLicenceDetails, 14, 2)
    End If
    strVersion = Trim$(strVersion)

    Return strVersion

  End Function

  Public Function GetLicenceUsers(ByVal strLicenceKey As String) As Integer

    Dim intUsers As Integer
    Dim strLicenceDetails As String
    Dim strUsers As String

    If strLicenceKey = "" Then
      Exit Function
    End If

    strLicenceDetails = ReturnLicenceDetails(strLicenceKey)
    If Len(strLicenceDetails) <> 15 Then
      Exit Function
    End If

    If Left(strLicenceDetails, 1) = "M" Then
      strUsers = Mid$(strLicenceDetails, 14, 2)
      intUsers = strUsers
    Else
      ' Only the "M" layout carries a user count; every other key is treated as 99 users.
      intUsers = 99
    End If

    Return CType(intUsers, Integer)

  End Function

  Private Function ReturnLicenceDetails(ByVal strEncryptionText As String) As String
    On Error GoTo ErrorTrap
    'Decrypt string
    Dim abBytes() As Byte
    Dim oRijnadael As RijndaelManaged
    Dim csDecrypt As CryptoStream
    Dim csb64Decoder As CryptoStream
    Dim msBytes As New MemoryStream()
    Dim msEncrypt As New MemoryStream()
    Dim strDecryptedText As String
    'pad out the base64 text
    strEncryptionText = strEncryptionText & "=="
    oRijnadael = New RijndaelManaged
    oRijnadael.Key = abKey
    oRijnadael.IV = abIV
    'decryption
    csDecrypt = New CryptoStream(msEncrypt, _
                                 oRijnadael.CreateDecryptor, _
                                 CryptoStreamMode.Write)
    ' Bytes flow through the base64 decoder, then the decryptor, into msEncrypt.
    csb64Decoder = New CryptoStream(csDecrypt, _
                                    New FromBase64Transform, _
                                    CryptoStreamMode.Write)
    abBytes = System.Text.Encoding.UTF8.GetBytes(strEncryptionText)
    csb64Decoder.Write(abBytes, 0, (abBytes.Length))
    ' Closing the outer stream flushes both streams and writes the final padded block, so
    ' msEncrypt is complete only after this call.
    csb64Decoder.Close()
    strDecryptedText = System.Text.Encoding.UTF8.GetString(msEncrypt.ToArray)
    Return strDecryptedText
ExitProcedure:
  Exit Function
' Bad base64, a wrong key or bad padding all end here with an empty string.
ErrorTrap:
    Return ""
  End Function

  ''' <summary>
  ''' Fills the key and IV arrays byte by byte; ReturnLicenceDetails reads them on every call.
  ''' </summary>
  Private Sub GetCryptographyKey()

    abKey(0) = 0
    abKey(1) = 0
    abKey(2) = 0
    abKey(3) = 0
    abKey(4) = 0
    abKey(5) = 0
    abKey(6) = 0
    abKey(7) = 0
    abKey(8) = 0
    abKey(9) = 0
    abKey(10) = 0
    abKey(11) = 0
    abKey(12) = 0
    abKey(13) = 0
    abKey(14) = 0
    abKey(15) = 0
    abKey(16) = 0
    abKey(17) = 0
    abKey(18) = 0
    abKey(19) = 0
    abKey(20) = 0
    abKey(21) = 0
    abKey(22) = 0
    abKey(23) = 0
    abKey(24) = 0
    abKey(25) = 0
    abKey(26) = 0
    abKey(27) = 0
    abKey(28) = 0
    abKey(29) = 0
    abKey(30) = 0
    abKey(31) = 0

    abIV(0) = 0
    abIV(1) = 0
    abIV(2) = 0
    abIV(3) = 0
    abIV(4) = 0
    abIV(5) = 0
    abIV(6) = 0
    abIV(7) = 0
    abIV(8) = 0
    abIV(9) = 0
    abIV(10) = 0
    abIV(11) = 0
    abIV(12) = 0
    abIV(13) = 0
    abIV(14) = 0
    abIV(15) = 0

  End Sub

End Module

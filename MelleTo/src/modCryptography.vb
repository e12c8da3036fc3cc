Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Security
Imports System.Security.Cryptography
Imports CalreTia

''' <summary>
''' Encrypts and decrypts short licence strings with Rijndael, using the module's key and IV and
''' passing the text through Base64 in both directions. ReturnLicenceDetails is the shared decoder:
''' each public getter decrypts a key, requires 15 characters and slices fixed positions. For keys
''' that start with M, those positions hold a two-character version, a four-digit period, a yyMMdd
''' start date and a three-digit user count. InitialiseLicenceStart rebuilds that text with today's
''' date, encrypts it through ProduceLicenseDetails and writes it to the configuration table.
''' </summary>
Module modCryptography

    ''' <summary>
    ''' 32 bytes give a 256-bit Rijndael key, and abIV's 16 bytes match the default 128-bit block
    ''' size.
    ''' </summary>
    Private abKey(31) As Byte
    Private abIV(15) As Byte
    Private bInitialRun As Boolean

    ''' <summary>
    ''' Uses the same decoder as the licence getters; it returns Nothing for an empty argument and
    ''' an empty string when decryption fails.
    ''' </summary>
    Public Function GetDatabasePassword(ByVal strPassword As String) As String
        Dim strLicenceDetails As String

        If strPassword = "" Then Exit Function

        strLicenceDetails = ReturnLicenceDetails(strPassword)
        GetDatabasePassword = strLicenceDetails
    End Function

    Public Function GetLicencePeriod(ByVal strLicenceKey As String) As Integer
        Dim strLicenceDetails As String
        Dim strLicencePeriod As String

        If strLicenceKey = "" Then Exit Function

        strLicenceDetails = ReturnLicenceDetails(strLicenceKey)
        ' A failed decrypt yields an empty string, so this length check also screens out
        ' unreadable keys, and the function then returns 0.
        If Len(strLicenceDetails) <> 15 Then Exit Function
        If Left(strLicenceDetails, 1) = "M" Then
            ' Characters 3 to 6 hold the zero-padded period; for example, Val turns 0012 into 12.
            strLicencePeriod = CStr(CInt(Val(Mid(strLicenceDetails, 3, 4))))
        End If

        GetLicencePeriod = CInt(strLicencePeriod)
    End Function

    Public Function GetLicenceStart(ByVal strLicenceKey As String) As String
        Dim strLicenceDetails As String
        Dim strLicenceStart As String

        If strLicenceKey = "" Then Exit Function

        strLicenceDetails = ReturnLicenceDetails(strLicenceKey)

        If Len(strLicenceDetails) <> 15 Then Exit Function

        ' Characters 7 to 12 are yyMMdd, reshaped to yy/MM/dd and then prefixed to 20yy/MM/dd; the
        ' literal XX/XX/XX is passed through without a century.
        strLicenceStart = Mid(strLicenceDetails, 7, 2) & "/" & Mid(strLicenceDetails, 9, 2) & "/" & Mid(strLicenceDetails, 11, 2)
        If strLicenceStart <> "XX/XX/XX" Then
            strLicenceStart = "20" & strLicenceStart
        End If

        GetLicenceStart = strLicenceStart
    End Function

    Public Function GetLicenceVersion(ByVal strLicenceKey As String) As String
        Dim strLicenceDetails As String
        Dim strLicenceVersion As String

        If strLicenceKey = "" Then Exit Function

        strLicenceDetails = ReturnLicenceDetails(strLicenceKey)

        If Len(strLicenceDetails) <> 15 Then Exit Function

        ' Keys that start with M carry the version in characters 1 and 2; all other keys carry it
        ' in characters 14 and 15.
        If Left(strLicenceDetails, 1) = "M" Then
            strLicenceVersion = Left(strLicenceDetails, 2)
        Else
            strLicenceVersion = Mid(strLicenceDetails, 14, 2)
        End If
        strLicenceVersion = Trim(strLicenceVersion)

        GetLicenceVersion = strLicenceVersion
    End Function

    Public Function GetLicenceUsers(ByVal strLicenceKey As String) As Integer
        Dim strLicenceDetails As String
        Dim strLicenceUsers As String

        If strLicenceKey = "" Then Exit Function

        strLicenceDetails = ReturnLicenceDetails(strLicenceKey)
        If Len(strLicenceDetails) <> 15 Then Exit Function
        ' For M keys, characters 14 and 15 are the last two digits of the three-digit user field,
        ' so 005 reads as 05 and yields 5; other keys report 99.
        If Left(strLicenceDetails, 1) = "M" Then
            strLicenceUsers = Mid(strLicenceDetails, 14, 2)
            GetLicenceUsers = CInt(strLicenceUsers)
        Else
            GetLicenceUsers = 99
        End If
    End Function
    
    Public Function InitialiseLicenceStart() As Boolean
        Dim aDataHandler As DataHandler
        Dim strLicenceStartDate As String
        Dim strLicence As String
        Dim strLicencePeriod As String
        Dim strLicenceVersion As String
        Dim strLicenceUsers As String
        Dim intSpaces As Integer

        ' Today's date in yyMMdd becomes the new start date at characters 7 to 12.
        strLicenceStartDate = Format(Date.Today, "yyMMdd")
        ' Period and version are read from the current mstrLicenceKey, so that field must already
        ' hold a key that decrypts.
        strLicencePeriod = CStr(GetLicencePeriod(mstrLicenceKey))
        strLicenceVersion = GetLicenceVersion(mstrLicenceKey)
        strLicenceUsers = mintLicenceUsers.ToString()

        ' Insert Zeros
        intSpaces = 4 - Len(strLicencePeriod)
        strLicencePeriod = Space(intSpaces) & strLicencePeriod
        strLicencePeriod = Replace(strLicencePeriod, " ", "0")

        intSpaces = 3 - Len(strLicenceUsers)
        strLicenceUsers = Space(intSpaces) & strLicenceUsers
        strLicenceUsers = Replace(strLicenceUsers, " ", "0")

        ' 2 + 4 + 6 + 3 characters make the 15 the getters expect. That encrypts to a single
        ' 16-byte padded block, whose Base64 form is 24 characters ending in ==.
        strLicence = strLicenceVersion & strLicencePeriod & strLicenceStartDate & strLicenceUsers
        ' Keeping 22 characters drops that trailing ==, which ReturnLicenceDetails appends again
        ' before decoding.
        strLicence = Left(ProduceLicenseDetails(strLicence), 22)

        aDataHandler = New DataHandler(mbAccessDatabase, mstrConn)
        ' The result is whatever UpdateDatabaseField reports for writing the new key into
        ' mntLicenceKey of mntConfiguration.
        InitialiseLicenceStart = aDataHandler.UpdateDatabaseField("mntConfiguration", "mntLicenceKey", "", strLicence)

    End Function

    Private Function ReturnLicenceDetails(ByVal strEncryptionText As String) As String
        ' Any exception, such as malformed Base64 or a padding mismatch from a different key,
        ' jumps to Bad_Input and returns an empty string.
        On Error GoTo Bad_Input
        Dim aEncryption As RijndaelManaged
        Dim mstrmIn As System.IO.MemoryStream
        Dim mstrmOut As System.IO.MemoryStream
        Dim objStCrIn As CryptoStream
        Dim objStCrBase64 As CryptoStream
        Dim abByte() As Byte
        Dim abDecrypted() As Byte
        Dim strDecryptedText As String

        aEncryption = New RijndaelManaged
        mstrmIn = New System.IO.MemoryStream
        mstrmOut = New System.IO.MemoryStream

        ' Restores the two Base64 padding characters removed when InitialiseLicenceStart stored
        ' its 22-character key.
        strEncryptionText += "=="

        'assign the key and IV used to encrypt this
        aEncryption.Key = abKey
        aEncryption.IV = abIV

        'assign the incoming data stream to the decrypter
        objStCrBase64 = New CryptoStream(mstrmOut, aEncryption.CreateDecryptor(), CryptoStreamMode.Write)

        'assign the CryptoStream from the Base 64 class
        objStCrIn = New CryptoStream(objStCrBase64, New FromBase64Transform, CryptoStreamMode.Write)

        ' Data flows through Base64 decoding, then decryption, then into mstrmOut. Close flushes
        ' the final padded block, so it must come before ToArray.
        abByte = Encoding.UTF8.GetBytes(strEncryptionText)
        objStCrIn.Write(abByte, 0, abByte.Length)
        objStCrIn.Close()

        'convert the result back into a string after this
        abDecrypted = mstrmOut.ToArray()
        strDecryptedText = Encoding.UTF8.GetString(abDecrypted)
        ReturnLicenceDetails = strDecryptedText
        Exit Function

Bad_Input:
        ReturnLicenceDetails = ""
        Exit Function

    End Function

    ''' <summary>
    ''' Encrypts any string despite the parameter name: UTF-8 bytes pass through the encryptor, then
    ''' the Base64 encoder, into mstrmIn, which is the reverse of the chain in ReturnLicenceDetails.
    ''' </summary>
    Public Function ProduceLicenseDetails(ByVal sStartDate As String) As String
        Dim aEncryption As RijndaelManaged
        Dim mstrmIn As System.IO.MemoryStream
        Dim objStCrIn As CryptoStream
        Dim objStCrBase64 As CryptoStream
        Dim abDecrypted() As Byte
        Dim byteString() As Byte
        Dim strDecryptedText As String

        aEncryption = New RijndaelManaged
        mstrmIn = New System.IO.MemoryStream

        'assign the key and IV used to encrypt this
        aEncryption.Key = abKey
        aEncryption.IV = abIV

        'get a byte array of the incoming text
        byteString = Encoding.UTF8.GetBytes(sStartDate)

        objStCrBase64 = New CryptoStream(mstrmIn, New ToBase64Transform, CryptoStreamMode.Write)

        'assign the encrypting CryptoStream ahead of the Base 64 class
        objStCrIn = New CryptoStream(objStCrBase64, aEncryption.CreateEncryptor(), CryptoStreamMode.Write)

        objStCrIn.Write(byteString, 0, byteString.Length)
        ' Closing the outer stream writes the padded final block and finishes the Base64 output;
        ' reading mstrmIn earlier would give truncated text.
        objStCrIn.Close()

        'convert the result back into a string after this
        abDecrypted = mstrmIn.ToArray()
        ' These bytes are Base64 characters, not the plain text, so decoding them as UTF-8 gives
        ' the printable encrypted key.
        strDecryptedText = Encoding.UTF8.GetString(abDecrypted)
        ProduceLicenseDetails = strDecryptedText

    End Function

    ''' <summary>
    ''' Fills every byte of abKey and abIV, which both transforms read; encryption and decryption
    ''' agree only while these arrays hold the same values.
    ''' </summary>
    Private Sub GetCryptographyKey()
        ' Placeholder key and IV values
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

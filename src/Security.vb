Imports System.Management

''' <summary>
''' Holds one shared TripleDES provider for both string methods, so EncryptString and DecryptString
''' round-trip only with each other and only while the key and IV set in the shared constructor stay
''' the same.
''' </summary>
Public Class Security
    'This class will integrate a encrypt/decrypt
    'functionality, specific to this application.
    Private Shared clientDESCryptoServiceProvider As New System.Security.Cryptography.TripleDESCryptoServiceProvider()

    ''' <summary>
    ''' Runs once, before any shared member is first used, so every encryptor and decryptor made
    ''' later uses this key and IV; the 16-byte key gives two-key TripleDES and the 8-byte IV
    ''' matches its block size.
    ''' </summary>
    Shared Sub New()
        clientDESCryptoServiceProvider.Key = New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16}
        clientDESCryptoServiceProvider.IV = New Byte() {1, 2, 3, 4, 5, 6, 7, 8}
    End Sub

    ''' <summary>
    ''' Reads the volume serial number of drive C: through WMI and puts strPrefix in front of it.
    ''' Any failure, such as WMI being unavailable or the value being null, returns an empty string
    ''' instead of throwing. Unlike the other members it is not shared, so it needs an instance.
    ''' </summary>
    Friend Function GetSerialNumber(ByVal strPrefix As String) As String
        Try
            Dim objWMIService As New Management.ManagementObject( _
                "Win32_LogicalDisk.DeviceID=""C:""")

            Dim objItem As PropertyData
            objItem = objWMIService.Properties("VolumeSerialNumber")

            Return strPrefix & objItem.Value.ToString
        Catch ex As Exception
            Return ""
        End Try

    End Function
    Friend Shared Function EncryptString(ByVal AString As String) As String
        Dim outputStream As System.IO.MemoryStream
        Dim cryptoStream As System.Security.Cryptography.CryptoStream
        Dim inputWriter As System.IO.StreamWriter
        Dim outString As String
        Dim returnBytes() As Byte
        Dim encryptor As System.Security.Cryptography.ICryptoTransform
        ' Empty input comes back unchanged instead of being encrypted, and DecryptString does the
        ' same, so empty strings round-trip.
        If AString = String.Empty Then
            Return AString
        End If
        encryptor = clientDESCryptoServiceProvider.CreateEncryptor()
        Try
            outputStream = New IO.MemoryStream()
            Try
                cryptoStream = New System.Security.Cryptography.CryptoStream( _
                                    outputStream, encryptor, _
                                    System.Security.Cryptography.CryptoStreamMode.Write)
                Try
                    inputWriter = New IO.StreamWriter(cryptoStream)
                    inputWriter.Write(AString) 'Insert the plaintext into the cryptostream
                    inputWriter.Flush() 'cryptostream is modified untill flush() is called
                    cryptoStream.FlushFinalBlock() 'flush and close; don't remove this
                    outputStream.Position = 0
                    ' The array gets Length + 1 elements, so the output ends with one extra zero
                    ' byte; with the default PKCS7 padding, "abc" encrypts to 8 bytes, becomes 9
                    ' here and encodes to 12 Base64 characters.
                    ReDim returnBytes(CInt(outputStream.Length))
                    outputStream.Read(returnBytes, 0, CInt(outputStream.Length))

                    'Return the binary stream as a base64 string
                    outString = System.Convert.ToBase64String(returnBytes)
                Catch
                    'rethrow the exception
                    Throw
                Finally
                    ' The Finally blocks close the writer, then the crypto stream, then the memory
                    ' stream; the Catch blocks only rethrow, so errors reach the caller.
                    inputWriter.Close()
                End Try
            Catch
                'rethrow the exception
                Throw
            Finally

                cryptoStream.Close()
            End Try
        Catch
            'rethrow the exception
            Throw
        Finally
            outputStream.Close()
        End Try
        Return outString
    End Function
    ''' <summary>
    ''' Reverses EncryptString by decoding Base64 and decrypting with the shared key and IV; any
    ''' failure, such as bad Base64, wrong padding or text not made by EncryptString, returns an
    ''' empty string.
    ''' </summary>
    Friend Shared Function DecryptString(ByVal AString As String) As String
        Dim outputStream As System.IO.MemoryStream
        Dim cryptoStream As System.Security.Cryptography.CryptoStream
        Dim returnBytes As Byte()
        Dim decryptor As System.Security.Cryptography.ICryptoTransform
        Dim strDecrypt As String
        Dim intTempLen As Integer
        Dim intTempPos As Integer

        Try
            If AString = String.Empty Then
                Return AString
            End If

            'The input is Base64 string, convert this to binary
            returnBytes = System.Convert.FromBase64String(AString)

            Try
                outputStream = New System.IO.MemoryStream()

                Try
                    decryptor = clientDESCryptoServiceProvider.CreateDecryptor()

                    'The output stream will be populated through this decryption write
                    cryptoStream = New System.Security.Cryptography.CryptoStream( _
                                       outputStream, decryptor, _
                                       System.Security.Cryptography.CryptoStreamMode.Write)
                    ' Writes every decoded byte except the last, which drops the trailing zero
                    ' byte EncryptString adds; in the "abc" example 9 bytes arrive and 8 are
                    ' decrypted.
                    cryptoStream.Write(returnBytes, 0, returnBytes.Length - 1)
                    ' Removes the padding from the final block; a bad length or bad padding throws
                    ' here and ends in the empty-string result.
                    cryptoStream.FlushFinalBlock()

                    'Move to the beginning of the output stream before reading
                    outputStream.Position = 0

                    intTempLen = CInt(outputStream.Length)
                    ReDim returnBytes(intTempLen - 1)
                    outputStream.Read(returnBytes, 0, intTempLen)

                    ' Turns each byte into one character with Chr; strDecrypt starts as Nothing,
                    ' which VB treats as empty when concatenating.
                    For intTempPos = 0 To intTempLen - 1
                        strDecrypt = strDecrypt & Chr(returnBytes(intTempPos))
                    Next

                    Return strDecrypt

                Finally
                    cryptoStream.Close()
                End Try
            Finally
                outputStream.Close()
            End Try
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class

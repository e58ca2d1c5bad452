Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

''' <summary>
''' Class containing the Encryption functions
''' </summary>
Public Class cEncryption

    ''' <summary>
    ''' The encryption Type
    ''' </summary>
    Public Enum Type

        ''' <summary>
        ''' TripleDES encryption
        ''' </summary>
        TripleDES = 1

        ''' <summary>
        ''' DES encryption
        ''' </summary>
        DES = 2

        ''' <summary>
        ''' Rijndael encryption
        ''' </summary>
        Rijndael = 3
    End Enum

    ''' <summary>
    ''' TripleDES class
    ''' </summary>
    Private TripleDES As New TripleDESCryptoServiceProvider

    ''' <summary>
    ''' DES class
    ''' </summary>
    Private DES As New DESCryptoServiceProvider

    ''' <summary>
    ''' Rijndael class
    ''' </summary>
    Private RijndaelM As RijndaelManaged

    ''' <summary>
    ''' UTF8Encoding class
    ''' </summary>
    Private utf8 As New UTF8Encoding

    ''' <summary>
    ''' The TripleDES key
    ''' </summary>
    Private TripleDES_key As Byte()

    ''' <summary>
    ''' The TripleDES IV
    ''' </summary>
    Private TripleDES_iv As Byte()

    ''' <summary>
    ''' The DES key
    ''' </summary>
    Private DES_key As Byte()

    ''' <summary>
    ''' The DES IV
    ''' </summary>
    Private DES_iv As Byte()

    ''' <summary>
    ''' The Rijndael key
    ''' </summary>
    Private Rijndael_key As String

    ''' <param name="TripleDES_key">The TripleDES key</param>
    ''' <param name="TripleDES_IV">The TripleDES IV </param>
    ''' <param name="DES_key">The DES key</param>
    ''' <param name="DES_IV">The DES IV</param>
    ''' <param name="Rijndael_key">The Rijndael key</param>
	Public Sub New(ByVal TripleDES_key As Byte(), ByVal TripleDES_IV As Byte(), ByVal DES_key As Byte(), ByVal DES_IV As Byte(), ByVal Rijndael_key As String)
        Me.TripleDES_key = TripleDES_key
        Me.TripleDES_iv = TripleDES_IV
        Me.DES_key = DES_key
        Me.DES_iv = DES_IV
        Me.Rijndael_key = Rijndael_key
    End Sub

    ''' <param name="text">Text to encrypt</param>
    ''' <param name="EncryptionType">Encryption Type</param>
    ''' <returns>An Encrypted string, or Nothing for an unknown Encryption Type</returns>
    Public Function Encrypt(ByVal text As String, ByVal EncryptionType As Type) As String
        Select Case EncryptionType
            Case SettingsLib.cEncryption.Type.TripleDES
                Dim input As Byte() = utf8.GetBytes(text)
                Dim output As Byte() = Transform(input, TripleDES.CreateEncryptor(TripleDES_key, TripleDES_iv))
                Return Convert.ToBase64String(output)
            Case SettingsLib.cEncryption.Type.DES
                Dim input As Byte() = utf8.GetBytes(text)
                Dim output As Byte() = Transform(input, DES.CreateEncryptor(DES_key, DES_iv))
                Return Convert.ToBase64String(output)
            Case SettingsLib.cEncryption.Type.Rijndael
                'Create the byte array to hold the encrypted value
                Dim encrypted() As Byte

                'Create the original string
                Dim DecryptedValue As String = text

                'Define the byte array to hold the initialization vector
                Dim IV() As Byte = {121, 241, 10, 1, 132, 74, 11, 39, 255, 91, 45, 78, 14, 211, 22, 62}

                'Create a memory stream
                Dim memStream As New MemoryStream

                ' Remove NULLS if they exist and Convert string to byte array 
                DecryptedValue = StripNullCharacters(DecryptedValue)
                Dim unencryptedByteArray() As Byte = utf8.GetBytes(DecryptedValue)

                Dim strKeyLength As Integer
                strKeyLength = Rijndael_key.Length
                If strKeyLength >= 32 Then

                    'Cut the secret key to 32 characters
                    Rijndael_key = Left$(Rijndael_key, 32)

                Else
                    strKeyLength = Rijndael_key.Length
                    Dim sPad As Integer
                    sPad = 32 - strKeyLength
                    Rijndael_key = Rijndael_key & StrDup(sPad, "X")
                End If

                Dim rijndaelKey() As Byte = System.Text.Encoding.ASCII.GetBytes(Rijndael_key)

                Dim RijndaelCipher As New Security.Cryptography.RijndaelManaged

                Try

                    'Create the encryptor
                    Dim encryptor As New CryptoStream(memStream, RijndaelCipher.CreateEncryptor(rijndaelKey, IV), CryptoStreamMode.Write)

                    'Write to the encrypted value from the memory stream to the byte array
                    encryptor.Write(unencryptedByteArray, 0, unencryptedByteArray.Length)

                    'Flush the memory stream
                    encryptor.FlushFinalBlock()

                    'Write the values to the encrypted byte array
                    encrypted = memStream.ToArray

                    'Close the memory stream
                    memStream.Close()

                    'Close the encryptor
                    encryptor.Close()

                    'Any exceptions?
                Catch ex As Exception
                    Throw New Exception(ex.Message, ex.InnerException)
                End Try

                Return Convert.ToBase64String(encrypted)

            Case Else
                Return Nothing
        End Select


    End Function

    ''' <param name="text">Text to descrypt</param>
    ''' <param name="EncryptionType">Encryption Type</param>
    ''' <returns>A Decrypted String</returns>
    Public Function Decrypt(ByVal text As String, ByVal EncryptionType As Type) As String
        Select Case EncryptionType
            Case SettingsLib.cEncryption.Type.TripleDES
                Dim input As Byte() = Convert.FromBase64String(text)
                Dim output As Byte() = Transform(input, TripleDES.CreateDecryptor(TripleDES_key, TripleDES_iv))
                Return utf8.GetString(output)
            Case SettingsLib.cEncryption.Type.DES
                Dim input As Byte() = Convert.FromBase64String(text)
                Dim output As Byte() = Transform(input, DES.CreateDecryptor(DES_key, DES_iv))
                Return utf8.GetString(output)
            Case SettingsLib.cEncryption.Type.Rijndael
                'Define the byte array to hold the initialization vector
                Dim IV() As Byte = {121, 241, 10, 1, 132, 74, 11, 39, 255, 91, 45, 78, 14, 211, 22, 62}
                Dim RijndaelCipher As New RijndaelManaged

                Dim encrypted() As Byte
                encrypted = Convert.FromBase64String(text)

                Dim strKeyLength As Integer
                strKeyLength = Rijndael_key.Length
                If strKeyLength >= 32 Then
                    'Cut the secret key to 32 characters
                    Rijndael_key = Left$(Rijndael_key, 32)
                Else
                    strKeyLength = Rijndael_key.Length
                    Dim sPad As Integer
                    sPad = 32 - strKeyLength
                    Rijndael_key = Rijndael_key & StrDup(sPad, "X")
                End If

                Dim rijndaelKey() As Byte = System.Text.Encoding.ASCII.GetBytes(Rijndael_key)

                Dim buffer(encrypted.Length) As Byte
                Dim memStream As New MemoryStream(encrypted)

                Try

                    'Create the decryptor
                    Dim decryptor As New CryptoStream(memStream, RijndaelCipher.CreateDecryptor(rijndaelKey, IV), CryptoStreamMode.Read)

                    'Read the contents from the memory stream
                    decryptor.CopyTo(New MemoryStream(buffer))

                    'Close the memory stream
                    memStream.Close()

                    'Close the decryptor
                    decryptor.Close()

                Catch ex As Exception
                    Throw New Exception(ex.Message, ex.InnerException)
                End Try

                'remove the extra null characters in the decoded string
                Return StripNullCharacters(utf8.GetString(buffer))

            Case Else
                Return Nothing
        End Select


    End Function

    ''' <summary>
    ''' Only do the transformation
    ''' not the initialisation part
    ''' </summary>
    ''' <param name="input">Bytes Array input</param>
    ''' <param name="CryptoTransform">A Cryptographic Service Provider</param>
    ''' <returns>Transform Byte Array output</returns>
    Private Function Transform(ByVal input As Byte(), ByVal CryptoTransform As ICryptoTransform) As Byte()
        'create the necessary streams
        Dim memStream As New MemoryStream()
        Dim cryptStream As CryptoStream
        cryptStream = New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)
        'write the bytes into the proxy stream
        cryptStream.Write(input, 0, input.Length)
        cryptStream.FlushFinalBlock()
        'Read the transformed bytes from the memory stream.
        memStream.Position = 0
        Dim output(CInt(memStream.Length - 1)) As Byte
        memStream.Read(output, 0, output.Length)

        'release resources
        memStream.Close()

        cryptStream.Close()

        Return output
    End Function

    ''' <summary>
    ''' Removes null characters from text
    ''' </summary>
    ''' <param name="vstrStringWithNulls">The string with null characters</param>
    ''' <returns>The string without null characters</returns>
    Private Shared Function StripNullCharacters(ByVal vstrStringWithNulls As String) As String

        Dim lPos As Integer = 1
        Dim vstrStringWithOutNulls As String = vstrStringWithNulls

        Do Until lPos = 0

            lPos = InStr(lPos, vstrStringWithOutNulls, vbNullChar)

            If lPos > 0 Then
                vstrStringWithOutNulls = Left$(vstrStringWithOutNulls, _
                lPos - 1) & Right$(vstrStringWithOutNulls, Len(vstrStringWithOutNulls) - lPos)
            End If

            If lPos > Len(vstrStringWithOutNulls) Then Exit Do

        Loop

        StripNullCharacters = vstrStringWithOutNulls

    End Function

End Class
